/*
 * Runs the code-builder commands (add property, add method, insert class, long or SQL string,
 * switch assignment values) by creating a new AxCsCodeBuildersNet2K5 builder for each call. It
 * hands the builder the DTE, add-in, both settings objects, both databases and the DAO workspace
 * held since construction, then runs one builder action. Before that action, each command writes
 * the code and team databases, as Init leaves them, back into the shared DbServer, so later
 * commands get the same handles. Failures are reported through Utils.ExceptionMessage and not
 * rethrown. Two private reflection helpers test whether a method is a property or event accessor.
 */
using System;
using EnvDTE;
using CyvaTor;
using DAO;
using SyvoRix.CodeSMART2008_2K5.Globals;
using Microsoft.VisualBasic;

namespace SyvoRix.CodeSMART2008_2K5.CodeBuilders
{
    public class CodeBuilders
    {
        private const string S_APP_NAME = "CodeSMART";
        private const string S_REGKEY = "CodeBuilders";

        /// <summary>
        /// These fields are passed by ref into each builder's Init, so Init can replace the fields
        /// themselves and not just copies.
        /// </summary>
        private EnvDTE.DTE dteMain;
        private EnvDTE.AddIn addinMain;

        private CAppSettings oAppSettings_HKCU;
        private CAppSettings oAppSettings_HKLM;

        /// <summary>
        /// This object holds the code and team databases; they are read before each Init and
        /// overwritten after it.
        /// </summary>
        private DbServer oDbServer;
        private DAO.Workspace oWorkspace;

        /// <summary>
        /// The constructor only stores the references and checks none of them. A null DbServer
        /// therefore first shows up as an exception inside a command, which that command catches
        /// and reports.
        /// </summary>
        public CodeBuilders(EnvDTE.DTE DteObject, EnvDTE.AddIn AddinObject, CAppSettings AppSettingsObject_HKCU, CAppSettings AppSettingsObject_HKLM, DbServer DbServerObject, DAO.Workspace WorkspaceObject)
        {
            dteMain = DteObject;
            addinMain = AddinObject;
            oAppSettings_HKCU = AppSettingsObject_HKCU;
            oAppSettings_HKLM = AppSettingsObject_HKLM;
            oDbServer = DbServerObject;
            oWorkspace = WorkspaceObject;
        }

        public void AddProperty()
        {
            AxCsCodeBuildersNet2K5.CCodeBuildersNet oBuilders;

            try
            {
                oBuilders = new AxCsCodeBuildersNet2K5.CCodeBuildersNetClass();
                // Properties can't be passed by ref, so the databases go through locals; the
                // values Init leaves in them are copied back below.
                DAO.Database dbCode = oDbServer.gDbCode;
                DAO.Database dbTeam = oDbServer.gDbTeam;
                oBuilders.Init(ref dteMain, ref addinMain, ref oAppSettings_HKCU, ref oAppSettings_HKLM, ref dbCode, ref dbTeam, ref oWorkspace);
                // Writing back before NewItem keeps the shared DbServer in step with whatever
                // databases Init ended with.
                oDbServer.gDbTeam = dbTeam;
                oDbServer.gDbCode = dbCode;
                oBuilders.NewItem(null, AxCsCodeBuildersNet2K5.ENewItem.AddProperty);
                oBuilders = null;

                return;
            }
            catch (Exception Err)
            {
                // The error is shown and swallowed, so the command's caller carries on as if it
                // returned normally.
                SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while processing the " + "Add New Property" + " command.", Err);
            }

        }

        /// <summary>
        /// This follows the same sequence as AddProperty; only the ENewItem value and the message
        /// text differ.
        /// </summary>
        public void AddMethod()
        {
            AxCsCodeBuildersNet2K5.CCodeBuildersNet oBuilders;

            try
            {
                oBuilders = new AxCsCodeBuildersNet2K5.CCodeBuildersNetClass();
                DAO.Database dbCode = oDbServer.gDbCode;
                DAO.Database dbTeam = oDbServer.gDbTeam;
                oBuilders.Init(ref dteMain, ref addinMain, ref oAppSettings_HKCU, ref oAppSettings_HKLM, ref dbCode, ref dbTeam, ref oWorkspace);
                oDbServer.gDbTeam = dbTeam;
                oDbServer.gDbCode = dbCode;
                oBuilders.NewItem(null, AxCsCodeBuildersNet2K5.ENewItem.AddMethod);
                oBuilders = null;

                return;
            }
            catch (Exception Err)
            {
                SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while processing the " + "Add New Method" + " command.", Err);
            }

        }

        /// <summary>
        /// This follows the same sequence as AddProperty, with ENewItem.InsertClass.
        /// </summary>
        public void InsertClass()
        {
            AxCsCodeBuildersNet2K5.CCodeBuildersNet oBuilders;

            try
            {
                oBuilders = new AxCsCodeBuildersNet2K5.CCodeBuildersNetClass();
                DAO.Database dbCode = oDbServer.gDbCode;
                DAO.Database dbTeam = oDbServer.gDbTeam;
                oBuilders.Init(ref dteMain, ref addinMain, ref oAppSettings_HKCU, ref oAppSettings_HKLM, ref dbCode, ref dbTeam, ref oWorkspace);
                oDbServer.gDbTeam = dbTeam;
                oDbServer.gDbCode = dbCode;
                oBuilders.NewItem(null, AxCsCodeBuildersNet2K5.ENewItem.InsertClass);
                oBuilders = null;

                return;
            }
            catch (Exception Err)
            {
                SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while processing the " + "Insert New Class" + " command.", Err);
            }

        }

        /// <summary>
        /// The setup is the same as the other commands, but it ends by calling NewSQLLongString
        /// instead of NewItem.
        /// </summary>
        public void NewLongOrSQLString()
        {
            AxCsCodeBuildersNet2K5.CCodeBuildersNet oBuilders;

            try
            {
                oBuilders = new AxCsCodeBuildersNet2K5.CCodeBuildersNetClass();

                DAO.Database dbCode = oDbServer.gDbCode;
                DAO.Database dbTeam = oDbServer.gDbTeam;
                oBuilders.Init(ref dteMain, ref addinMain, ref oAppSettings_HKCU, ref oAppSettings_HKLM, ref dbCode, ref dbTeam, ref oWorkspace);
                oDbServer.gDbTeam = dbTeam;
                oDbServer.gDbCode = dbCode;

                oBuilders.NewSQLLongString();

                oBuilders = null;

                return;
            }
            catch (Exception Err)
            {
                SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while processing the New Long or SQL String command.", Err);
            }
        }

        /// <summary>
        /// The setup is the same as the other commands, but it ends by calling the builder's
        /// SwitchAssignmentValues.
        /// </summary>
        public void SwitchAssignmentValues()
        {
            AxCsCodeBuildersNet2K5.CCodeBuildersNet oBuilders;

            try
            {
                oBuilders = new AxCsCodeBuildersNet2K5.CCodeBuildersNetClass();
                DAO.Database dbCode = oDbServer.gDbCode;
                DAO.Database dbTeam = oDbServer.gDbTeam;
                oBuilders.Init(ref dteMain, ref addinMain, ref oAppSettings_HKCU, ref oAppSettings_HKLM, ref dbCode, ref dbTeam, ref oWorkspace);
                oDbServer.gDbTeam = dbTeam;
                oDbServer.gDbCode = dbCode;
                oBuilders.SwitchAssignmentValues();

                if (oBuilders != null)
                {
                    oBuilders = null;
                }

                return;
            }
            catch (Exception Err)
            {
                SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while processing the Switch Assignment Values command.", Err);
                // It also resets the Visual Basic runtime's Err state; among these commands, only
                // this one does so.
                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Returns true when methodInfo equals the get or set accessor of one of the given
        /// properties, or of its declaring type's properties when none are given.
        /// </summary>
        private bool IsPropertyMethod(System.Reflection.MethodInfo methodInfo, System.Reflection.PropertyInfo[] properties)
        {
            int i;

            System.Reflection.MethodInfo oMthGet;
            System.Reflection.MethodInfo oMthSet;
            System.Type oMemberType;

            // A null array makes the method look up the declaring type's properties with all four
            // binding flags. A non-null empty array skips the loop and returns false.
            if (properties == null)
            {
                // Without a declaring type there are no properties to search, so the answer is
                // false.
                if (methodInfo.DeclaringType == null)
                {
                    return (false);
                }

                oMemberType = null;
                properties = null;

                oMemberType = methodInfo.DeclaringType;
                properties = oMemberType.GetProperties(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.NonPublic);
            }

            i = 0;
            var lastIndex = (properties.Length - 1);
            for (i = 0; i <= lastIndex; i++)
            {
                // Passing true includes non-public accessors. A missing accessor comes back null;
                // for a read-only property, oMthSet is null and only the getter can match.
                oMthGet = properties[i].GetGetMethod(true);
                oMthSet = properties[i].GetSetMethod(true);

                // The non-short-circuit | evaluates both comparisons, but the result matches ||.
                if ((oMthGet == methodInfo) | (oMthSet == methodInfo))
                {
                    return (true);
                }
            }

            return (false);
        }

        /// <summary>
        /// Returns true when methodInfo equals an accessor obtained from one of the given events,
        /// or of its declaring type's events when none are given.
        /// </summary>
        private bool IsEventMethod(System.Reflection.MethodInfo methodInfo, System.Reflection.EventInfo[] events)
        {
            int i;

            System.Reflection.EventInfo[] aEvents;
            System.Reflection.EventInfo oEvent;
            System.Reflection.MethodInfo oMthAdd;
            System.Reflection.MethodInfo oMthRemove;
            System.Reflection.MethodInfo oMthCall;
            System.Type oMemberType;

            // A null array makes the method look up events on the declaring type with all four
            // binding flags; otherwise the caller's array is used as is.
            if (events == null)
            {
                if (methodInfo.DeclaringType == null)
                {
                    return (false);
                }

                oMemberType = null;
                aEvents = null;

                oMemberType = methodInfo.DeclaringType;
                aEvents = oMemberType.GetEvents(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.NonPublic);
            }
            else
            {
                aEvents = events;
            }

            i = 0;
            var lastIndex = (aEvents.Length - 1);
            for (i = 0; i <= lastIndex; i++)
            {
                oEvent = aEvents[i];
                // Passing true includes non-public add and remove accessors.
                oMthAdd = oEvent.GetAddMethod(true);
                oMthRemove = oEvent.GetRemoveMethod(true);
                oMthCall = oEvent.GetRemoveMethod(true);

                // The loop stops at the first event with a matching accessor; if none match, it
                // falls through to false.
                if ((oMthAdd == methodInfo) | (oMthRemove == methodInfo) | (oMthCall == methodInfo))
                {
                    return (true);
                }
            }

            return (false);
        }

    }
}

/*
 * Runs editor code-builder commands against the host environment and its code and team databases.
 * Each public command builds a new CCodeBuildersNetClass, passes it the host objects, settings and
 * workspace held by this instance, then calls one builder operation on it. The DbServer's two
 * database handles go through local variables so that Init can replace them, and the result is
 * written back to the DbServer before the operation runs. No builder object is kept between
 * commands. Two private reflection helpers tell whether a method is a property or an event
 * accessor.
 */
using System;
using System.Reflection;
using EnvDTE80;
using DAO;
using AxCsCodeBuildersNet10;
using DraraRen;
using SyvoRix.CodeSMART10.Globals;

namespace SyvoRix.CodeSMART10.CodeBuilders
{
    /// <summary>
    /// Each command catches and reports its own exceptions, so callers never see a failure from
    /// this class.
    /// </summary>
    public class CodeBuilders
    {
        #region Constants, Fields

        private const string S_APP_NAME = "CodeSMART";
        private const string S_REGKEY = "CodeBuilders";

        /// <summary>
        /// These fields are passed by ref to Init, so Init may reassign them and the change stays
        /// for later commands.
        /// </summary>
        private DTE2 dteMain;
        private EnvDTE.AddIn addinMain;
        private CAppSettings oAppSettings_HKCU;
        private CAppSettings oAppSettings_HKLM;
        private DbServer oDbServer;
        private Workspace oWorkspace;

        #endregion

        
        #region Constructors

        /// <summary>
        /// The arguments are stored as given, with no null checks; a null DbServer fails only when
        /// a command runs, inside its try block, where it is reported rather than thrown.
        /// </summary>
        public CodeBuilders(DTE2 DteObject, EnvDTE.AddIn AddinObject, CAppSettings AppSettingsObject_HKCU, CAppSettings AppSettingsObject_HKLM, DbServer DbServerObject, Workspace WorkspaceObject)
        {
            this.dteMain = DteObject;
            this.addinMain = AddinObject;
            this.oAppSettings_HKCU = AppSettingsObject_HKCU;
            this.oAppSettings_HKLM = AppSettingsObject_HKLM;
            this.oDbServer = DbServerObject;
            this.oWorkspace = WorkspaceObject;
        }

        #endregion

        
        #region Public Methods

        /// <summary>
        /// Calls NewItem with a null existing code element and the IsProperty kind; AddMethod and
        /// InsertClass differ only in the kind they pass.
        /// </summary>
        public void AddProperty()
        {
            try
            {
                var oObject = new CCodeBuildersNetClass();
                var oDbCode = this.oDbServer.gDbCode;
                var oDbTeam = this.oDbServer.gDbTeam;
                // Properties cannot be passed by ref, so the DbServer's handles are copied to
                // locals first and copied back afterwards; without the write-back, any handle Init
                // sets would be lost.
                oObject.Init(ref this.dteMain, ref this.addinMain, ref this.oAppSettings_HKCU, ref this.oAppSettings_HKLM,
                             ref oDbCode, ref oDbTeam, ref this.oWorkspace);
                this.oDbServer.gDbTeam = oDbTeam;
                this.oDbServer.gDbCode = oDbCode;

                EnvDTE.CodeElement oOldElement = null;
                ENewItem eNewItem = ENewItem.IsProperty;
                oObject.NewItem(ref oOldElement, ref eNewItem);

                return;
            }
            catch (Exception ex)
            {
                // Any exception from construction, Init or the builder call ends up here and is
                // shown through Utils.ExceptionMessage instead of being rethrown.
                Utils.ExceptionMessage("Exception while processing the Add New Property command.", ex);
            }
        }

        public void AddMethod()
        {
            try
            {
                var oObject = new CCodeBuildersNetClass();
                var oDbCode = this.oDbServer.gDbCode;
                var oDbTeam = this.oDbServer.gDbTeam;
                oObject.Init(ref this.dteMain, ref this.addinMain, ref this.oAppSettings_HKCU, ref this.oAppSettings_HKLM,
                             ref oDbCode, ref oDbTeam, ref this.oWorkspace);
                this.oDbServer.gDbTeam = oDbTeam;
                this.oDbServer.gDbCode = oDbCode;

                EnvDTE.CodeElement oOldElement = null;
                ENewItem eNewItem = ENewItem.IsMethod;
                oObject.NewItem(ref oOldElement, ref eNewItem);

                return;
            }
            catch (Exception ex)
            {
                Utils.ExceptionMessage("Exception while processing the Add New Method command.", ex);
            }
        }

        public void InsertClass()
        {
            try
            {
                var oObject = new CCodeBuildersNetClass();
                var oDbCode = this.oDbServer.gDbCode;
                var oDbTeam = this.oDbServer.gDbTeam;
                oObject.Init(ref this.dteMain, ref this.addinMain, ref this.oAppSettings_HKCU, ref this.oAppSettings_HKLM,
                             ref oDbCode, ref oDbTeam, ref this.oWorkspace);
                this.oDbServer.gDbTeam = oDbTeam;
                this.oDbServer.gDbCode = oDbCode;

                EnvDTE.CodeElement oOldElement = null;
                ENewItem eNewItem = ENewItem.IsClass;
                oObject.NewItem(ref oOldElement, ref eNewItem);

                return;
            }
            catch (Exception ex)
            {
                Utils.ExceptionMessage("Exception while processing the Insert New Class command.", ex);
            }
        }

        /// <summary>
        /// Uses the same set-up and then calls NewSQLLongString, which takes no element or kind.
        /// </summary>
        public void NewLongOrSQLString()
        {
            try
            {
                var oObject = new CCodeBuildersNetClass();
                var oDbCode = this.oDbServer.gDbCode;
                var oDbTeam = this.oDbServer.gDbTeam;
                oObject.Init(ref this.dteMain, ref this.addinMain, ref this.oAppSettings_HKCU, ref this.oAppSettings_HKLM,
                             ref oDbCode, ref oDbTeam, ref this.oWorkspace);
                this.oDbServer.gDbTeam = oDbTeam;
                this.oDbServer.gDbCode = oDbCode;

                oObject.NewSQLLongString();

                return;
            }
            catch (Exception ex)
            {
                Utils.ExceptionMessage("Exception while processing the New Long or SQL String command.", ex);
            }
        }

        /// <summary>
        /// Uses the same set-up as the other commands and then calls the builder's own
        /// SwitchAssignmentValues.
        /// </summary>
        public void SwitchAssignmentValues()
        {
            try
            {
                var oObject = new CCodeBuildersNetClass();
                var oDbCode = this.oDbServer.gDbCode;
                var oDbTeam = this.oDbServer.gDbTeam;
                oObject.Init(ref this.dteMain, ref this.addinMain, ref this.oAppSettings_HKCU, ref this.oAppSettings_HKLM,
                             ref oDbCode, ref oDbTeam, ref this.oWorkspace);
                this.oDbServer.gDbTeam = oDbTeam;
                this.oDbServer.gDbCode = oDbCode;

                oObject.SwitchAssignmentValues();

                return;
            }
            catch (Exception ex)
            {
                Utils.ExceptionMessage("Exception while processing the Switch Assignment Values command.", ex);
            }
        }

        #endregion


        #region Private Methods

        /// <summary>
        /// Returns true when the method is the getter or setter of one of the given properties; a
        /// caller checking many methods of one type can pass that type's properties once to avoid
        /// repeated lookups.
        /// </summary>
        private bool IsPropertyMethod(MethodInfo methodInfo, PropertyInfo[] properties)
        {
            if (properties == null)
            {
                // A method with no declaring type, such as a module-level method, cannot be a
                // property accessor.
                if (methodInfo.DeclaringType == null) return false;

                // The binding flags cover static and instance, public and non-public properties,
                // so private accessors are also matched.
                properties = methodInfo.DeclaringType.GetProperties(BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance);
            }

            foreach (PropertyInfo objProperty in properties)
            {
                MethodInfo objGetMethod = objProperty.GetGetMethod(true);
                MethodInfo objSetMethod = objProperty.GetSetMethod(true);

                // A read-only property has a null setter, and a write-only one has a null getter;
                // for example, for a property Name, get_Name matches through the getter.
                if (objGetMethod == methodInfo || objSetMethod == methodInfo) return true;
            }

            return false;
        }

        /// <summary>
        /// Works like IsPropertyMethod, but checks each event's add, remove and raise methods.
        /// </summary>
        private bool IsEventMethod(MethodInfo methodInfo, EventInfo[] events)
        {
            if (events == null)
            {
                if (methodInfo.DeclaringType == null)
                    return false;

                events = methodInfo.DeclaringType.GetEvents(BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance);
            }

            foreach (EventInfo objEvent in events)
            {
                // The raise method is null for events declared in C#, so for them only add and
                // remove can match.
                if (objEvent.GetAddMethod(true) == methodInfo ||
                    objEvent.GetRemoveMethod(true) == methodInfo ||
                    objEvent.GetRaiseMethod(true) == methodInfo) return true;
            }

            return false;
        }

        #endregion

        

        
    }
}

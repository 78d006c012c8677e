/*
 * Static helpers over the Visual Studio code model: language lookup, function signatures,
 * attribute tests, element positions and validity checks, plus static slots shared by the
 * analyzer. Language must be set before IsAPIFunction, GetStartPoint or LocalInfo's initializer
 * lookup run, since each branches on it. Most code-model reads are wrapped so that an exception
 * becomes an empty or false result instead of escaping.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Resources;
using Microsoft.Win32;
using EnvDTE;
using DAO;
using AxCsSupportNet;
using DA = SolvaRen.CSupport;

namespace SyvoRix.CodeSMART2008_2K3.CodeAnalyzer {
#region Class Utils

    internal class Utils
    {
        static public EnvDTE.DTE DteMain;
        static public DAO.Database DBTeam = null;
        static string m_sLang;
        static string m_MsVBImportsString;

        #region Public methods
        
        /// <summary>
        /// Any exception, including a null FileCodeModel, leaves the result empty.
        /// </summary>
        public static string GetProjectItemLanguage(EnvDTE.ProjectItem piX)
        {
            string sLan = string.Empty;
            try
            {
                sLan = piX.FileCodeModel.Language;
            }
            catch
            {}
            return sLan;
        }
        
        /// <summary>
        /// Joins signature, kind, line and column with "::", for example "System.Int32 Add
        /// System.Int32 ::LocalVar::124::9".
        /// </summary>
        public static string GetKey(IProblem problem)
        {
            return string.Format("{0}::{1}::{2}::{3}", GetSignature(problem.CodElement), problem.Kind, problem.Line, problem.Col);
        }
        
        /// <summary>
        /// Builds return type, name and every parameter type, each followed by a space; a method
        /// taking two ints gives "System.Int32 Add System.Int32 System.Int32 ". Any exception gives
        /// "".
        /// </summary>
        public static string GetSignature(EnvDTE.CodeFunction cfX)
        {
            string sSig;
            try
            {
                StringBuilder sbParams = new StringBuilder();
                foreach (EnvDTE.CodeElement ceX in cfX.Parameters)
                {
                    EnvDTE.CodeParameter cpX = (EnvDTE.CodeParameter)ceX;
                    sbParams.Append(cpX.Type.AsFullName + " ");
                }
                sSig = string.Format("{0} {1} {2}", cfX.Type.AsFullName, cfX.Name, sbParams.ToString());
            }
            catch
            {
                sSig = "";
            }
            return sSig;
        }
        
        /// <summary>
        /// Only functions get the full signature; every other element kind uses its plain name.
        /// </summary>
        public static string GetSignature(EnvDTE.CodeElement ceX)
        {
            if (ceX.Kind == vsCMElement.vsCMElementFunction)
                return GetSignature(ceX as EnvDTE.CodeFunction);
            else
                return ceX.Name;
        }
        
        public static bool IsInitializeComponentMethod(CodeElement ceX)
        {
            try
            {
                if (ceX.Name.Equals("InitializeComponent")) return true;
            }
            catch
            {}
            return false;
        }

        /// <summary>
        /// True for a DllImport attribute, or in VB when the element ends on a line before its body
        /// start. Any exception, such as a non-function element failing the cast, gives false.
        /// </summary>
        public static bool IsAPIFunction(EnvDTE.CodeElement ceX)
        {
            try
            {
                EnvDTE.CodeFunction cfX = (EnvDTE.CodeFunction)ceX;
                if (HasAttribute(cfX, "System.Runtime.InteropServices.DllImportAttribute"))
                    return true;
                if (Utils.Language==CodeModelLanguageConstants.vsCMLanguageVB) 
                {
                    if (cfX.EndPoint.Line < cfX.GetStartPoint(vsCMPart.vsCMPartBody).Line)
                        return true;
                }
            }
            catch
            {}
            return false;
        }

        public static bool HasAttribute(EnvDTE.CodeFunction cfX, string name)
        {
            return HasAttribute(cfX.Attributes, name);
        }

        public static bool HasAttribute(EnvDTE.CodeType typeX, string name)
        {
            return HasAttribute(typeX.Attributes, name);
        }

        #endregion

        #region Public properties 

        public static string Language
        {
            get { return m_sLang; }
            set { m_sLang = value; }
        }

        #endregion

        #region Private methods

        /// <summary>
        /// Compares full names ignoring case and stops at the first match.
        /// </summary>
        private static bool HasAttribute(EnvDTE.CodeElements attributes, string name)
        {
            bool bHasIt = false;
            foreach (EnvDTE.CodeElement ce in attributes)
            {
                if (string.Compare(ce.FullName, name, true) == 0)
                {
                    bHasIt = true;
                    break;
                }
            }
            return bHasIt;
        }
        #endregion

        //-------------------------------------------------------------------------------------------------------
        internal static string MsVBImportsString
        {
            get { return m_MsVBImportsString; }
            set { m_MsVBImportsString = value; }
        }
                
        /// <summary>
        /// Unlike Grammar.IsChildOf, the node itself counts as a match; the climb ends at the
        /// target or at node 0, so a target of 0 always gives true.
        /// </summary>
        public static bool IsChildOf(int iNode, int iAParent)
        {
            int iXParent = iNode;
            while (true)
            {
                if (iXParent == iAParent)
                    return true;
                if (iXParent == 0)
                    return false;
                iXParent = Grammar.GetParent(iXParent);
            }
        }
        
        /// <summary>
        /// Needs the name "Main" and an STAThread attribute; the cast expects the element to be a
        /// function.
        /// </summary>
        internal static bool IsCSharpMain(EnvDTE.CodeElement ceX)
        {
            if (ceX.Name != "Main")
                return false;
            EnvDTE.CodeFunction cfX = (EnvDTE.CodeFunction)ceX;
            return Utils.HasAttribute(cfX.Attributes, "System.STAThreadAttribute");                
        }
        
        internal static EditPoint GetStartPoint(CodeElement ceX)
        {
            EditPoint edpt = null;
            if (ceX.Kind == vsCMElement.vsCMElementVariable)
            {
                EnvDTE.CodeVariable cvX = (EnvDTE.CodeVariable)ceX;
                try
                {
                    EnvDTE.CodeEnum ceParent = (EnvDTE.CodeEnum)cvX.Parent;  // Throws unless the variable is an enum member
                    edpt = ceX.GetStartPoint(vsCMPart.vsCMPartNavigate).CreateEditPoint();
                    // For a C# enum member, the navigate point is moved up one line and to the
                    // name on that line; a name at index 4 gives column offset 5.
                    if (Utils.Language == CodeModelLanguageConstants.vsCMLanguageCSharp)
                    {
                        edpt.LineUp(1);
                        string sLine0 = edpt.GetLines(edpt.Line, edpt.Line + 1);
                        int iNameIndex = sLine0.IndexOf(ceX.Name);
                        edpt.MoveToLineAndOffset(edpt.Line, iNameIndex + 1);
                    }
                }
                catch
                {
                    edpt = ceX.StartPoint.CreateEditPoint();
                }                
            }
            else
                edpt = ceX.StartPoint.CreateEditPoint();
            return edpt;
        }

        /// <summary>
        /// Valid means a non-empty name and a start line above 0; any exception reading either
        /// gives false.
        /// </summary>
        internal static bool IsCodeElementValid(CodeElement ceX)
        {
            try
            {
                if (ceX.Name.Length > 0)
                    return ceX.StartPoint.Line > 0;
                else
                    return false;
            }
            catch
            {
                return false;
            }
        }
    }
    #endregion Class Utils
}

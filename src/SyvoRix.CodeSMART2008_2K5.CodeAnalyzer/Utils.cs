/*
 * Static helpers over the Visual Studio code model for the code analysis. They work out a project
 * item's language, build signature strings and problem keys, and test code elements for
 * InitializeComponent, the IComponentConnector Connect method, DllImport, an STAThread Main,
 * validity and tool-generated classes. For ASP.NET code-behind files, GetAspxEventImplementations
 * finds the markup item with GetPiParent, opens its text with GetTextDocument, scans it with
 * GetMethodCalls, and stores the handler names in AspxEventImplementations. All state is held in
 * static fields and properties, so every caller sees the same language, flags and lists.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using EnvDTE;
using EnvDTE80;

namespace SyvoRix.CodeSMART2008_2K5.CodeAnalyzer
{
    /// <summary>
    /// Shared state for the analyser. DteMain must be set before GetTextDocument runs, because that
    /// method reads the window list from it. Language must be set before IsXamlConnectMethod is
    /// called, since that method reads m_sLang rather than the element's own language.
    /// </summary>
    static class Utils
    {
        public static EnvDTE.DTE DteMain;
        public static DAO.Database DBTeam;
        /// <summary>
        /// Both lists start as null. AspxEventImplementations is replaced only when
        /// GetAspxEventImplementations finds and opens a markup document. Otherwise it keeps its
        /// earlier value, which may still be null.
        /// </summary>
        public static List<string> ProcessedPartialClasses = null;
        public static List<string> AspxEventImplementations = null;

        //******************************************************************************
        //******************************************************************************
        public static string GetProjectItemLanguage(ProjectItem piX)
        {
            string sLang = string.Empty;
            try
            {
                // Some items have no code model, or throw when it is read; any failure leaves
                // sLang empty so the fallback below can run.
                sLang = piX.FileCodeModel.Language;
            }
            catch 
            {
            }

            if (sLang.Length > 0)
                return sLang;

            // Only web site project items get the extension-based fallback. Any other item with no
            // code model returns an empty string.
            VsWebSite.VSWebProjectItem webPi = piX.Object as VsWebSite.VSWebProjectItem;
            if (webPi != null)
            {
                string sName = piX.Name.ToLower();
                // These are the same identifiers IsXamlConnectMethod compares against for C# and
                // VB. Names are lower-cased first, so "Page.VB" is matched as well.
                if (sName.EndsWith(".vb"))
                    sLang = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}";
                else if (sName.EndsWith(".cs"))
                    sLang = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}";
                else
                    sLang = string.Empty;
            }

            return sLang;
        }
        //******************************************************************************
        //******************************************************************************
        public static string GetKey(IProblem problem)
        {
            return GetSignature(problem.CodElement) + "::" + problem.Kind.ToString() + "::" + problem.Line.ToString() + "::" + problem.Col.ToString();
        }
        //******************************************************************************
        //******************************************************************************
        public static string GetSignature(CodeFunction cfX)
        {
            // The signature is the return type's full name, then the function name, then each
            // parameter type's full name followed by a space. Parameter names are left out. For
            // return type R and parameter types A and B this gives "R Foo A B ", and with no
            // parameters it gives "R Foo ". Any exception while reading the model gives an empty
            // string. That includes a parameter that is not a CodeParameter2 and so casts to null.
            string sSignature;
            try
            {
                StringBuilder sb = new StringBuilder();
                foreach (CodeElement ceX in cfX.Parameters)
                {
                    CodeParameter2 parameter = ceX as CodeParameter2;
                    sb.Append(parameter.Type.AsFullName + " ");
                }
                sSignature = cfX.Type.AsFullName + " " + cfX.Name + " " + sb.ToString();
            }
            catch
            {
                sSignature = "";
            }
            return sSignature;
        }
        //******************************************************************************
        //******************************************************************************
        public static string GetSignature(CodeElement ceX)
        {
            // Only functions get the typed signature, so overloads give different strings. Every
            // other kind of element is identified by its bare Name.
            if (ceX.Kind == vsCMElement.vsCMElementFunction)
                return GetSignature(ceX as CodeFunction);

            return ceX.Name;
        }
        //******************************************************************************
        //******************************************************************************
        public static bool IsInitializeComponentMethod(CodeElement ceX)
        {
            try
            {
                // The match is exact and case-sensitive on the short name, so any method called
                // InitializeComponent qualifies, whatever its class or parameters. An exception
                // while reading the name gives false.
                if (ceX.Name.Equals("InitializeComponent"))
                    return true;
            }
            catch
            {
            }

            return false;
        }
        //******************************************************************************
        //******************************************************************************
        public static bool IsXamlConnectMethod(CodeElement ceX)
        {
            try
            {
                // An element gives false when m_sLang is empty or matches neither value. The two
                // branches test the same interface member, spelled once with dots and once with
                // underscores, and each is compared exactly.
                if (m_sLang == "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}") // CSharp
                {
                    if (ceX.Name.Equals("System.Windows.Markup.IComponentConnector.Connect"))
                        return true;
                }
                else if (m_sLang == "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}") // VB.NET
                {
                    if (ceX.Name.Equals("System_Windows_Markup_IComponentConnector_Connect"))
                        return true;
                }
            }
            catch
            {
            }

            return false;
        }
        //******************************************************************************
        //******************************************************************************
        public static bool IsAPIFunction(CodeElement ceX)
        {
            try
            {
                // The cast throws for any element that is not a CodeFunction2, and the catch turns
                // that into false. Callers can therefore pass any kind of element.
                CodeFunction2 cf2 = (CodeFunction2)ceX;
                return HasAttribute((CodeFunction)cf2, "System.Runtime.InteropServices.DllImportAttribute");
            }
            catch
            {
            }
            return false;
        }
        //******************************************************************************
        //******************************************************************************
        public static bool HasAttribute(CodeFunction cfX, string name)
        {
            return HasAttribute(cfX.Attributes, name);
        }
        //******************************************************************************
        //******************************************************************************
        public static bool HasAttribute(CodeType typeX, string name)
        {
            return HasAttribute(typeX.Attributes, name);
        }
        //******************************************************************************
        //******************************************************************************
        private static bool HasAttribute(CodeElements attributes, string name)
        {
            bool bHasAttribute = false;
            // Each attribute's FullName is compared with name, ignoring case, and the loop stops
            // at the first match. An empty collection gives false. The whole name must match, so a
            // short form such as "DllImport" finds nothing.
            foreach(CodeElement cfX in attributes)
            {
                if (string.Compare(cfX.FullName, name, true) == 0)
                {
                    bHasAttribute = true;
                    break;
                }
            }
            return bHasAttribute;
        }
        //******************************************************************************
        //******************************************************************************

        static string m_sLang = "";
        static public string Language
        {
            get
            {
                return m_sLang;
            }
            set
            {
                m_sLang = value;
            }
        }
        //******************************************************************************
        //******************************************************************************
        public static bool IsChildOf(int iNode, int iAParent)
        {
            // The walk starts at iNode and follows Grammar.GetParent until it meets iAParent
            // (true) or reaches node 0 (false). A node counts as its own child. The parent test
            // comes first, so when iAParent is 0, any node whose chain ends at 0 gives true. With
            // a chain of 7, 3, 0, IsChildOf(7, 3) is true on the second step and IsChildOf(7, 5)
            // is false at 0.
            int iCurr = iNode;
            for(;;)
            {
                if (iCurr == iAParent)
                    return true;

                if (iCurr == 0)
                    return false;

                iCurr = Grammar.GetParent(iCurr);
            }
        }
        //******************************************************************************
        //******************************************************************************
        internal static bool IsCSharpMain(CodeElement ceX)
        {
            // The name test is exact and case-sensitive. The cast is not guarded, so callers must
            // pass a function element whenever the name is Main, or InvalidCastException reaches
            // them. A Main without an STAThread attribute gives false.
            if (ceX.Name == "Main")
            {
                CodeFunction cf = (CodeFunction)ceX;
                return HasAttribute(cf.Attributes, "System.STAThreadAttribute");
            }
            return false;
        }
        //******************************************************************************
        //******************************************************************************
        //******************************************************************************
        static string m_MsVBImportsString = "";
        internal static string MsVBImportsString
        {
            get
            {
                return m_MsVBImportsString;
            }
            set
            {
                m_MsVBImportsString = value;
            }
        }
        //******************************************************************************
        //******************************************************************************
        internal static bool IsCodeElementValid(CodeElement ceX)
        {
            // An element is valid only when its name is non-empty and its start point is on a line
            // above 0. Any exception while reading either one gives false.
            try
            {
                if (ceX.Name.Length > 0)
                    return (ceX.StartPoint.Line > 0);
                else
                    return false;
            }
            catch
            {
                return false;
            }
        }
        //******************************************************************************
        //******************************************************************************
        internal static bool IsGeneratedByATool(ProjectItem piX)
        {
            // Only the first top-level namespace or class in the file is examined, whichever comes
            // first, and later classes are never looked at. For a namespace, the class examined is
            // its first member. If that member is not a class, the as cast gives null and the
            // result is false.
            try
            {
                CodeClass clAX = null;
                foreach (CodeElement ceX in piX.FileCodeModel.CodeElements)
                {
                    if (ceX.Kind == vsCMElement.vsCMElementNamespace)
                    {
                        CodeNamespace ns = ceX as CodeNamespace;
                        if (ns == null)
                            break;
                        // Members.Item uses a 1-based index, so this takes the first member. A
                        // namespace with no members throws, and the catch below turns that into
                        // false.
                        clAX = ns.Members.Item(1) as CodeClass;
                        break;
                    }
                    else if (ceX.Kind == vsCMElement.vsCMElementClass)
                    {
                        clAX = ceX as CodeClass;
                        break;
                    }
                }
                if (clAX != null)
                {
                    bool bIsDesignerCode = false;
                    foreach (CodeElement ceX in clAX.Attributes)
                    {
                        // The attribute's Name is compared exactly against three spellings of the
                        // same attribute: with a "Global." prefix, with "global::", and with no
                        // prefix. Any other spelling or letter case is not recognised.
                        if (ceX.Name == "Global.System.CodeDom.Compiler.GeneratedCodeAttribute" || ceX.Name == "global::System.CodeDom.Compiler.GeneratedCodeAttribute" || ceX.Name == "System.CodeDom.Compiler.GeneratedCodeAttribute")
                        {
                            bIsDesignerCode = true;
                            break;
                        }
                    }
                    return bIsDesignerCode;
                }
            }
            catch
            {
                return false;   // OK
            }
            return false;
        }
        //******************************************************************************
        //******************************************************************************
        static bool m_bIsAspxCodeBehindFile = false;
        public static bool IsAspxCodeBehindFile
        {
            get
            {
                return m_bIsAspxCodeBehindFile;
            }
            set
            {
                m_bIsAspxCodeBehindFile = value;
            }
        }
        //******************************************************************************
        //******************************************************************************
        internal static void GetAspxEventImplementations(ProjectItem piX)
        {
            // The name is lower-cased before the test, and only items ending in one of these six
            // code-behind suffixes are scanned. If the markup item or its text cannot be found,
            // AspxEventImplementations is left unchanged.
            string sFileName = piX.Name.ToLower();
            if (sFileName.EndsWith(".aspx.vb") || sFileName.EndsWith(".aspx.cs") || sFileName.EndsWith(".master.vb") || sFileName.EndsWith(".master.cs") || sFileName.EndsWith(".ascx.vb") || sFileName.EndsWith(".ascx.cs"))
            {
                ProjectItem piParent = GetPiParent(piX);
                if (piParent != null)
                {
                    TextDocument tdX = GetTextDocument(piParent);
                    if (tdX != null)
                    {
                        AspxEventImplementations = GetMethodCalls(tdX);
                    }
                }
            }
        }
        //******************************************************************************
        //******************************************************************************
        static List<string> GetMethodCalls(TextDocument tdX)
        {
            List<string> sMethodCalls = new List<string>();

            // find method calls and put it in the list
            bool bContinue = true;
            bool bFound = false;
            EditPoint epStart = null;
            EditPoint epEnd = null;
            TextRanges tr = null;
            // Matches inside hidden text are included, so collapsed regions of the markup are
            // still searched.
            int iFlags = (int)(vsFindOptions.vsFindOptionsRegularExpression | vsFindOptions.vsFindOptionsMatchInHiddenText); // regular expression search
            // FindPattern reads this pattern under the regular-expression flag, so it follows the
            // editor's own find syntax rather than System.Text.RegularExpressions.
            string sFind = @"<on:w>=:q";
            string sMethName = "";

            try
            {
                epStart = tdX.StartPoint.CreateEditPoint();
                do
                {
                    try
                    {
                        // On a match, FindPattern moves epStart to the start of the match and sets
                        // epEnd to its end. The GetText below therefore reads exactly the matched
                        // attribute.
                        bFound = epStart.FindPattern(sFind, iFlags, ref epEnd, ref tr);
                    }
                    catch
                    { }

                    if (!bFound)
                        break;

                    try
                    {
                        sMethName = epStart.GetText(epEnd);
                        // Removes the closing quote, then keeps everything after the first quote.
                        // For example, onclick="Btn_Click" becomes Btn_Click.
                        sMethName = sMethName.Substring(0, sMethName.Length - 1);
                        // If the text has no quote, IndexOf returns -1 and the whole remainder is
                        // kept. An empty match makes the first Substring throw, and the catch
                        // skips it. A handler name found twice is added twice.
                        sMethName = sMethName.Substring(sMethName.IndexOf('\"') + 1);
                        sMethodCalls.Add(sMethName);
                    }
                    catch 
                    {
                    }

                    // The scan continues only if the match end lies strictly after the current
                    // start. This stops an empty or backward match from repeating forever.
                    bContinue = false;
                    try
                    {
                        if (epEnd.Line > epStart.Line)
                            bContinue = true;
                        else if (epEnd.Line == epStart.Line && epEnd.LineCharOffset > epStart.LineCharOffset)
                            bContinue = true;

                        if (bContinue)
                            epStart.MoveToPoint(epEnd);
                    }
                    catch
                    {
                        bContinue = false;
                    }
                } while (bContinue && bFound != false);
            }
            catch
            {
            }

            // Names collected before a failure are still returned, and a document with no matches
            // gives an empty list.
            return sMethodCalls;
        }
        //******************************************************************************
        //******************************************************************************
        static TextDocument GetTextDocument(ProjectItem piParent)
        {
            TextDocument tdX = null;
            try
            {
                Window winX;
                // The same view-kind GUID is used both to test whether the item is open and to
                // open it. Any exception along the way makes the method return null.
                if (piParent.get_IsOpen("{7651A703-06E5-11D1-8EBD-00A0C90F26EA}"))
                {
                    tdX = piParent.Document.Object("TextDocument") as TextDocument;
                    if (tdX == null)
                    {
                        // Falls back to the document window whose item has the same name. Matching
                        // by name alone means the first window with that file name is used.
                        foreach (Window wnX in Utils.DteMain.Windows)
                        {
                            if (wnX.Type == vsWindowType.vsWindowTypeDocument && wnX.ProjectItem.Name == piParent.Name)
                            {
                                tdX = wnX.Document.Object("TextDocument") as TextDocument;
                                break;
                            }
                        }
                    }
                }
                else
                {
                    // If the item was closed, opening it here leaves it open in the editor, and
                    // nothing in this method closes it again.
                    winX = piParent.Open("{7651A703-06E5-11D1-8EBD-00A0C90F26EA}");
                    try
                    {
                        tdX = piParent.Document.Object("TextDocument") as TextDocument;
                    }
                    catch
                    {
                    }
                    if (tdX == null && winX != null)
                    {
                        tdX = winX.Document.Object("TextDocument") as TextDocument;
                    }
                }
            }
            catch
            {
            }

            return tdX;
        }
        //******************************************************************************
        //******************************************************************************
        static ProjectItem GetPiParent(ProjectItem piX)
        {
            ProjectItem piParent = null;
            ProjectItem piAskedForType = null;

            // ASPX code behind file
            try
            {
                // The first strategy takes the item that owns the collection holding piX, so a
                // code-behind file nested under another item resolves to that item. The owner is
                // accepted only when its Kind equals the GUID below.
                piAskedForType = piX.Collection.Parent as ProjectItem;
                if (piAskedForType != null && piAskedForType.Kind.Equals("{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}"))
                {
                    piParent = piAskedForType;
                } 
            }
            catch
            { }

            // WebUI code behind file
            if (piParent == null)
            {
                string sName = piX.Name.ToLower();
                // If that fails, it drops the last three characters and looks for a sibling with
                // that name. For example, "default.aspx.cs" becomes "default.aspx". Sibling names
                // are compared without regard to case.
                sName = sName.Substring(0, sName.Length - 3);
                try
                {
                    foreach (ProjectItem pi in piX.Collection)
                    {
                        if (pi.Name.ToLower().Equals(sName))
                        {
                            piParent = pi;
                            break;
                        }
                    }
                }
                catch
                {
                }
            }

            return piParent;
        }
        //******************************************************************************
        //******************************************************************************
    }
}

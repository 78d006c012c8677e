// Stand-in for Visual Studio's code model of a source file (EnvDTE.FileCodeModel, CodeElements and the code
// elements: CodeNamespace, CodeClass, CodeStruct, CodeInterface, CodeEnum, CodeFunction, CodeProperty,
// CodeVariable, CodeParameter, CodeAttribute, CodeTypeRef), read from Roslyn's syntax tree of the document's
// current text, C# or VB. It is read-only: the add-ins change code through the document's text.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using EnvDTE;
using Microsoft.CodeAnalysis;
using Cs = Microsoft.CodeAnalysis.CSharp.Syntax;
using Vb = Microsoft.CodeAnalysis.VisualBasic.Syntax;

namespace VisualStudioStandIn
{
    internal sealed class CodeModel
    {
        internal const string CSharp = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}", Basic = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}";
        private readonly Dictionary<SyntaxNode, CodeElement> elements = new Dictionary<SyntaxNode, CodeElement>();
        internal readonly SyntaxNode Root;
        internal readonly bool IsBasic;

        internal CodeModel(Document document, string text)
        {
            Document = document;
            Text = text;
            IsBasic = document.Language == "Basic";
            Root = IsBasic ? Microsoft.CodeAnalysis.VisualBasic.VisualBasicSyntaxTree.ParseText(text).GetRoot()
                : Microsoft.CodeAnalysis.CSharp.CSharpSyntaxTree.ParseText(text).GetRoot();
            FileCodeModel = new FileCodeModel(this);
        }

        internal Document Document { get; }

        public string Text { get; }

        public FileCodeModel FileCodeModel { get; }

        internal string Language
        {
            get { return IsBasic ? Basic : CSharp; }
        }

        /// <summary>The element of a node, the same object for the same node of this text.</summary>
        internal CodeElement Element(SyntaxNode node)
        {
            if (!elements.TryGetValue(node, out CodeElement element))
                elements[node] = element = new CodeElement(this, node);
            return element;
        }

        internal CodeElements Elements(object parent, IEnumerable<SyntaxNode> nodes)
        {
            return new CodeElements(this, parent, nodes.Select(Element).ToList());
        }

        /// <summary>The element nodes among a node's children (one per variable of a field declaration).</summary>
        internal IEnumerable<SyntaxNode> Members(SyntaxNode node)
        {
            foreach (SyntaxNode child in node.ChildNodes())
            {
                if (child is Cs.BaseFieldDeclarationSyntax field)
                    foreach (SyntaxNode variable in field.Declaration.Variables)
                        yield return variable;
                else if (child is Vb.FieldDeclarationSyntax vbField)
                    foreach (SyntaxNode name in vbField.Declarators.SelectMany(d => d.Names))
                        yield return name;
                else if (child is Cs.NamespaceDeclarationSyntax || child is Cs.MemberDeclarationSyntax || child is Cs.UsingDirectiveSyntax
                         || child is Vb.ImportsStatementSyntax || child is Vb.OptionStatementSyntax || child is Vb.DeclarationStatementSyntax)
                {
                    if (CodeElement.KindOf(child) != null)
                        yield return child;
                }
                else if (child is Vb.TypeStatementSyntax || child is Vb.EnumStatementSyntax)
                    continue;
            }
        }

        /// <summary>
        /// The indent level of the code that starts at the index, as the editor's smart indent gives it: one a
        /// brace or a VB block that holds it, and one a C# statement under if, else or a loop without braces and a
        /// statement of a case.
        /// </summary>
        internal int Depth(int index)
        {
            SyntaxToken token = Root.FindToken(index);
            // A comment or directive line before a block's end stands in the block.
            bool inTrivia = token.SpanStart > index;
            int depth = 0;
            foreach (SyntaxNode node in token.Parent.AncestorsAndSelf())
            {
                if (IsBasic)
                {
                    SyntaxNode first = node.ChildNodes().FirstOrDefault(), last = node.ChildNodes().LastOrDefault();
                    bool counts = node.GetType().Name.EndsWith("BlockSyntax") && !first.Span.Contains(token.SpanStart)
                        && !(last is Vb.EndBlockStatementSyntax || last is Vb.LoopStatementSyntax || last is Vb.NextStatementSyntax) | (!last.Span.Contains(token.SpanStart) || inTrivia)
                        && !node.ChildNodes().Any(c => (c is Vb.ElseIfBlockSyntax || c is Vb.ElseBlockSyntax || c is Vb.CatchBlockSyntax || c is Vb.FinallyBlockSyntax) && c.Span.Contains(token.SpanStart));
                    if (counts)
                        depth++;
                    continue;
                }
                SyntaxToken open = node.ChildTokens().FirstOrDefault(t => t.Text == "{");
                if (open.Text == "{" && open.SpanStart < token.SpanStart && (node.ChildTokens().LastOrDefault(t => t.Text == "}") != token || inTrivia))
                    depth++;
                if (node is Cs.SwitchSectionSyntax section && section.Statements.Count > 0 && token.SpanStart >= section.Statements[0].SpanStart)
                    depth++;
                if (node is Cs.StatementSyntax && !(node is Cs.BlockSyntax) && !(node is Cs.IfStatementSyntax && node.Parent is Cs.ElseClauseSyntax)
                    && (node.Parent is Cs.IfStatementSyntax || node.Parent is Cs.ElseClauseSyntax || node.Parent is Cs.WhileStatementSyntax || node.Parent is Cs.ForStatementSyntax
                        || node.Parent is Cs.CommonForEachStatementSyntax || node.Parent is Cs.DoStatementSyntax || node.Parent is Cs.UsingStatementSyntax || node.Parent is Cs.LockStatementSyntax))
                    depth++;
            }
            return depth;
        }

        /// <summary>The innermost element of the kind that holds the index; null where none does.</summary>
        public CodeElement ElementAt(int index, vsCMElement scope)
        {
            return Root.FindToken(Math.Min(index, Math.Max(0, Root.FullSpan.End - 1))).Parent.AncestorsAndSelf()
                .Where(n => n.Span.Start <= index && index <= n.Span.End && CodeElement.KindOf(n) == scope)
                .Select(Element).FirstOrDefault();
        }
    }

    public sealed class FileCodeModel : ComObject
    {
        private readonly CodeModel model;

        internal FileCodeModel(CodeModel model) : base(typeof(EnvDTE80.FileCodeModel2), typeof(EnvDTE.FileCodeModel), typeof(EnvDTE80.FileCodeModel2))
        {
            this.model = model;
        }

        public object DTE
        {
            get { return model.Document.Ide.Proxy; }
        }

        public ProjectItem Parent
        {
            get { return model.Document.ProjectItem; }
        }

        public string Language
        {
            get { return model.Language; }
        }

        public CodeElements CodeElements
        {
            get { return model.Elements(this, model.Members(model.Root)); }
        }

        public CodeElement CodeElementFromPoint(EditPoint point, vsCMElement scope)
        {
            return model.ElementAt(point.Index, scope) ?? throw new ArgumentException("No element of that kind is at the point.");
        }
    }

    [System.Reflection.DefaultMember("Item")]
    public sealed class CodeElements : ComObject
    {
        private readonly CodeModel model;
        private readonly List<CodeElement> list;

        internal List<CodeElement> List
        {
            get { return list; }
        }

        internal CodeElements(CodeModel model, object parent, List<CodeElement> list) : base(typeof(EnvDTE.CodeElements), typeof(EnvDTE.CodeElements))
        {
            this.model = model;
            Parent = parent;
            this.list = list;
        }

        public object DTE
        {
            get { return model?.Document.Ide.Proxy; }
        }

        public object Parent { get; }

        public int Count
        {
            get { return list.Count; }
        }

        public CodeElement Item(object index)
        {
            if (index is string name)
                return list.FirstOrDefault(e => e.Name == name) ?? throw new ArgumentException(name);
            return list[Convert.ToInt32(index) - 1];
        }

        public IEnumerator GetEnumerator()
        {
            return list.Select(e => e.Proxy).ToList().GetEnumerator();
        }
    }

    /// <summary>One code element; it answers the interfaces of its kind (CodeClass, CodeFunction ...).</summary>
    public sealed class CodeElement : ComObject
    {
        private CodeModel model;
        private SyntaxNode node;
        private readonly EditPoint anchor;

        internal CodeElement(CodeModel model, SyntaxNode node) : base(Interfaces(KindOf(node) ?? vsCMElement.vsCMElementOther))
        {
            this.model = model;
            this.node = node;
            Kind = KindOf(node) ?? vsCMElement.vsCMElementOther;
            anchor = new EditPoint(model.Document.TextDocument, node.SpanStart);
        }

        // An element follows the edits of its document, as Visual Studio's do: once the text has changed it stands
        // for the node of the new text, of its kind, that begins where it began (its start moves with the text).
        internal override void BeforeCall()
        {
            if (anchor == null || BaseName != null || model.Text == model.Document.TextDocument.Buffer.Text)
                return;
            CodeModel current = model.Document.CodeModel;
            SyntaxNode found = current.Root.DescendantNodes().FirstOrDefault(n => n.SpanStart == anchor.Index && KindOf(n) == Kind);
            if (found != null)
            {
                model = current;
                node = found;
            }
        }

        // The accessor of a property that declares none (a VB auto-implemented or a C# expression-bodied one).
        private CodeElement(CodeModel model, SyntaxNode node, vsCMFunction accessor) : base(Interfaces(vsCMElement.vsCMElementFunction))
        {
            this.model = model;
            this.node = node;
            Kind = vsCMElement.vsCMElementFunction;
            this.accessor = accessor;
        }

        private readonly vsCMFunction? accessor;

        private static Type[] Interfaces(vsCMElement kind)
        {
            var types = new List<Type>();
            switch (kind)
            {
                case vsCMElement.vsCMElementNamespace: types.Add(typeof(CodeNamespace)); break;
                case vsCMElement.vsCMElementClass:
                case vsCMElement.vsCMElementModule: types.AddRange(new[] { typeof(EnvDTE80.CodeClass2), typeof(CodeType) }); break;
                case vsCMElement.vsCMElementStruct: types.AddRange(new[] { typeof(EnvDTE80.CodeStruct2), typeof(CodeType) }); break;
                case vsCMElement.vsCMElementInterface: types.AddRange(new[] { typeof(EnvDTE80.CodeInterface2), typeof(CodeType) }); break;
                case vsCMElement.vsCMElementEnum: types.AddRange(new[] { typeof(CodeEnum), typeof(CodeType) }); break;
                case vsCMElement.vsCMElementDelegate: types.AddRange(new[] { typeof(EnvDTE80.CodeDelegate2), typeof(CodeType) }); break;
                case vsCMElement.vsCMElementFunction:
                case vsCMElement.vsCMElementDeclareDecl: types.Add(typeof(EnvDTE80.CodeFunction2)); break;
                case vsCMElement.vsCMElementProperty: types.Add(typeof(EnvDTE80.CodeProperty2)); break;
                case vsCMElement.vsCMElementVariable: types.Add(typeof(EnvDTE80.CodeVariable2)); break;
                case vsCMElement.vsCMElementEvent: types.Add(typeof(EnvDTE80.CodeEvent)); break;
                case vsCMElement.vsCMElementParameter: types.Add(typeof(EnvDTE80.CodeParameter2)); break;
                case vsCMElement.vsCMElementAttribute: types.Add(typeof(EnvDTE80.CodeAttribute2)); break;
                case vsCMElement.vsCMElementImportStmt: types.Add(typeof(EnvDTE80.CodeImport)); break;
            }
            types.Add(typeof(EnvDTE80.CodeElement2));
            return types.ToArray();
        }

        /// <summary>The kind of element a node is; null for a node that is none.</summary>
        internal static vsCMElement? KindOf(SyntaxNode node)
        {
            switch (node)
            {
                case Cs.NamespaceDeclarationSyntax _: case Vb.NamespaceBlockSyntax _: return vsCMElement.vsCMElementNamespace;
                case Cs.ClassDeclarationSyntax _: case Vb.ClassBlockSyntax _: return vsCMElement.vsCMElementClass;
                case Vb.ModuleBlockSyntax _: return vsCMElement.vsCMElementModule;
                case Cs.StructDeclarationSyntax _: case Vb.StructureBlockSyntax _: return vsCMElement.vsCMElementStruct;
                case Cs.InterfaceDeclarationSyntax _: case Vb.InterfaceBlockSyntax _: return vsCMElement.vsCMElementInterface;
                case Cs.EnumDeclarationSyntax _: case Vb.EnumBlockSyntax _: return vsCMElement.vsCMElementEnum;
                case Cs.DelegateDeclarationSyntax _: case Vb.DelegateStatementSyntax _: return vsCMElement.vsCMElementDelegate;
                case Cs.BaseMethodDeclarationSyntax _: case Cs.AccessorDeclarationSyntax _: case Vb.MethodBlockBaseSyntax _: return vsCMElement.vsCMElementFunction;
                case Vb.MethodStatementSyntax _: case Vb.SubNewStatementSyntax _: case Vb.OperatorStatementSyntax _:
                    return node.Parent is Vb.MethodBlockBaseSyntax ? (vsCMElement?)null : vsCMElement.vsCMElementFunction;
                case Vb.DeclareStatementSyntax _: return vsCMElement.vsCMElementDeclareDecl;
                case Cs.BasePropertyDeclarationSyntax p: return p is Cs.EventDeclarationSyntax ? vsCMElement.vsCMElementEvent : vsCMElement.vsCMElementProperty;
                case Vb.PropertyBlockSyntax _: return vsCMElement.vsCMElementProperty;
                case Vb.PropertyStatementSyntax _: return node.Parent is Vb.PropertyBlockSyntax ? (vsCMElement?)null : vsCMElement.vsCMElementProperty;
                case Vb.EventBlockSyntax _: return vsCMElement.vsCMElementEvent;
                case Vb.EventStatementSyntax _: return node.Parent is Vb.EventBlockSyntax ? (vsCMElement?)null : vsCMElement.vsCMElementEvent;
                case Cs.VariableDeclaratorSyntax v: return v.Parent.Parent is Cs.EventFieldDeclarationSyntax ? vsCMElement.vsCMElementEvent : vsCMElement.vsCMElementVariable;
                case Vb.ModifiedIdentifierSyntax _: return node.Parent is Vb.VariableDeclaratorSyntax ? vsCMElement.vsCMElementVariable : (vsCMElement?)null;
                case Cs.EnumMemberDeclarationSyntax _: case Vb.EnumMemberDeclarationSyntax _: return vsCMElement.vsCMElementVariable;
                case Cs.ParameterSyntax _: case Vb.ParameterSyntax _: return vsCMElement.vsCMElementParameter;
                case Cs.AttributeSyntax _: case Vb.AttributeSyntax _: return vsCMElement.vsCMElementAttribute;
                case Cs.UsingDirectiveSyntax _: case Vb.ImportsStatementSyntax _: return vsCMElement.vsCMElementImportStmt;
                case Vb.OptionStatementSyntax _: return vsCMElement.vsCMElementOptionStmt;
            }
            return null;
        }

        // The node that holds the declaration's words: a VB block's statement, a variable's field declaration.
        private SyntaxNode Declaration
        {
            get
            {
                switch (node)
                {
                    case Vb.TypeBlockSyntax t: return t.BlockStatement;
                    case Vb.EnumBlockSyntax e: return e.EnumStatement;
                    case Vb.NamespaceBlockSyntax n: return n.NamespaceStatement;
                    case Vb.MethodBlockBaseSyntax m: return m.BlockStatement;
                    case Vb.PropertyBlockSyntax p: return p.PropertyStatement;
                    case Vb.EventBlockSyntax e: return e.EventStatement;
                    case Vb.ModifiedIdentifierSyntax _: return node.Parent.Parent;
                    case Cs.VariableDeclaratorSyntax _: return node.Parent.Parent;
                }
                return node;
            }
        }

        private IEnumerable<SyntaxToken> Modifiers
        {
            get
            {
                object modifiers = Declaration.GetType().GetProperty("Modifiers")?.GetValue(Declaration);
                return modifiers is SyntaxTokenList list ? list.ToList() : new List<SyntaxToken>();
            }
        }

        private bool Has(string modifier)
        {
            return Modifiers.Any(m => string.Equals(m.Text, modifier, StringComparison.OrdinalIgnoreCase));
        }

        private SyntaxToken NameToken
        {
            get
            {
                switch (node)
                {
                    case Cs.BaseTypeDeclarationSyntax t: return t.Identifier;
                    case Cs.DelegateDeclarationSyntax d: return d.Identifier;
                    case Cs.MethodDeclarationSyntax m: return m.Identifier;
                    case Cs.ConstructorDeclarationSyntax c: return c.Identifier;
                    case Cs.DestructorDeclarationSyntax d: return d.Identifier;
                    case Cs.OperatorDeclarationSyntax o: return o.OperatorToken;
                    case Cs.PropertyDeclarationSyntax p: return p.Identifier;
                    case Cs.IndexerDeclarationSyntax i: return i.ThisKeyword;
                    case Cs.EventDeclarationSyntax e: return e.Identifier;
                    case Cs.AccessorDeclarationSyntax a: return a.Keyword;
                    case Cs.VariableDeclaratorSyntax v: return v.Identifier;
                    case Cs.EnumMemberDeclarationSyntax e: return e.Identifier;
                    case Cs.ParameterSyntax p: return p.Identifier;
                    case Vb.TypeBlockSyntax t: return t.BlockStatement.Identifier;
                    case Vb.EnumBlockSyntax e: return e.EnumStatement.Identifier;
                    case Vb.ConstructorBlockSyntax c: return c.SubNewStatement.NewKeyword;
                    case Vb.OperatorBlockSyntax o: return o.OperatorStatement.OperatorToken;
                    case Vb.AccessorBlockSyntax a: return a.AccessorStatement.AccessorKeyword;
                    case Vb.MethodBlockSyntax m: return m.SubOrFunctionStatement.Identifier;
                    case Vb.MethodStatementSyntax m: return m.Identifier;
                    case Vb.DeclareStatementSyntax d: return d.Identifier;
                    case Vb.DelegateStatementSyntax d: return d.Identifier;
                    case Vb.PropertyBlockSyntax p: return p.PropertyStatement.Identifier;
                    case Vb.PropertyStatementSyntax p: return p.Identifier;
                    case Vb.EventBlockSyntax e: return e.EventStatement.Identifier;
                    case Vb.EventStatementSyntax e: return e.Identifier;
                    case Vb.ModifiedIdentifierSyntax m: return m.Identifier;
                    case Vb.EnumMemberDeclarationSyntax e: return e.Identifier;
                    case Vb.ParameterSyntax p: return p.Identifier.Identifier;
                }
                return default(SyntaxToken);
            }
        }

        public object DTE
        {
            get { return model.Document.Ide.Proxy; }
        }

        public vsCMElement Kind { get; }

        public string Language
        {
            get { return model.Language; }
        }

        // A base named in the declaration stands outside the project (its declaration isn't read): it has no project
        // item, as Visual Studio's external elements have none.
        public ProjectItem ProjectItem
        {
            get { return BaseName == null ? model.Document.ProjectItem : null; }
        }

        public vsCMInfoLocation InfoLocation
        {
            get { return BaseName == null ? vsCMInfoLocation.vsCMInfoLocationProject : vsCMInfoLocation.vsCMInfoLocationExternal; }
        }

        public bool IsCodeType
        {
            get { return Interfaces(Kind).Contains(typeof(CodeType)); }
        }

        public string Name
        {
            get
            {
                switch (node)
                {
                    case Cs.NamespaceDeclarationSyntax n: return n.Name.ToString();
                    case Vb.NamespaceBlockSyntax n: return n.NamespaceStatement.Name.ToString();
                    case Cs.UsingDirectiveSyntax u: return u.Name.ToString();
                    case Vb.ImportsStatementSyntax i: return string.Join(", ", i.ImportsClauses.Select(c => c.ToString()));
                    case Cs.AttributeSyntax a: return a.Name.ToString();
                    case Vb.AttributeSyntax a: return a.Name.ToString();
                    case Vb.OptionStatementSyntax o: return o.ToString();
                    case Cs.ConversionOperatorDeclarationSyntax c: return c.Type.ToString();
                }
                if (BaseName != null)
                    return SimpleName(BaseName);
                SyntaxToken name = NameToken;
                return name.ValueText;
            }
        }

        // A type's name without the namespaces and types before it (System.Object: Object).
        private static string SimpleName(string name)
        {
            int depth = 0, last = -1;
            for (int i = 0; i < name.Length; i++)
            {
                if (name[i] == '<' || name[i] == '(')
                    depth++;
                else if (name[i] == '>' || name[i] == ')')
                    depth--;
                else if (name[i] == '.' && depth == 0)
                    last = i;
            }
            return name.Substring(last + 1);
        }

        /// <summary>The name with those of the namespaces and types that hold it (a base named in a declaration: as
        /// written there).</summary>
        public string FullName
        {
            get
            {
                if (BaseName != null)
                    return BaseName;
                CodeElement parent = Parent as CodeElement;
                return parent != null && Kind != vsCMElement.vsCMElementParameter && Kind != vsCMElement.vsCMElementAttribute ? parent.FullName + "." + Name : Name;
            }
        }

        /// <summary>The element that holds it, or the file's code model at the top.</summary>
        public object Parent
        {
            get
            {
                SyntaxNode holder = node.Parent;
                while (holder != null && (KindOf(holder) == null || holder == Declaration || holder is Vb.FieldDeclarationSyntax))
                    holder = holder.Parent;
                return holder == null ? (object)model.FileCodeModel : model.Element(holder);
            }
        }

        public CodeElements Collection
        {
            get { return Parent is CodeElement parent ? parent.Children : model.FileCodeModel.CodeElements; }
        }

        public vsCMAccess Access
        {
            get
            {
                bool isPublic = Has("public"), isPrivate = Has("private"), isProtected = Has("protected"), isFriend = Has("internal") || Has("friend");
                if (isProtected && isFriend) return vsCMAccess.vsCMAccessProjectOrProtected;
                if (isPrivate && isProtected) return vsCMAccess.vsCMAccessAssemblyOrFamily;
                if (isPublic) return vsCMAccess.vsCMAccessPublic;
                if (isPrivate) return vsCMAccess.vsCMAccessPrivate;
                if (isProtected) return vsCMAccess.vsCMAccessProtected;
                if (isFriend) return vsCMAccess.vsCMAccessProject;
                // Without a word: what each language gives the place.
                CodeElement parent = Parent as CodeElement;
                vsCMElement holder = parent?.Kind ?? vsCMElement.vsCMElementNamespace;
                if (holder == vsCMElement.vsCMElementInterface || holder == vsCMElement.vsCMElementEnum)
                    return vsCMAccess.vsCMAccessPublic;
                if (holder == vsCMElement.vsCMElementNamespace)
                    return vsCMAccess.vsCMAccessProject;
                if (model.IsBasic)
                    return Kind == vsCMElement.vsCMElementVariable && holder != vsCMElement.vsCMElementStruct ? vsCMAccess.vsCMAccessPrivate : vsCMAccess.vsCMAccessPublic;
                return vsCMAccess.vsCMAccessPrivate;
            }
        }

        public bool IsShared
        {
            get { return Has("static") || Has("shared") || Has("const") || node.Parent?.Parent is Vb.ModuleBlockSyntax; }
        }

        public EnvDTE80.vsCMParameterKind ParameterKind
        {
            get
            {
                var kind = EnvDTE80.vsCMParameterKind.vsCMParameterKindNone;
                if (Has("Optional") || (node as Cs.ParameterSyntax)?.Default != null) kind |= EnvDTE80.vsCMParameterKind.vsCMParameterKindOptional;
                if (Has("ref") || Has("ByRef")) kind |= EnvDTE80.vsCMParameterKind.vsCMParameterKindRef;
                if (Has("out")) kind |= EnvDTE80.vsCMParameterKind.vsCMParameterKindOut;
                if (Has("params") || Has("ParamArray")) kind |= EnvDTE80.vsCMParameterKind.vsCMParameterKindParamArray;
                return kind;
            }
        }

        public EnvDTE80.vsCMConstKind ConstKind
        {
            get { return Has("const") ? EnvDTE80.vsCMConstKind.vsCMConstKindConst : Has("readonly") ? EnvDTE80.vsCMConstKind.vsCMConstKindReadOnly : EnvDTE80.vsCMConstKind.vsCMConstKindNone; }
        }

        public bool IsConstant
        {
            get { return Has("const") || Kind == vsCMElement.vsCMElementVariable && (node is Cs.EnumMemberDeclarationSyntax || node is Vb.EnumMemberDeclarationSyntax); }
        }

        public bool IsAbstract
        {
            get { return Has("abstract") || Has("MustInherit") || Has("MustOverride"); }
        }

        public EnvDTE80.vsCMInheritanceKind InheritanceKind
        {
            get
            {
                if (Has("sealed") || Has("NotInheritable")) return EnvDTE80.vsCMInheritanceKind.vsCMInheritanceKindSealed;
                if (Has("abstract") || Has("MustInherit")) return EnvDTE80.vsCMInheritanceKind.vsCMInheritanceKindAbstract;
                return Has("new") || Has("Shadows") ? EnvDTE80.vsCMInheritanceKind.vsCMInheritanceKindNew : EnvDTE80.vsCMInheritanceKind.vsCMInheritanceKindNone;
            }
        }

        public EnvDTE80.vsCMDataTypeKind DataTypeKind
        {
            get { return Has("partial") ? EnvDTE80.vsCMDataTypeKind.vsCMDataTypeKindPartial : EnvDTE80.vsCMDataTypeKind.vsCMDataTypeKindMain; }
        }

        /// <summary>A type's declarations: the stand-in knows the one in this file.</summary>
        public CodeElements Parts
        {
            get { return new CodeElements(model, this, new List<CodeElement> { this }); }
        }

        public bool MustImplement
        {
            get { return Has("abstract") || Has("MustOverride") || (Parent as CodeElement)?.Kind == vsCMElement.vsCMElementInterface; }
        }

        public bool CanOverride
        {
            get { return node is Cs.AccessorDeclarationSyntax || node is Vb.AccessorBlockSyntax ? ((CodeElement)Parent).CanOverride : (Has("abstract") || Has("MustOverride") || Has("virtual") || Has("Overridable") || Has("override") || Has("Overrides")) && !Has("sealed") && !Has("NotOverridable") || (Parent as CodeElement)?.Kind == vsCMElement.vsCMElementInterface; }
        }

        public EnvDTE80.vsCMOverrideKind OverrideKind
        {
            get
            {
                // An accessor is overridden with its property, as Visual Studio answers.
                if (node is Cs.AccessorDeclarationSyntax || node is Vb.AccessorBlockSyntax)
                    return ((CodeElement)Parent).OverrideKind;
                var kind = EnvDTE80.vsCMOverrideKind.vsCMOverrideKindNone;
                if (Has("abstract") || Has("MustOverride")) kind |= EnvDTE80.vsCMOverrideKind.vsCMOverrideKindAbstract;
                if (Has("virtual") || Has("Overridable")) kind |= EnvDTE80.vsCMOverrideKind.vsCMOverrideKindVirtual;
                if (Has("override") || Has("Overrides")) kind |= EnvDTE80.vsCMOverrideKind.vsCMOverrideKindOverride;
                if (Has("new") || Has("Shadows")) kind |= EnvDTE80.vsCMOverrideKind.vsCMOverrideKindNew;
                if (Has("sealed") || Has("NotOverridable")) kind |= EnvDTE80.vsCMOverrideKind.vsCMOverrideKindSealed;
                return kind;
            }
        }

        public vsCMFunction FunctionKind
        {
            get
            {
                if (accessor != null)
                    return accessor.Value;
                switch (node)
                {
                    case Cs.ConstructorDeclarationSyntax _: case Vb.ConstructorBlockSyntax _: case Vb.SubNewStatementSyntax _: return vsCMFunction.vsCMFunctionConstructor;
                    case Cs.DestructorDeclarationSyntax _: return vsCMFunction.vsCMFunctionDestructor;
                    case Cs.OperatorDeclarationSyntax _: case Cs.ConversionOperatorDeclarationSyntax _: case Vb.OperatorBlockSyntax _: case Vb.OperatorStatementSyntax _: return vsCMFunction.vsCMFunctionOperator;
                    case Cs.AccessorDeclarationSyntax a: return a.Keyword.ValueText == "get" ? vsCMFunction.vsCMFunctionPropertyGet : vsCMFunction.vsCMFunctionPropertySet;
                    case Vb.AccessorBlockSyntax a: return a.AccessorStatement.AccessorKeyword.ValueText.Equals("Get", StringComparison.OrdinalIgnoreCase) ? vsCMFunction.vsCMFunctionPropertyGet : vsCMFunction.vsCMFunctionPropertySet;
                }
                if (model.IsBasic)
                    return Declaration.ChildTokens().Any(t => t.ValueText.Equals("Sub", StringComparison.OrdinalIgnoreCase)) ? vsCMFunction.vsCMFunctionSub : vsCMFunction.vsCMFunctionFunction;
                return vsCMFunction.vsCMFunctionFunction;
            }
        }

        /// <summary>The type that a function returns, a property or a variable holds, a parameter takes.</summary>
        public CodeTypeRef Type
        {
            get
            {
                SyntaxNode declaration = Declaration;
                switch (declaration)
                {
                    case Cs.MethodDeclarationSyntax m: return new CodeTypeRef(this, m.ReturnType.ToString());
                    case Cs.DelegateDeclarationSyntax d: return new CodeTypeRef(this, d.ReturnType.ToString());
                    case Cs.OperatorDeclarationSyntax o: return new CodeTypeRef(this, o.ReturnType.ToString());
                    case Cs.ConversionOperatorDeclarationSyntax c: return new CodeTypeRef(this, c.Type.ToString());
                    case Cs.BasePropertyDeclarationSyntax p: return new CodeTypeRef(this, p.Type.ToString());
                    case Cs.BaseFieldDeclarationSyntax f: return new CodeTypeRef(this, f.Declaration.Type.ToString());
                    case Cs.ParameterSyntax p: return new CodeTypeRef(this, p.Type?.ToString() ?? "object");
                    case Cs.AccessorDeclarationSyntax _: return ((CodeElement)Parent).Type;
                    case Cs.EnumMemberDeclarationSyntax _: return new CodeTypeRef(this, ((CodeElement)Parent).Name);
                    case Vb.EnumMemberDeclarationSyntax _: return new CodeTypeRef(this, ((CodeElement)Parent).Name);
                    case Vb.FieldDeclarationSyntax _: return new CodeTypeRef(this, AsClause(((Vb.VariableDeclaratorSyntax)node.Parent).AsClause, "Object"));
                    case Vb.AccessorStatementSyntax _: return ((CodeElement)Parent).Type;
                    // A VB Sub New returns nothing, as a Sub: Visual Studio gives it a Void type.
                    case Vb.SubNewStatementSyntax _: return new CodeTypeRef(this, "Void");
                }
                var asClause = declaration.GetType().GetProperty("AsClause");
                if (asClause == null)
                    return null;
                return new CodeTypeRef(this, AsClause((Vb.AsClauseSyntax)asClause.GetValue(declaration), FunctionKind == vsCMFunction.vsCMFunctionSub && Kind == vsCMElement.vsCMElementFunction ? "Void" : "Object"));
            }
        }

        private static string AsClause(Vb.AsClauseSyntax clause, string none)
        {
            return clause == null ? none : clause is Vb.SimpleAsClauseSyntax simple ? simple.Type.ToString() : ((Vb.AsNewClauseSyntax)clause).NewExpression.ChildNodes().First(n => n is Vb.TypeSyntax).ToString();
        }

        public string InitExpression
        {
            get
            {
                switch (node)
                {
                    case Cs.VariableDeclaratorSyntax v: return v.Initializer?.Value.ToString();
                    case Cs.EnumMemberDeclarationSyntax e: return e.EqualsValue?.Value.ToString();
                    case Vb.ModifiedIdentifierSyntax m: return ((Vb.VariableDeclaratorSyntax)m.Parent).Initializer?.Value.ToString();
                    case Vb.EnumMemberDeclarationSyntax e: return e.Initializer?.Value.ToString();
                    case Cs.ParameterSyntax p: return p.Default?.Value.ToString();
                    case Vb.ParameterSyntax p: return p.Default?.Value.ToString();
                }
                return null;
            }
        }

        public string DefaultValue
        {
            get { return InitExpression; }
        }

        /// <summary>An import statement's alias: A of Imports A = B or using A = B; else empty.</summary>
        public string Alias
        {
            get
            {
                switch (node)
                {
                    case Cs.UsingDirectiveSyntax u: return u.Alias?.Name.Identifier.ValueText ?? "";
                    case Vb.ImportsStatementSyntax i: return (i.ImportsClauses.FirstOrDefault() as Vb.SimpleImportsClauseSyntax)?.Alias?.Identifier.ValueText ?? "";
                }
                throw new NotImplementedException(Interfaces(Kind)[0].Name + ".get_Alias");
            }
        }

        /// <summary>An import statement's namespace (or type): B of Imports A = B or using A = B;, System of using
        /// System; (a VB XML namespace import: as written).</summary>
        public object Namespace
        {
            get
            {
                switch (node)
                {
                    case Cs.UsingDirectiveSyntax u: return u.Name.ToString();
                    case Vb.ImportsStatementSyntax i:
                        Vb.ImportsClauseSyntax clause = i.ImportsClauses.FirstOrDefault();
                        return clause is Vb.SimpleImportsClauseSyntax simple ? simple.Name.ToString() : clause?.ToString() ?? "";
                }
                throw new NotImplementedException(Interfaces(Kind)[0].Name + ".get_Namespace");
            }
        }

        /// <summary>An attribute's arguments as written.</summary>
        public string Value
        {
            get
            {
                switch (node)
                {
                    case Cs.AttributeSyntax a: return a.ArgumentList == null ? "" : string.Join(", ", a.ArgumentList.Arguments.Select(x => x.ToString()));
                    case Vb.AttributeSyntax a: return a.ArgumentList == null ? "" : string.Join(", ", a.ArgumentList.Arguments.Select(x => x.ToString()));
                }
                return InitExpression;
            }
        }

        public CodeElements Members
        {
            get
            {
                if (node is Cs.BasePropertyDeclarationSyntax || node is Vb.PropertyBlockSyntax || node is Vb.EventBlockSyntax)
                    return model.Elements(this, Enumerable.Empty<SyntaxNode>());
                return model.Elements(this, model.Members(node));
            }
        }

        public CodeElements Parameters
        {
            get
            {
                SyntaxNode list = Declaration.ChildNodes().FirstOrDefault(n => n is Cs.BaseParameterListSyntax || n is Vb.ParameterListSyntax);
                return model.Elements(this, list?.ChildNodes().Where(n => KindOf(n) == vsCMElement.vsCMElementParameter) ?? Enumerable.Empty<SyntaxNode>());
            }
        }

        public CodeElements Attributes
        {
            get
            {
                return model.Elements(this, Declaration.ChildNodes().Where(n => n is Cs.AttributeListSyntax || n is Vb.AttributeListSyntax)
                    .SelectMany(l => l.ChildNodes()).Where(n => KindOf(n) == vsCMElement.vsCMElementAttribute));
            }
        }

        /// <summary>Attributes, parameters and members.</summary>
        public CodeElements Children
        {
            get
            {
                var all = new List<CodeElement>();
                foreach (CodeElements part in new[] { Attributes, Parameters, Members })
                    all.AddRange(part.List);
                return new CodeElements(model, this, all);
            }
        }

        private IEnumerable<string> BaseNames(bool inherited)
        {
            // A type outside the file (a base named in a declaration): its declaration isn't read.
            if (BaseName != null)
                return Enumerable.Empty<string>();
            switch (node)
            {
                case Cs.TypeDeclarationSyntax t:
                    var names = t.BaseList?.Types.Select(b => b.Type.ToString()).ToList() ?? new List<string>();
                    // C# lists a class's base class first; an interface's bases are all interfaces. A class that names
                    // no base class derives from System.Object, which Visual Studio's C# code model gives as its base.
                    bool baseClass = names.Count > 0 && !IsInterfaceName(names[0]);
                    if (node is Cs.ClassDeclarationSyntax)
                        return inherited ? (baseClass ? names.Take(1) : new[] { "System.Object" }) : names.Skip(baseClass ? 1 : 0);
                    return inherited == node is Cs.InterfaceDeclarationSyntax ? names : Enumerable.Empty<string>();
                case Vb.TypeBlockSyntax b:
                    return inherited ? b.Inherits.SelectMany(i => i.Types).Select(x => x.ToString()) : b.Implements.SelectMany(i => i.Types).Select(x => x.ToString());
            }
            return Enumerable.Empty<string>();
        }

        // Without the compilation, a C# base is taken for an interface by the convention of its name (IName).
        private static bool IsInterfaceName(string name)
        {
            string simple = name.Split('.').Last();
            return simple.Length > 1 && simple[0] == 'I' && char.IsUpper(simple[1]);
        }

        public CodeElements Bases
        {
            get { return new CodeElements(model, this, BaseNames(true).Select(TypeNamed).ToList()); }
        }

        public CodeElements ImplementedInterfaces
        {
            get { return new CodeElements(model, this, BaseNames(false).Select(TypeNamed).ToList()); }
        }

        /// <summary>Writes the attribute on a line of its own above the declaration, with the declaration's indent.</summary>
        public CodeElement AddAttribute(string name, string value, object position = null)
        {
            if (Current != this)
                return Current.AddAttribute(name, value, position);
            TextBuffer text = model.Document.TextDocument.Buffer;
            int start = text.LineStart(text.LineOf(node.SpanStart));
            string indent = text.Text.Substring(start, node.SpanStart - start);
            string attribute = model.IsBasic ? "<" + name + "(" + value + ")> _" : "[" + name + (value.Length > 0 ? "(" + value + ")" : "") + "]";
            text.Replace(start, start, indent + attribute + NewLine);
            // Visual Studio returns the new CodeAttribute; this stub returns null. It also ignores
            // position and always writes the attribute first, on the declaration's first line, so
            // it lands above any attributes already there.
            return null;
        }

        /// <summary>
        /// Writes the interface into the type's declaration: at the end of a C# base list (or as one after the name), or
        /// as a VB Implements line after the header's Inherits and Implements lines.
        /// </summary>
        public CodeElement AddImplementedInterface(object @base, object position = null)
        {
            if (Current != this)
                return Current.AddImplementedInterface(@base, position);
            string name = @base is CodeElement element ? element.FullName : Convert.ToString(@base);
            TextBuffer text = model.Document.TextDocument.Buffer;
            switch (node)
            {
                case Cs.TypeDeclarationSyntax t when t.BaseList != null:
                    text.Replace(t.BaseList.Span.End, t.BaseList.Span.End, ", " + name);
                    break;
                case Cs.TypeDeclarationSyntax t:
                    int end = t.TypeParameterList?.Span.End ?? t.Identifier.Span.End;
                    text.Replace(end, end, " : " + name);
                    break;
                case Vb.TypeBlockSyntax b:
                    SyntaxNode last = b.Implements.LastOrDefault() ?? b.Inherits.LastOrDefault() ?? (SyntaxNode)b.BlockStatement;
                    int start = text.LineStart(text.LineOf(last.Span.End) + 1);
                    text.Replace(start, start, "Implements " + name + NewLine);
                    break;
                default:
                    throw new System.Runtime.InteropServices.COMException("The element implements no interfaces.");
            }
            // Visual Studio returns the added CodeInterface; this stub returns null. It ignores
            // position and always writes the name after the bases already written.
            return null;
        }

        // The line break of the document's text.
        private string NewLine
        {
            get { return model.Document.TextDocument.Buffer.Text.Contains("\r\n") ? "\r\n" : "\n"; }
        }

        // A base type named in a declaration: an element that answers its name only.
        private string BaseName;

        // A type that a type reference names, as such an element (of a class declared nowhere).
        internal CodeElement Named(string name)
        {
            return new CodeElement(model, Microsoft.CodeAnalysis.CSharp.SyntaxFactory.ClassDeclaration(name)) { BaseName = name };
        }

        // A base type: the type of that name declared in this file, else such an element.
        private CodeElement TypeNamed(string name)
        {
            SyntaxNode declared = node.SyntaxTree.GetRoot().DescendantNodes()
                .FirstOrDefault(n => (n is Cs.BaseTypeDeclarationSyntax || n is Vb.TypeBlockSyntax) && model.Element(n).Name == name.Split('.').Last());
            return declared != null ? model.Element(declared) : Named(name);
        }

        public bool IsGeneric
        {
            get { return node.ChildNodes().Any(n => n is Cs.TypeParameterListSyntax) || Declaration.ChildNodes().Any(n => n is Vb.TypeParameterListSyntax); }
        }

        /// <summary>Whether the type that holds it has other members of its name.</summary>
        public bool IsOverloaded
        {
            get { return Parent is CodeElement holder && holder.Members.List.Count(m => m.Name == Name) > 1; }
        }

        public CodeElement Getter
        {
            get { return Accessor(true); }
        }

        public CodeElement Setter
        {
            get { return Accessor(false); }
        }

        private CodeElement Accessor(bool getter)
        {
            string keyword = getter ? "get" : "set";
            SyntaxNode accessor = node.DescendantNodes().FirstOrDefault(n =>
                n is Cs.AccessorDeclarationSyntax a && a.Keyword.ValueText == keyword
                || n is Vb.AccessorBlockSyntax b && b.AccessorStatement.AccessorKeyword.ValueText.Equals(keyword, StringComparison.OrdinalIgnoreCase));
            if (accessor != null)
                return model.Element(accessor);
            // A VB auto-implemented property reads and writes unless it says otherwise.
            if (accessor == null && (node is Vb.PropertyStatementSyntax && !Has(getter ? "WriteOnly" : "ReadOnly") || node is Cs.PropertyDeclarationSyntax p && p.ExpressionBody != null && getter))
                return new CodeElement(model, node, getter ? vsCMFunction.vsCMFunctionPropertyGet : vsCMFunction.vsCMFunctionPropertySet);
            return null;
        }

        public string DocComment
        {
            get
            {
                SyntaxTrivia trivia = Declaration.GetLeadingTrivia().LastOrDefault(t => t.HasStructure && t.ToFullString().TrimStart().StartsWith(model.IsBasic ? "'''" : "///"));
                if (trivia == default(SyntaxTrivia))
                    return "";
                string prefix = model.IsBasic ? "'''" : "///";
                return "<doc>\r\n" + string.Join("\r\n", trivia.ToFullString().Split('\n').Select(l => l.Trim()).Where(l => l.Length > 0)
                    .Select(l => l.StartsWith(prefix) ? l.Substring(prefix.Length).Trim() : l)) + "\r\n</doc>";
            }
        }

        /// <summary>The declaration as the flags ask: name, with the parameters' types or names, the type.</summary>
        public string Prototype(int flags)
        {
            string name = (flags & (int)vsCMPrototype.vsCMPrototypeFullname) != 0 ? FullName : (flags & (int)vsCMPrototype.vsCMPrototypeNoName) != 0 ? "" : Name;
            if ((flags & (int)vsCMPrototype.vsCMPrototypeUniqueSignature) != 0)
                return FullName + "(" + string.Join(",", Parameters.List.Select(p => p.Type?.AsFullName)) + ")";
            string text = name;
            if ((flags & ((int)vsCMPrototype.vsCMPrototypeParamTypes | (int)vsCMPrototype.vsCMPrototypeParamNames)) != 0 && Kind != vsCMElement.vsCMElementVariable)
                text += "(" + string.Join(", ", Parameters.List.Select(p =>
                    ((flags & (int)vsCMPrototype.vsCMPrototypeParamNames) != 0 ? p.Name : "")
                    + ((flags & (int)vsCMPrototype.vsCMPrototypeParamNames) != 0 && (flags & (int)vsCMPrototype.vsCMPrototypeParamTypes) != 0 ? (model.IsBasic ? " As " : " ") : "")
                    + ((flags & (int)vsCMPrototype.vsCMPrototypeParamTypes) != 0 ? p.Type?.AsString : ""))) + ")";
            if ((flags & (int)vsCMPrototype.vsCMPrototypeType) != 0 && Type != null)
                text = model.IsBasic ? text + " As " + Type.AsString : Type.AsString + " " + text;
            return text.Trim();
        }

        public EditPoint StartPoint
        {
            get { return GetStartPoint(vsCMPart.vsCMPartWholeWithAttributes); }
        }

        public EditPoint EndPoint
        {
            get { return GetEndPoint(vsCMPart.vsCMPartWholeWithAttributes); }
        }

        private EditPoint Point(int index)
        {
            return new EditPoint(model.Document.TextDocument, index, typeof(TextPoint));
        }

        // A block's body: from the line after its header to the start of the line of its end.
        private int[] Body()
        {
            TextBuffer text = model.Document.TextDocument.Buffer;
            SyntaxToken open = node.ChildNodes().OfType<Cs.BlockSyntax>().Select(b => b.OpenBraceToken)
                .Concat(node.ChildNodes().OfType<Cs.AccessorListSyntax>().Select(a => a.OpenBraceToken))
                .Concat(node.ChildTokens().Where(t => t.ValueText == "{")).FirstOrDefault();
            SyntaxToken close = open.Parent?.ChildTokens().LastOrDefault(t => t.ValueText == "}") ?? default(SyntaxToken);
            if (model.IsBasic && Declaration != node)
            {
                SyntaxNode end = node.ChildNodes().LastOrDefault(n => n is Vb.EndBlockStatementSyntax);
                if (end != null)
                    return new[] { text.LineStart(text.LineOf(Declaration.Span.End) + 1), text.LineStart(text.LineOf(end.SpanStart)) };
            }
            if (open.Parent == null)
                return null;
            int start = text.LineOf(open.Span.End) == text.LineOf(close.SpanStart) ? open.Span.End : text.LineStart(text.LineOf(open.Span.End) + 1);
            int finish = text.LineOf(open.Span.End) == text.LineOf(close.SpanStart) ? close.SpanStart : text.LineStart(text.LineOf(close.SpanStart));
            return new[] { start, finish };
        }

        private int AttributesEnd
        {
            get
            {
                SyntaxNode last = Declaration.ChildNodes().LastOrDefault(n => n is Cs.AttributeListSyntax || n is Vb.AttributeListSyntax);
                return last == null ? Declaration.SpanStart : last.GetLastToken().GetNextToken().SpanStart;
            }
        }

        // The same element in the document's current text (the one of its kind and full name at the same place in
        // their order): Visual Studio's elements follow the edits made after they were read, and so do their points.
        private CodeElement Current
        {
            get
            {
                CodeModel now = model.Document.CodeModel;
                if (now == null || now == model)
                    return this;
                int ordinal = model.Root.DescendantNodes().Where(n => KindOf(n) == Kind).Select(model.Element).Where(e => e.FullName == FullName).ToList().IndexOf(this);
                return now.Root.DescendantNodes().Where(n => KindOf(n) == Kind).Select(now.Element).Where(e => e.FullName == FullName).ElementAtOrDefault(ordinal) ?? this;
            }
        }

        public EditPoint GetStartPoint(vsCMPart part)
        {
            if (Current != this)
                return Current.GetStartPoint(part);
            switch (part)
            {
                case vsCMPart.vsCMPartName: return Point(NameToken.SpanStart);
                case vsCMPart.vsCMPartBody: return Point(Body()?[0] ?? throw new System.Runtime.InteropServices.COMException());
                // Where Class View goes: into a block's body, but to a C# type's name (its header, before the brace).
                case vsCMPart.vsCMPartNavigate: return Point(Body() != null && !(node is Cs.BaseTypeDeclarationSyntax) ? Navigate() : NameToken.SpanStart);
                case vsCMPart.vsCMPartWhole: case vsCMPart.vsCMPartHeader: return Point(AttributesEnd);
            }
            return Point(node is Vb.ModifiedIdentifierSyntax || node is Cs.VariableDeclaratorSyntax ? Declaration.SpanStart : node.SpanStart);
        }

        public EditPoint GetEndPoint(vsCMPart part)
        {
            if (Current != this)
                return Current.GetEndPoint(part);
            switch (part)
            {
                case vsCMPart.vsCMPartName: return Point(NameToken.Span.End);
                case vsCMPart.vsCMPartBody: return Point(Body()?[1] ?? throw new System.Runtime.InteropServices.COMException());
                case vsCMPart.vsCMPartHeader: case vsCMPart.vsCMPartHeaderWithAttributes: return Point(Declaration.Span.End);
                case vsCMPart.vsCMPartAttributes: case vsCMPart.vsCMPartAttributesWithDelimiter: return Point(AttributesEnd);
            }
            return Point(node is Vb.ModifiedIdentifierSyntax || node is Cs.VariableDeclaratorSyntax ? Declaration.Span.End : node.Span.End);
        }

        // Where the editor goes to a block: the first text of its body.
        private int Navigate()
        {
            TextBuffer text = model.Document.TextDocument.Buffer;
            int index = Body()[0];
            while (index < text.Text.Length && (text.Text[index] == ' ' || text.Text[index] == '\t'))
                index++;
            return index;
        }

        public override string ToString()
        {
            return BaseName ?? Name;
        }

        public bool IsDerivedFrom(string fullName)
        {
            return BaseNames(true).Concat(BaseNames(false)).Any(n => n == fullName || fullName.EndsWith("." + n));
        }
    }

    /// <summary>Stand-in for EnvDTE.CodeTypeRef: a type as written, with its full name and kind.</summary>
    public sealed class CodeTypeRef : ComObject
    {
        private static readonly Dictionary<string, Tuple<string, vsCMTypeRef>> Primitives = new Dictionary<string, Tuple<string, vsCMTypeRef>>(StringComparer.OrdinalIgnoreCase)
        {
            { "void", Tuple.Create("System.Void", vsCMTypeRef.vsCMTypeRefVoid) },
            { "string", Tuple.Create("System.String", vsCMTypeRef.vsCMTypeRefString) },
            { "object", Tuple.Create("System.Object", vsCMTypeRef.vsCMTypeRefObject) },
            { "byte", Tuple.Create("System.Byte", vsCMTypeRef.vsCMTypeRefByte) },
            { "char", Tuple.Create("System.Char", vsCMTypeRef.vsCMTypeRefChar) },
            { "short", Tuple.Create("System.Int16", vsCMTypeRef.vsCMTypeRefShort) },
            { "int", Tuple.Create("System.Int32", vsCMTypeRef.vsCMTypeRefInt) },
            { "integer", Tuple.Create("System.Int32", vsCMTypeRef.vsCMTypeRefInt) },
            { "long", Tuple.Create("System.Int64", vsCMTypeRef.vsCMTypeRefLong) },
            { "float", Tuple.Create("System.Single", vsCMTypeRef.vsCMTypeRefFloat) },
            { "single", Tuple.Create("System.Single", vsCMTypeRef.vsCMTypeRefFloat) },
            { "double", Tuple.Create("System.Double", vsCMTypeRef.vsCMTypeRefDouble) },
            { "decimal", Tuple.Create("System.Decimal", vsCMTypeRef.vsCMTypeRefDecimal) },
            { "bool", Tuple.Create("System.Boolean", vsCMTypeRef.vsCMTypeRefBool) },
            { "boolean", Tuple.Create("System.Boolean", vsCMTypeRef.vsCMTypeRefBool) },
        };

        private readonly CodeElement parent;

        internal CodeTypeRef(CodeElement parent, string text) : base(typeof(EnvDTE.CodeTypeRef), typeof(EnvDTE.CodeTypeRef), typeof(EnvDTE80.CodeTypeRef2))
        {
            this.parent = parent;
            AsString = text.Trim();
        }

        public CodeElement Parent
        {
            get { return parent; }
        }

        public string AsString { get; }

        /// <summary>The type named: an element that answers its name only.</summary>
        public CodeElement CodeType
        {
            get { return parent.Named(AsFullName); }
        }

        public string AsFullName
        {
            get
            {
                // Visual Studio gives the namespace-qualified name of the type it resolves. This
                // stub maps only the table's primitives to their System names and gives every
                // other type as written. For example, "int[]" trims to "int" and gives
                // System.Int32[], while "List<int>" stays List<int>.
                string text = AsString.StartsWith("System.") ? AsString.Substring(7) : AsString;
                return Primitives.TryGetValue(text.TrimEnd('?', '[', ']', '(', ')'), out var primitive) && !text.EndsWith("?") ? primitive.Item1 + (text.EndsWith("]") || text.EndsWith(")") ? "[]" : "") : AsString;
            }
        }

        public vsCMTypeRef TypeKind
        {
            get
            {
                if (AsString.EndsWith("]") || AsString.EndsWith("()"))
                    return vsCMTypeRef.vsCMTypeRefArray;
                string text = AsString.StartsWith("System.") ? AsString.Substring(7) : AsString;
                return Primitives.TryGetValue(text, out var primitive) ? primitive.Item2 : vsCMTypeRef.vsCMTypeRefCodeType;
            }
        }
    }
}

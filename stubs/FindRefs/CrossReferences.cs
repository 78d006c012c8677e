// Part of the find references stand-in (see Browser.cs): the cross references browser (PelveRix.CBrowserClass).
// BrowseRefs finds the symbol at the caret (or at the code element given) and lists its declaration and its
// references in the solution's files of the document's language, bound by Roslyn over those files' current texts;
// BrowseRefsDesigner does the same for the control selected on a designer (else its root component). No symbol at
// the caret changes nothing and says so on the status bar. LastSearchedScope tells what kind of symbol was searched.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using EnvDTE;
using GridEX20;
using Microsoft.CodeAnalysis;
using PelveRix;
using Cs = Microsoft.CodeAnalysis.CSharp;
using Vb = Microsoft.CodeAnalysis.VisualBasic;

namespace FindRefsStandIn
{
    [Guid("088F305A-82BE-4DE2-B49D-D4F3F8805732"), ClassInterface(ClassInterfaceType.None)]
    public class CBrowser : Browser, _CBrowser, __CBrowser_Event
    {
        // The scopes, as 054's CrossReferences numbers them (ELastOp).
        private const short TypeRefs = 1, FunctionRefs = 2, FieldRefs = 3, ParameterRefs = 4, VariableRefs = 5;

        private string lastFile;
        private int lastLine, lastColumn;

        public event __CBrowser_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        public event __CBrowser_SelectInCodeEventHandler SelectInCode;

        protected override string Caption
        {
            get { return "Find References"; }
        }

        protected override string WindowGuid
        {
            get { return "{5B0F7C26-8E34-4C52-9A57-0D3B8C2E6F41}"; }
        }

        protected override string[] Columns
        {
            get { return new[] { "File", "Line", "Column", "Text" }; }
        }

        public short LastSearchedScope { get; set; }

        /// <summary>
        /// Reading or writing LastCodeElement throws NotImplementedException here, though the
        /// interface declares both accessors.
        /// </summary>
        public CodeElement LastCodeElement
        {
            get { throw new NotImplementedException(); }
            set { throw new NotImplementedException(); }
        }

        /// <summary>
        /// Only ACodeElement is read; ASearchedScope, AName, AFindID and bUnattended are ignored,
        /// and LastSearchedScope comes from the kind of symbol found, not from ASearchedScope.
        /// </summary>
        public void BrowseRefs(ref CodeElement ACodeElement, ref short ASearchedScope, ref string AName, ref int AFindID, ref bool bUnattended)
        {
            if (dte.ActiveDocument == null)
            {
                Say("there is no active document.");
                return;
            }
            TextPoint point = ACodeElement != null ? ACodeElement.StartPoint : ((TextSelection)dte.ActiveDocument.Selection).ActivePoint;
            Run(dte.ActiveDocument.FullName, point.Line, point.LineCharOffset);
        }

        protected override void Search()
        {
            CodeElement element = null;
            short scope = -1;
            string name = "";
            int findId = -1;
            bool unattended = true;
            BrowseRefs(ref element, ref scope, ref name, ref findId, ref unattended);
        }

        protected override bool CanRefresh
        {
            get { return lastFile != null; }
        }

        protected override bool Rerun()
        {
            if (lastFile == null)
                return false;
            Run(lastFile, lastLine, lastColumn);
            return true;
        }

        private void Run(string file, int line, int column)
        {
            var model = new Model(dte, file);
            ISymbol symbol = model.SymbolAt(file, line, column);
            if (symbol == null)
            {
                Say("there is no symbol at the caret.");
                return;
            }
            lastFile = file;
            lastLine = line;
            lastColumn = column;
            Show(symbol, model);
        }

        public void BrowseRefsDesigner(string RootComponent, string SelectedControl)
        {
            var model = new Model(dte, dte.ActiveDocument.FullName);
            ISymbol root = model.Compilation.GetSymbolsWithName(n => model.Same(n, RootComponent), SymbolFilter.Type).FirstOrDefault();
            ISymbol symbol = string.IsNullOrEmpty(SelectedControl) || root == null ? root
                : ((INamedTypeSymbol)root).GetMembers().FirstOrDefault(m => model.Same(m.Name, SelectedControl));
            if (symbol == null)
            {
                Say("there is no symbol of the designer's selection.");
                return;
            }
            Show(symbol, model);
        }

        private void Show(ISymbol symbol, Model model)
        {
            List<Row> rows = model.References(symbol);
            LastSearchedScope = symbol is INamedTypeSymbol ? TypeRefs : symbol is IMethodSymbol || symbol is IPropertySymbol || symbol is IEventSymbol ? FunctionRefs
                : symbol is IFieldSymbol ? FieldRefs : symbol is IParameterSymbol ? ParameterRefs : VariableRefs;
            int files = rows.Select(r => r.File).Distinct(StringComparer.OrdinalIgnoreCase).Count();
            Show(rows, "'" + symbol.Name + "': " + rows.Count + " reference(s) in " + files + " file(s).", symbol.Name);
        }

        public void LoadAllInComboHistory()
        {
            // The stand-in's pane has no search history box to fill.
        }

        /// <summary>
        /// CheckClassForDead always throws NotImplementedException here.
        /// </summary>
        public void CheckClassForDead(ref CodeClass ACodeClass)
        {
            throw new NotImplementedException();
        }

        protected override void RaiseSelectInCode(int line)
        {
            SelectInCode?.Invoke(line);
        }

        protected override void RaisePopupAsked(jgexHitTestConstants hitTest, bool groupByBoxVisible, int rowCount, bool isRowSelected, bool canRefresh, string info)
        {
            // docked is always true here, and anything a handler writes back through the ref
            // arguments is dropped.
            bool docked = true;
            FindMenuPopupAsked?.Invoke(ref hitTest, ref docked, ref groupByBoxVisible, ref rowCount, ref isRowSelected, ref canRefresh, ref info);
        }

        /// <summary>The solution's files of one language, bound together.</summary>
        private sealed class Model
        {
            internal readonly Compilation Compilation;
            private readonly bool basic;

            internal Model(EnvDTE80.DTE2 dte, string file)
            {
                basic = file.EndsWith(".vb", StringComparison.OrdinalIgnoreCase);
                string extension = basic ? ".vb" : ".cs";
                IEnumerable<string> files = SolutionFiles(dte).Where(f => f.EndsWith(extension, StringComparison.OrdinalIgnoreCase)).Union(new[] { file }, StringComparer.OrdinalIgnoreCase);
                var references = new[] { typeof(object), typeof(Uri), typeof(Microsoft.VisualBasic.Strings) }.Select(t => MetadataReference.CreateFromFile(t.Assembly.Location));
                Compilation = basic
                    ? (Compilation)Vb.VisualBasicCompilation.Create("References", files.Select(f => Vb.VisualBasicSyntaxTree.ParseText(Text(dte, f), path: f)), references, new Vb.VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary))
                    : Cs.CSharpCompilation.Create("References", files.Select(f => Cs.CSharpSyntaxTree.ParseText(Text(dte, f), path: f)), references, new Cs.CSharpCompilationOptions(OutputKind.DynamicallyLinkedLibrary));
            }

            /// <summary>Names compare as the language does: VB ignores case.</summary>
            internal bool Same(string name, string other)
            {
                return string.Equals(name, other, basic ? StringComparison.OrdinalIgnoreCase : StringComparison.Ordinal);
            }

            private bool IsIdentifier(SyntaxToken token)
            {
                return token.RawKind == (basic ? (int)Vb.SyntaxKind.IdentifierToken : (int)Cs.SyntaxKind.IdentifierToken);
            }

            /// <summary>The symbol of the name at the line and column (1-based), or just before them; null where none.</summary>
            internal ISymbol SymbolAt(string file, int line, int column)
            {
                SyntaxTree tree = Compilation.SyntaxTrees.First(t => string.Equals(t.FilePath, file, StringComparison.OrdinalIgnoreCase));
                var lines = tree.GetText().Lines;
                if (line < 1 || line > lines.Count)
                    return null;
                int position = Math.Min(lines[line - 1].Start + column - 1, lines[line - 1].End);
                SyntaxNode root = tree.GetRoot();
                SyntaxToken token = root.FindToken(position);
                if (!IsIdentifier(token) || !token.Span.Contains(position))
                    token = position > 0 ? root.FindToken(position - 1) : default(SyntaxToken);
                return IsIdentifier(token) && token.Span.End >= position ? Symbol(token) : null;
            }

            /// <summary>The symbol that the name declares, else the one it refers to.</summary>
            private ISymbol Symbol(SyntaxToken token)
            {
                SemanticModel model = Compilation.GetSemanticModel(token.SyntaxTree);
                foreach (SyntaxNode node in token.Parent.AncestorsAndSelf().Take(3))
                {
                    ISymbol declared = model.GetDeclaredSymbol(node);
                    if (declared != null && declared.Locations.Any(l => l.SourceTree == token.SyntaxTree && l.SourceSpan == token.Span))
                        return declared.OriginalDefinition;
                }
                SymbolInfo info = model.GetSymbolInfo(token.Parent);
                return (info.Symbol ?? info.CandidateSymbols.FirstOrDefault())?.OriginalDefinition;
            }

            /// <summary>The names in all the files that declare the symbol or refer to it, in file and line order.</summary>
            internal List<Row> References(ISymbol symbol)
            {
                var rows = new List<Row>();
                foreach (SyntaxTree tree in Compilation.SyntaxTrees.OrderBy(t => t.FilePath, StringComparer.OrdinalIgnoreCase))
                {
                    foreach (SyntaxToken token in tree.GetRoot().DescendantTokens().Where(t => IsIdentifier(t) && Same(t.ValueText, symbol.Name)))
                    {
                        if (!SymbolEqualityComparer.Default.Equals(Symbol(token), symbol))
                            continue;
                        var start = tree.GetLineSpan(token.Span).StartLinePosition;
                        int line = start.Line + 1, column = start.Character + 1;
                        rows.Add(new Row { File = tree.FilePath, Line = line, Column = column, Length = token.Span.Length, Cells = new[] { tree.FilePath, line.ToString(), column.ToString(), LineText(tree, line) } });
                    }
                }
                return rows;
            }
        }
    }
}

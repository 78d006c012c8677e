// Stand-in for the grammar parser COM component (QuadaRo.CGrammarClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `new CGrammar()`. Parse reads the code element's document, parses it with Roslyn
// and lays the element's code out as the numbered node tree that the analyzer walks: nodes named by the C#
// grammar's symbols (statement, block, if_statement, local_variable_declaration, identifier ...), numbered in
// document order (a node's descendants come between it and its next sibling), children counted from 1, lines
// counted from the element's first line and columns as in the file. Punctuation and keywords are no nodes.
// Only the C# grammar is provided: under the VB or XAML grammar, Parse and ParseText give an empty tree.
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using EnvDTE;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.CSharp.Syntax;
using Microsoft.CodeAnalysis.Text;
using QuadaRo;

namespace QuadaRoStandIn
{
    [Guid("492F0646-E544-4BD2-AF33-6928DD1956FA"), ClassInterface(ClassInterfaceType.None)]
    public sealed class Grammar : _CGrammar
    {
        private sealed class Node
        {
            public int Symbol, Parent, Line, Col, EndLine, EndCol;
            public string Value;
            public readonly List<int> Children = new List<int>();
        }

        // A grammar's symbols keep their numbers: the analyzer reads them once a process.
        private static readonly Dictionary<string, int> symbols = new Dictionary<string, int>();
        private static readonly List<string> symbolNames = new List<string> { "" };
        private readonly List<Node> nodes = new List<Node> { null };
        private readonly Dictionary<int, Queue<int>> searches = new Dictionary<int, Queue<int>>();
        private int lastSearch;
        private string language = "";
        private SourceText text;
        private int firstLine;

        public void Init()
        {
        }

        public void Shutdown()
        {
            nodes.RemoveRange(1, nodes.Count - 1);
            searches.Clear();
        }

        public int SetGrammar(string sLanguage)
        {
            language = sLanguage;
            return language == CodeModelLanguageConstants.vsCMLanguageCSharp ? 0 : 1;
        }

        public int Parse(CodeElement ceX)
        {
            nodes.RemoveRange(1, nodes.Count - 1);
            if (language != CodeModelLanguageConstants.vsCMLanguageCSharp)
                return 1;
            TextDocument document = (TextDocument)ceX.StartPoint.Parent;
            SyntaxTree tree = CSharpSyntaxTree.ParseText(document.StartPoint.CreateEditPoint().GetText(document.EndPoint));
            text = tree.GetText();
            firstLine = ceX.StartPoint.Line;
            int position = text.Lines[firstLine - 1].Start + ceX.StartPoint.LineCharOffset - 1;
            SyntaxNode member = tree.GetRoot().DescendantNodes()
                .Where(n => (n is BaseMethodDeclarationSyntax || n is AccessorDeclarationSyntax || n is BasePropertyDeclarationSyntax) && n.Span.Contains(position))
                .LastOrDefault();
            if (member == null)
                return 1;
            int root = Add(Snake(member.Kind()), member.Span, 0);
            foreach (SyntaxNode child in member.ChildNodes())
            {
                if (child is BlockSyntax)
                    Block((BlockSyntax)child, root);
                else if (child is ArrowExpressionClauseSyntax)
                    Expression(((ArrowExpressionClauseSyntax)child).Expression, root);
            }
            return 0;
        }

        public int ParseText(ref string source)
        {
            nodes.RemoveRange(1, nodes.Count - 1);
            return 1;
        }

        private int Add(string symbol, TextSpan span, int parent)
        {
            LinePositionSpan lines = text.Lines.GetLinePositionSpan(span);
            var node = new Node
            {
                Symbol = GetSymbolID(symbol),
                Parent = parent,
                Line = lines.Start.Line + 2 - firstLine,
                Col = lines.Start.Character + 1,
                EndLine = lines.End.Line + 2 - firstLine,
                EndCol = lines.End.Character + 1,
                Value = text.ToString(span)
            };
            nodes.Add(node);
            if (parent != 0)
                nodes[parent].Children.Add(nodes.Count - 1);
            return nodes.Count - 1;
        }

        private static string Snake(SyntaxKind kind)
        {
            var name = new StringBuilder();
            foreach (char c in kind.ToString())
            {
                if (char.IsUpper(c) && name.Length > 0)
                    name.Append('_');
                name.Append(char.ToLowerInvariant(c));
            }
            return name.ToString();
        }

        private static TextSpan Between(SyntaxNodeOrToken first, SyntaxNodeOrToken last)
        {
            return TextSpan.FromBounds(first.Span.Start, last.Span.End);
        }

        private void Block(BlockSyntax block, int parent)
        {
            int node = Add("block", block.Span, parent);
            foreach (StatementSyntax statement in block.Statements)
                Statement(statement, node);
        }

        private void Statement(StatementSyntax statement, int parent)
        {
            int node = Add("statement", statement.Span, parent);
            if (statement is BlockSyntax)
                Block((BlockSyntax)statement, node);
            else if (statement is LocalDeclarationStatementSyntax)
            {
                var declaration = (LocalDeclarationStatementSyntax)statement;
                int declarationStatement = Add("declaration_statement", statement.Span, node);
                LocalDeclaration(declaration.Declaration, declaration.IsConst ? Between(statement, declaration.Declaration) : declaration.Declaration.Span, declaration.IsConst, declarationStatement);
            }
            else if (statement is ExpressionStatementSyntax)
            {
                ExpressionSyntax expression = ((ExpressionStatementSyntax)statement).Expression;
                int statementExpression = Add("statement_expression", expression.Span, Add("expression_statement", statement.Span, node));
                Expression(expression, Add("expression", expression.Span, statementExpression));
            }
            else if (statement is IfStatementSyntax)
                If((IfStatementSyntax)statement, "if_statement", statement.Span, node);
            else if (statement is WhileStatementSyntax)
            {
                var loop = (WhileStatementSyntax)statement;
                int loopNode = Add("while_statement", statement.Span, node);
                Condition(loop.Condition, loopNode);
                Embedded(loop.Statement, loopNode);
            }
            else if (statement is DoStatementSyntax)
            {
                var loop = (DoStatementSyntax)statement;
                int loopNode = Add("do_statement", statement.Span, node);
                Embedded(loop.Statement, loopNode);
                Condition(loop.Condition, loopNode);
            }
            else if (statement is ForStatementSyntax)
                For((ForStatementSyntax)statement, node);
            else if (statement is ForEachStatementSyntax)
            {
                var loop = (ForEachStatementSyntax)statement;
                int loopNode = Add("foreach_statement", statement.Span, node);
                Type(loop.Type, loopNode);
                Name(loop.Identifier, loopNode);
                Expression(loop.Expression, Add("expression", loop.Expression.Span, loopNode));
                Embedded(loop.Statement, loopNode);
            }
            else if (statement is SwitchStatementSyntax)
                Switch((SwitchStatementSyntax)statement, node);
            else if (statement is TryStatementSyntax)
                Try((TryStatementSyntax)statement, node);
            else if (statement is ReturnStatementSyntax || statement is ThrowStatementSyntax || statement is BreakStatementSyntax || statement is ContinueStatementSyntax || statement is GotoStatementSyntax)
            {
                int jump = Add(Snake(statement.Kind()), statement.Span, Add("jump_statement", statement.Span, node));
                ExpressionSyntax expression = statement.ChildNodes().OfType<ExpressionSyntax>().FirstOrDefault();
                if (expression != null)
                    Expression(expression, Add("expression", expression.Span, jump));
            }
            else if (statement is LockStatementSyntax)
            {
                var lockStatement = (LockStatementSyntax)statement;
                int lockNode = Add("lock_statement", statement.Span, node);
                Expression(lockStatement.Expression, Add("expression", lockStatement.Expression.Span, lockNode));
                Embedded(lockStatement.Statement, lockNode);
            }
            else if (statement is UsingStatementSyntax)
            {
                var usingStatement = (UsingStatementSyntax)statement;
                int usingNode = Add("using_statement", statement.Span, node);
                if (usingStatement.Declaration != null)
                    LocalDeclaration(usingStatement.Declaration, usingStatement.Declaration.Span, false, Add("resource_acquisition", usingStatement.Declaration.Span, usingNode));
                else if (usingStatement.Expression != null)
                    Expression(usingStatement.Expression, Add("resource_acquisition", usingStatement.Expression.Span, usingNode));
                Embedded(usingStatement.Statement, usingNode);
            }
            else if (statement is CheckedStatementSyntax)
                Block(((CheckedStatementSyntax)statement).Block, Add(statement.IsKind(SyntaxKind.CheckedStatement) ? "checked_statement" : "unchecked_statement", statement.Span, node));
            else if (statement is UnsafeStatementSyntax)
                Block(((UnsafeStatementSyntax)statement).Block, Add("unsafe_statement", statement.Span, node));
            else if (statement is FixedStatementSyntax)
            {
                var fixedStatement = (FixedStatementSyntax)statement;
                int fixedNode = Add("fixed_statement", statement.Span, node);
                LocalDeclaration(fixedStatement.Declaration, fixedStatement.Declaration.Span, false, fixedNode);
                Embedded(fixedStatement.Statement, fixedNode);
            }
            else
                Other(statement, node);
        }

        private void Embedded(StatementSyntax statement, int parent)
        {
            int node = Add("embedded_statement", statement.Span, parent);
            if (statement is BlockSyntax)
                Block((BlockSyntax)statement, node);
            else
                Statement(statement, node);
        }

        private void Condition(ExpressionSyntax condition, int parent)
        {
            Expression(condition, Add("boolean_expression", condition.Span, parent));
        }

        private void If(IfStatementSyntax statement, string symbol, TextSpan span, int parent)
        {
            int node = Add(symbol, span, parent);
            Condition(statement.Condition, node);
            Embedded(statement.Statement, node);
            if (statement.Else == null)
                return;
            var elseIf = statement.Else.Statement as IfStatementSyntax;
            if (elseIf != null)
                If(elseIf, "else_if_statement", statement.Else.Span, node);
            else
                Embedded(statement.Else.Statement, Add("else_statement", statement.Else.Span, node));
        }

        private void For(ForStatementSyntax statement, int parent)
        {
            int node = Add("for_statement", statement.Span, parent);
            if (statement.Declaration != null)
                LocalDeclaration(statement.Declaration, statement.Declaration.Span, false, Add("for_initializer", statement.Declaration.Span, node));
            else if (statement.Initializers.Count > 0)
            {
                int initializer = Add("for_initializer", statement.Initializers.Span, node);
                foreach (ExpressionSyntax expression in statement.Initializers)
                    Expression(expression, Add("statement_expression", expression.Span, initializer));
            }
            if (statement.Condition != null)
                Condition(statement.Condition, Add("for_condition", statement.Condition.Span, node));
            if (statement.Incrementors.Count > 0)
            {
                int iterator = Add("for_iterator", statement.Incrementors.Span, node);
                foreach (ExpressionSyntax expression in statement.Incrementors)
                    Expression(expression, Add("statement_expression", expression.Span, iterator));
            }
            Embedded(statement.Statement, node);
        }

        private void Switch(SwitchStatementSyntax statement, int parent)
        {
            int node = Add("switch_statement", statement.Span, parent);
            Expression(statement.Expression, Add("expression", statement.Expression.Span, node));
            TextSpan blockSpan = Between(statement.OpenBraceToken, statement.CloseBraceToken);
            int sections = Add("switch_sections", statement.Sections.Count > 0 ? statement.Sections.Span : blockSpan, Add("switch_block", blockSpan, node));
            foreach (SwitchSectionSyntax section in statement.Sections)
            {
                int sectionNode = Add("switch_section", section.Span, sections);
                int labels = Add("switch_labels", section.Labels.Span, sectionNode);
                foreach (SwitchLabelSyntax label in section.Labels)
                {
                    int labelNode = Add("switch_label", label.Span, labels);
                    var caseLabel = label as CaseSwitchLabelSyntax;
                    if (caseLabel != null)
                        Expression(caseLabel.Value, Add("expression", caseLabel.Value.Span, labelNode));
                }
                foreach (StatementSyntax inner in section.Statements)
                    Statement(inner, sectionNode);
            }
        }

        private void Try(TryStatementSyntax statement, int parent)
        {
            int node = Add("try_statement", statement.Span, parent);
            Block(statement.Block, node);
            foreach (CatchClauseSyntax clause in statement.Catches)
            {
                int catchNode = Add("catch_statement", clause.Span, node);
                if (clause.Declaration != null)
                {
                    int declaration = Add("exception_specifier", clause.Declaration.Span, catchNode);
                    Type(clause.Declaration.Type, declaration);
                    if (clause.Declaration.Identifier.Span.Length > 0)
                        Name(clause.Declaration.Identifier, declaration);
                }
                Block(clause.Block, catchNode);
            }
            if (statement.Finally != null)
                Block(statement.Finally.Block, Add("finally_statement", statement.Finally.Span, node));
        }

        private void LocalDeclaration(VariableDeclarationSyntax declaration, TextSpan span, bool isConst, int parent)
        {
            int node = Add(isConst ? "local_constant_declaration" : "local_variable_declaration", span, parent);
            Type(declaration.Type, node);
            int declarators = Add("variable_declarators", declaration.Variables.Span, node);
            foreach (VariableDeclaratorSyntax variable in declaration.Variables)
            {
                int declarator = Add("variable_declarator", variable.Span, declarators);
                Name(variable.Identifier, declarator);
                if (variable.Initializer != null)
                    Expression(variable.Initializer.Value, Add("variable_initializer", variable.Initializer.Value.Span, declarator));
            }
        }

        private void Name(SyntaxToken identifier, int parent)
        {
            Add("identifier", identifier.Span, Add("simple_name", identifier.Span, parent));
        }

        private void Type(TypeSyntax type, int parent)
        {
            int node = Add("type", type.Span, parent);
            foreach (SimpleNameSyntax name in type.DescendantNodesAndSelf().OfType<SimpleNameSyntax>())
                Name(name.Identifier, node);
        }

        private void Expression(ExpressionSyntax expression, int parent)
        {
            if (expression is ParenthesizedExpressionSyntax)
                Expression(((ParenthesizedExpressionSyntax)expression).Expression, Add("parenthesized_expression", expression.Span, parent));
            else if (expression is AssignmentExpressionSyntax)
                Assignment((AssignmentExpressionSyntax)expression, parent);
            else if (expression is BinaryExpressionSyntax)
            {
                var binary = (BinaryExpressionSyntax)expression;
                int node = Add(Snake(binary.Kind()), binary.Span, parent);
                Expression(binary.Left, node);
                Expression(binary.Right, node);
            }
            else if (expression.IsKind(SyntaxKind.PreIncrementExpression) || expression.IsKind(SyntaxKind.PreDecrementExpression))
                Expression(((PrefixUnaryExpressionSyntax)expression).Operand, Add(Snake(expression.Kind()), expression.Span, parent));
            else if (expression is PostfixUnaryExpressionSyntax)
            {
                var postfix = (PostfixUnaryExpressionSyntax)expression;
                int node = Add(Snake(postfix.Kind()), postfix.Span, parent);
                Expression(postfix.Operand, node);
                Add(postfix.IsKind(SyntaxKind.PostIncrementExpression) ? "post_increment_operator" : "post_decrement_operator", postfix.OperatorToken.Span, node);
            }
            else if (expression is IdentifierNameSyntax || expression is GenericNameSyntax || expression is MemberAccessExpressionSyntax || expression is InvocationExpressionSyntax
                || expression is ElementAccessExpressionSyntax || expression is ThisExpressionSyntax || expression is BaseExpressionSyntax)
                QualifiedReference(expression, Add("primary_expression", expression.Span, parent));
            else if (expression is LiteralExpressionSyntax)
            {
                int literal = Add("literal", expression.Span, Add("primary_expression", expression.Span, parent));
                Add(Snake(expression.Kind()).Replace("_literal_expression", "_literal"), expression.Span, literal);
            }
            else if (expression is ObjectCreationExpressionSyntax)
            {
                var creation = (ObjectCreationExpressionSyntax)expression;
                int node = Add("new_expression", creation.Span, Add("primary_expression", creation.Span, parent));
                Type(creation.Type, node);
                if (creation.ArgumentList != null)
                    Arguments(creation.ArgumentList.Arguments, creation.ArgumentList.Span, node);
                if (creation.Initializer != null)
                    Other(creation.Initializer, node);
            }
            else
                Other(expression, parent);
        }

        /// <summary>
        /// An assignment whose value joins terms with + (or a +=) is a concatenation_assignment: the target, the
        /// special_operator of a +=, then each term as a qualified reference. Any other is an assignment_clause.
        /// </summary>
        private void Assignment(AssignmentExpressionSyntax assignment, int parent)
        {
            var terms = new List<ExpressionSyntax>();
            ExpressionSyntax value = assignment.Right;
            while (value.IsKind(SyntaxKind.AddExpression))
            {
                terms.Insert(0, ((BinaryExpressionSyntax)value).Right);
                value = ((BinaryExpressionSyntax)value).Left;
            }
            terms.Insert(0, value);
            bool addAssignment = assignment.IsKind(SyntaxKind.AddAssignmentExpression);
            if (addAssignment || (assignment.IsKind(SyntaxKind.SimpleAssignmentExpression) && terms.Count > 1))
            {
                int node = Add("concatenation_assignment", assignment.Span, parent);
                Expression(assignment.Left, node);
                if (addAssignment)
                    Add("special_operator", assignment.OperatorToken.Span, node);
                foreach (ExpressionSyntax term in terms)
                {
                    if (term is IdentifierNameSyntax || term is GenericNameSyntax || term is MemberAccessExpressionSyntax || term is InvocationExpressionSyntax
                        || term is ElementAccessExpressionSyntax || term is ThisExpressionSyntax || term is BaseExpressionSyntax)
                        QualifiedReference(term, node);
                    else
                        Expression(term, Add("QualRefFirstTerm", term.Span, Add("QualRefExpression", term.Span, node)));
                }
            }
            else
            {
                int node = Add(assignment.IsKind(SyntaxKind.SimpleAssignmentExpression) ? "assignment_clause" : Snake(assignment.Kind()), assignment.Span, parent);
                Expression(assignment.Left, node);
                Add("assignment_operator", assignment.OperatorToken.Span, node);
                Expression(assignment.Right, Add("expression", assignment.Right.Span, node));
            }
        }

        /// <summary>
        /// A chain of names, member accesses, calls and indexers: QualRefExpression holds the QualRefFirstTerm and a
        /// QualRefTerm for each member; a term holds its name and, when it is called or indexed, the part that holds
        /// the argument_list.
        /// </summary>
        private void QualifiedReference(ExpressionSyntax expression, int parent)
        {
            Chain(expression, Add("QualRefExpression", expression.Span, parent));
        }

        private int Chain(ExpressionSyntax expression, int reference)
        {
            if (expression is MemberAccessExpressionSyntax)
            {
                var access = (MemberAccessExpressionSyntax)expression;
                Chain(access.Expression, reference);
                int term = Add("QualRefTerm", access.Name.Span, reference);
                Name(access.Name.Identifier, term);
                return term;
            }
            if (expression is InvocationExpressionSyntax || expression is ElementAccessExpressionSyntax)
            {
                var invocation = expression as InvocationExpressionSyntax;
                var access = expression as ElementAccessExpressionSyntax;
                int term = Chain(invocation != null ? invocation.Expression : access.Expression, reference);
                BaseArgumentListSyntax arguments = invocation != null ? (BaseArgumentListSyntax)invocation.ArgumentList : access.ArgumentList;
                Extend(term, arguments.Span.End);
                Arguments(arguments.Arguments, arguments.Span, Add(invocation != null ? "invocation_part" : "element_access_part", arguments.Span, term));
                return term;
            }
            if (expression is SimpleNameSyntax)
            {
                int term = Add("QualRefFirstTerm", expression.Span, reference);
                Name(((SimpleNameSyntax)expression).Identifier, term);
                return term;
            }
            if (expression is ThisExpressionSyntax || expression is BaseExpressionSyntax || expression is PredefinedTypeSyntax)
                return Add("QualRefFirstTerm", expression.Span, reference);
            int first = Add("QualRefFirstTerm", expression.Span, reference);
            Expression(expression, first);
            return first;
        }

        // Stretches a node to the given end.
        private void Extend(int node, int end)
        {
            LinePositionSpan lines = text.Lines.GetLinePositionSpan(TextSpan.FromBounds(end, end));
            TextSpan span = TextSpan.FromBounds(text.Lines[nodes[node].Line + firstLine - 2].Start + nodes[node].Col - 1, end);
            nodes[node].Value = text.ToString(span);
            nodes[node].EndLine = lines.End.Line + 2 - firstLine;
            nodes[node].EndCol = lines.End.Character + 1;
        }

        private void Arguments(SeparatedSyntaxList<ArgumentSyntax> arguments, TextSpan span, int parent)
        {
            int node = Add("argument_list", span, parent);
            foreach (ArgumentSyntax argument in arguments)
                Expression(argument.Expression, Add("argument", argument.Span, node));
        }

        /// <summary>
        /// Any other statement or expression: a node named after its kind, over its statements, expressions and
        /// types.
        /// </summary>
        private void Other(SyntaxNode syntax, int parent)
        {
            int node = Add(Snake(syntax.Kind()), syntax.Span, parent);
            foreach (SyntaxNode child in syntax.ChildNodes())
            {
                if (child is BlockSyntax)
                    Block((BlockSyntax)child, node);
                else if (child is StatementSyntax)
                    Statement((StatementSyntax)child, node);
                else if (child is TypeSyntax)
                    Type((TypeSyntax)child, node);
                else if (child is ExpressionSyntax)
                    Expression((ExpressionSyntax)child, node);
                else
                    Other(child, node);
            }
        }

        private Node At(int iNode)
        {
            return iNode > 0 && iNode < nodes.Count ? nodes[iNode] : null;
        }

        public int GetParent(int iNode)
        {
            Node node = At(iNode);
            return node == null ? 0 : node.Parent;
        }

        public int GetGrandParent(int iNode)
        {
            return GetParent(GetParent(iNode));
        }

        public string GetValue(int iNode)
        {
            Node node = At(iNode);
            return node == null ? "" : node.Value;
        }

        public int GetChild(int iNode, int iChildIndex)
        {
            Node node = At(iNode);
            return node == null || iChildIndex < 1 || iChildIndex > node.Children.Count ? 0 : node.Children[iChildIndex - 1];
        }

        public int GetNumChildren(int iNode)
        {
            Node node = At(iNode);
            return node == null ? 0 : node.Children.Count;
        }

        public int GetSymbolID(string SymbolName)
        {
            int id;
            if (!symbols.TryGetValue(SymbolName, out id))
            {
                symbolNames.Add(SymbolName);
                id = symbolNames.Count - 1;
                symbols.Add(SymbolName, id);
            }
            return id;
        }

        public int GetNodeSymbolID(int iNode)
        {
            Node node = At(iNode);
            return node == null ? 0 : node.Symbol;
        }

        public int GetNodeIndex(int iNode)
        {
            Node node = At(iNode);
            return node == null ? 0 : (node.Parent == 0 ? 1 : nodes[node.Parent].Children.IndexOf(iNode) + 1);
        }

        public string GetSymbolName(int iNode)
        {
            return symbolNames[GetNodeSymbolID(iNode)];
        }

        public int GetLine(int iNode)
        {
            Node node = At(iNode);
            return node == null ? 0 : node.Line;
        }

        public int GetCol(int iNode)
        {
            Node node = At(iNode);
            return node == null ? 0 : node.Col;
        }

        public int GetEndCol(int iNode)
        {
            Node node = At(iNode);
            return node == null ? 0 : node.EndCol;
        }

        public int GetEndLine(int iNode)
        {
            Node node = At(iNode);
            return node == null ? 0 : node.EndLine;
        }

        public int GetPrevSibling(int iNode)
        {
            return GetChild(GetParent(iNode), GetNodeIndex(iNode) - 1);
        }

        public int GetNextSibling(int iNode)
        {
            return GetChild(GetParent(iNode), GetNodeIndex(iNode) + 1);
        }

        public int StartSearch(string ClauseName)
        {
            int symbol = GetSymbolID(ClauseName);
            searches.Add(++lastSearch, new Queue<int>(Enumerable.Range(1, nodes.Count - 1).Where(i => nodes[i].Symbol == symbol)));
            return lastSearch;
        }

        public int FindNext(int iSearchID)
        {
            Queue<int> found;
            return searches.TryGetValue(iSearchID, out found) && found.Count > 0 ? found.Dequeue() : 0;
        }

        public void EndSearch(ref int iSearchID)
        {
            searches.Remove(iSearchID);
        }
    }
}

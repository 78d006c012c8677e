// Stand-in for the grammar parser COM component (QuadaRo.CGrammarClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `new CGrammar()`. Parse reads the code element's document, parses it with Roslyn
// and lays the element's code out as the numbered node tree that the analyzer walks: nodes named by the C#
// grammar's symbols (statement, block, if_statement, local_variable_declaration, identifier ...), numbered in
// document order (a node's descendants come between it and its next sibling), children counted from 1, lines
// counted from the element's first line and columns as in the file. Punctuation and keywords are no nodes.
// The VB grammar's tree is laid out the same way over Roslyn's VB parse (Statement, Block, BlockIfStatement,
// VariableDeclarator, vbnet_token ...). The XAML grammar is not provided: ParseText gives an empty tree.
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
using Vb = Microsoft.CodeAnalysis.VisualBasic.Syntax;
using VbKind = Microsoft.CodeAnalysis.VisualBasic.SyntaxKind;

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
            return language == CodeModelLanguageConstants.vsCMLanguageCSharp || language == CodeModelLanguageConstants.vsCMLanguageVB ? 0 : 1;
        }

        public int Parse(CodeElement ceX)
        {
            nodes.RemoveRange(1, nodes.Count - 1);
            bool basic = language == CodeModelLanguageConstants.vsCMLanguageVB;
            if (!basic && language != CodeModelLanguageConstants.vsCMLanguageCSharp)
                return 1;
            TextDocument document = ceX.StartPoint.Parent;
            string source = document.StartPoint.CreateEditPoint().GetText(document.EndPoint);
            SyntaxTree tree = basic ? Microsoft.CodeAnalysis.VisualBasic.VisualBasicSyntaxTree.ParseText(source) : CSharpSyntaxTree.ParseText(source);
            text = tree.GetText();
            firstLine = ceX.StartPoint.Line;
            int position = text.Lines[firstLine - 1].Start + ceX.StartPoint.LineCharOffset - 1;
            if (basic)
            {
                var method = tree.GetRoot().DescendantNodes().OfType<Vb.MethodBlockBaseSyntax>().Where(n => n.Span.Contains(position)).LastOrDefault();
                if (method == null)
                    return 1;
                VbBlock(method.Statements, Add(method.Kind().ToString(), method.Span, 0));
                return 0;
            }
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

        // The VB grammar: a Block holds a body's statements and is left out when there are none.
        private void VbBlock(SyntaxList<Vb.StatementSyntax> statements, int parent)
        {
            if (statements.Count == 0)
                return;
            int node = Add("Block", TextSpan.FromBounds(statements.First().SpanStart, statements.Last().Span.End), parent);
            foreach (Vb.StatementSyntax statement in statements)
                VbStatement(statement, node);
        }

        private void VbStatement(Vb.StatementSyntax statement, int parent)
        {
            int node = Add("Statement", statement.Span, parent);
            switch (statement)
            {
                case Vb.LocalDeclarationStatementSyntax declaration:
                    int declarationNode = Add("LocalDeclarationStatement", statement.Span, node);
                    Add("LocalModifier", declaration.Modifiers.Span, declarationNode);
                    foreach (Vb.VariableDeclaratorSyntax declarator in declaration.Declarators)
                        VbDeclarator(declarator, Add("LocalDeclarator", declarator.Span, declarationNode));
                    break;
                case Vb.ExpressionStatementSyntax expression:
                    VbExpression(expression.Expression, Add("InvocationStatement", statement.Span, node));
                    break;
                case Vb.CallStatementSyntax call:
                    VbExpression(call.Invocation, Add("InvocationStatement", statement.Span, node));
                    break;
                case Vb.AssignmentStatementSyntax assignment:
                    VbAssignment(assignment, Add("AssignmentExpression", statement.Span, Add("AssignmentStatement", statement.Span, node)));
                    break;
                case Vb.MultiLineIfBlockSyntax block:
                    int blockIf = Add("BlockIfStatement", statement.Span, node);
                    int ifNode = Add("IfThenStatement", TextSpan.FromBounds(block.SpanStart, (block.ElseIfBlocks.Count > 0 ? (SyntaxNode)block.ElseIfBlocks[0] : (SyntaxNode)block.ElseBlock ?? block.EndIfStatement).SpanStart), blockIf);
                    VbCondition(block.IfStatement.Condition, ifNode);
                    VbBlock(block.Statements, ifNode);
                    foreach (Vb.ElseIfBlockSyntax elseIf in block.ElseIfBlocks)
                    {
                        int elseIfNode = Add("ElseIfStatement", elseIf.Span, blockIf);
                        VbCondition(elseIf.ElseIfStatement.Condition, elseIfNode);
                        VbBlock(elseIf.Statements, elseIfNode);
                    }
                    if (block.ElseBlock != null)
                        VbBlock(block.ElseBlock.Statements, Add("ElseStatement", block.ElseBlock.Span, blockIf));
                    Add("EndIf", block.EndIfStatement.Span, blockIf);
                    break;
                case Vb.SingleLineIfStatementSyntax line:
                    int lineIf = Add("LineIfThenStatement", statement.Span, node);
                    VbCondition(line.Condition, lineIf);
                    VbBlock(line.Statements, lineIf);
                    if (line.ElseClause != null)
                        VbBlock(line.ElseClause.Statements, Add("ElseStatement", line.ElseClause.Span, lineIf));
                    break;
                case Vb.ForBlockSyntax forBlock:
                    int forNode = Add("ForStatement", statement.Span, node);
                    VbControlVariable(forBlock.ForStatement.ControlVariable, forNode);
                    VbExpression(forBlock.ForStatement.FromValue, forNode);
                    VbExpression(forBlock.ForStatement.ToValue, forNode);
                    VbBlock(forBlock.Statements, forNode);
                    Add("EndFor", forBlock.NextStatement?.Span ?? new TextSpan(statement.Span.End, 0), forNode);
                    break;
                case Vb.ForEachBlockSyntax forEach:
                    int forEachNode = Add("ForEachStatement", statement.Span, node);
                    VbControlVariable(forEach.ForEachStatement.ControlVariable, forEachNode);
                    VbExpression(forEach.ForEachStatement.Expression, forEachNode);
                    VbBlock(forEach.Statements, forEachNode);
                    Add("EndFor", forEach.NextStatement?.Span ?? new TextSpan(statement.Span.End, 0), forEachNode);
                    break;
                case Vb.WhileBlockSyntax whileBlock:
                    int whileNode = Add("WhileStatement", statement.Span, node);
                    VbCondition(whileBlock.WhileStatement.Condition, whileNode);
                    VbBlock(whileBlock.Statements, whileNode);
                    Add("EndWhile", whileBlock.EndWhileStatement.Span, whileNode);
                    break;
                case Vb.DoLoopBlockSyntax doBlock:
                    Vb.WhileOrUntilClauseSyntax top = doBlock.DoStatement.WhileOrUntilClause, bottom = doBlock.LoopStatement.WhileOrUntilClause;
                    int doNode = Add(top == null ? "DoLoopWhileUntilStatement" : top.IsKind(VbKind.WhileClause) ? "DoWhileLoopStatement" : "DoUntilLoopStatement", statement.Span, node);
                    if (top != null)
                        VbCondition(top.Condition, doNode);
                    else
                        Add("DoTag", doBlock.DoStatement.Span, doNode);
                    VbBlock(doBlock.Statements, doNode);
                    Add("EndLoop", doBlock.LoopStatement.LoopKeyword.Span, doNode);
                    if (bottom != null)
                        VbCondition(bottom.Condition, Add("LoopWhileUntilTag", bottom.Span, doNode));
                    break;
                case Vb.SelectBlockSyntax select:
                    int selectNode = Add("SelectStatement", statement.Span, node);
                    VbExpression(select.SelectStatement.Expression, selectNode);
                    foreach (Vb.CaseBlockSyntax caseBlock in select.CaseBlocks)
                    {
                        if (caseBlock.IsKind(VbKind.CaseElseBlock))
                            VbBlock(caseBlock.Statements, Add("CaseElseStatement", caseBlock.Span, selectNode));
                        else
                        {
                            int caseNode = Add("CaseStatement", caseBlock.Span, selectNode);
                            int clauses = Add("CaseClauses", caseBlock.CaseStatement.Cases.Span, caseNode);
                            foreach (SyntaxNode value in caseBlock.CaseStatement.Cases.SelectMany(c => c.ChildNodes()).OfType<Vb.ExpressionSyntax>())
                                VbExpression((Vb.ExpressionSyntax)value, clauses);
                            VbBlock(caseBlock.Statements, caseNode);
                        }
                    }
                    Add("EndSelect", select.EndSelectStatement.Span, selectNode);
                    break;
                case Vb.TryBlockSyntax tryBlock:
                    int tryNode = Add("TryStatement", statement.Span, node);
                    VbBlock(tryBlock.Statements, tryNode);
                    foreach (Vb.CatchBlockSyntax catchBlock in tryBlock.CatchBlocks)
                    {
                        int catchNode = Add("CatchStatement", catchBlock.Span, tryNode);
                        if (catchBlock.CatchStatement.IdentifierName != null)
                            VbName(catchBlock.CatchStatement.IdentifierName.Identifier, Add("VariableName", catchBlock.CatchStatement.IdentifierName.Span, catchNode));
                        VbBlock(catchBlock.Statements, catchNode);
                    }
                    if (tryBlock.FinallyBlock != null)
                        VbBlock(tryBlock.FinallyBlock.Statements, Add("FinallyStatement", tryBlock.FinallyBlock.Span, tryNode));
                    Add("EndTry", tryBlock.EndTryStatement.Span, tryNode);
                    break;
                case Vb.WithBlockSyntax withBlock:
                    VbBodied("WithStatement", withBlock.WithStatement.Expression, withBlock.Statements, withBlock.EndWithStatement, statement, node);
                    break;
                case Vb.SyncLockBlockSyntax syncLock:
                    VbBodied("SyncLockStatement", syncLock.SyncLockStatement.Expression, syncLock.Statements, syncLock.EndSyncLockStatement, statement, node);
                    break;
                case Vb.UsingBlockSyntax usingBlock:
                    int usingNode = Add("UsingStatement", statement.Span, node);
                    if (usingBlock.UsingStatement.Expression != null)
                        VbExpression(usingBlock.UsingStatement.Expression, usingNode);
                    foreach (Vb.VariableDeclaratorSyntax declarator in usingBlock.UsingStatement.Variables)
                        VbDeclarator(declarator, usingNode);
                    VbBlock(usingBlock.Statements, usingNode);
                    Add("EndUsing", usingBlock.EndUsingStatement.Span, usingNode);
                    break;
                case Vb.ReturnStatementSyntax returnStatement:
                    int returnNode = Add("ReturnStatement", statement.Span, Add("ControlFlowStatement", statement.Span, node));
                    if (returnStatement.Expression != null)
                        VbExpression(returnStatement.Expression, returnNode);
                    break;
                case Vb.ExitStatementSyntax exit:
                    Add("ExitKind", exit.BlockKeyword.Span, Add("ExitStatement", statement.Span, Add("ControlFlowStatement", statement.Span, node)));
                    break;
                case Vb.ReDimStatementSyntax redim:
                    int redimNode = Add("RedimStatement", statement.Span, node);
                    foreach (Vb.RedimClauseSyntax clause in redim.Clauses)
                        VbExpression(clause.Expression, redimNode);
                    break;
                default:
                    VbOther(statement, node);
                    break;
            }
        }

        private void VbBodied(string symbol, Vb.ExpressionSyntax expression, SyntaxList<Vb.StatementSyntax> statements, SyntaxNode end, SyntaxNode statement, int parent)
        {
            int node = Add(symbol, statement.Span, parent);
            VbExpression(expression, node);
            VbBlock(statements, node);
            Add("End" + symbol.Replace("Statement", ""), end.Span, node);
        }

        private void VbCondition(Vb.ExpressionSyntax condition, int parent)
        {
            VbExpression(condition, Add("BooleanExpression", condition.Span, parent));
        }

        // A declarator gives a VariableDeclarator for each of its names: the name, the type (or the New of As New),
        // the initial value.
        private void VbDeclarator(Vb.VariableDeclaratorSyntax declarator, int parent)
        {
            foreach (Vb.ModifiedIdentifierSyntax name in declarator.Names)
            {
                int node = Add("VariableDeclarator", declarator.Span, parent);
                VbName(name.Identifier, Add("VariableName", name.Identifier.Span, Add("VariableIdentifier", name.Span, node)));
                if (declarator.AsClause is Vb.SimpleAsClauseSyntax asType)
                    VbType(asType.Type, node);
                else if (declarator.AsClause is Vb.AsNewClauseSyntax asNew)
                    VbOther(asNew.NewExpression, Add("NewTag", asNew.NewExpression.Span, node));
                if (declarator.Initializer != null)
                    VbExpression(declarator.Initializer.Value, Add("VariableInitializer", declarator.Initializer.Value.Span, node));
            }
        }

        private void VbControlVariable(SyntaxNode variable, int parent)
        {
            if (variable is Vb.VariableDeclaratorSyntax declarator)
            {
                Vb.ModifiedIdentifierSyntax name = declarator.Names[0];
                VbName(name.Identifier, Add("VariableName", name.Identifier.Span, Add("VariableIdentifier", name.Span, parent)));
                if (declarator.AsClause is Vb.SimpleAsClauseSyntax asType)
                    VbType(asType.Type, parent);
            }
            else
                VbExpression((Vb.ExpressionSyntax)variable, parent);
        }

        // A name's token, and the type character (as in name$) that follows it.
        private void VbName(SyntaxToken identifier, int parent)
        {
            int node = Add("Identifier", identifier.Span, parent);
            bool typed = identifier.Text.Length > 1 && "%&@!#$".IndexOf(identifier.Text[identifier.Text.Length - 1]) >= 0;
            Add("vbnet_token", typed ? new TextSpan(identifier.SpanStart, identifier.Span.Length - 1) : identifier.Span, node);
            if (typed)
                Add("TypeCharacter", new TextSpan(identifier.Span.End - 1, 1), node);
        }

        private void VbType(Vb.TypeSyntax type, int parent)
        {
            int node = Add("TypeSpec", type.Span, parent);
            foreach (Vb.SimpleNameSyntax name in type.DescendantNodesAndSelf().OfType<Vb.SimpleNameSyntax>())
                VbName(name.Identifier, node);
        }

        // An assignment: a ConcatenationAssignment when it joins with & or + (its target, the SpecialOperator of a
        // &= or +=, then each term), else a SimpleAssignment or ComplexAssignment of target and value.
        private void VbAssignment(Vb.AssignmentStatementSyntax assignment, int parent)
        {
            var terms = new List<Vb.ExpressionSyntax>();
            Vb.ExpressionSyntax value = assignment.Right;
            while (value.IsKind(VbKind.ConcatenateExpression) || value.IsKind(VbKind.AddExpression))
            {
                terms.Insert(0, ((Vb.BinaryExpressionSyntax)value).Right);
                value = ((Vb.BinaryExpressionSyntax)value).Left;
            }
            terms.Insert(0, value);
            bool joinAssignment = assignment.IsKind(VbKind.ConcatenateAssignmentStatement) || assignment.IsKind(VbKind.AddAssignmentStatement);
            if (joinAssignment || (assignment.IsKind(VbKind.SimpleAssignmentStatement) && terms.Count > 1))
            {
                int node = Add("ConcatenationAssignment", assignment.Span, parent);
                VbExpression(assignment.Left, node);
                if (joinAssignment)
                    Add("SpecialOperator", assignment.OperatorToken.Span, node);
                foreach (Vb.ExpressionSyntax term in terms)
                {
                    if (VbReference(term))
                        VbChain(term, Add("QualRefExpression", term.Span, node));
                    else
                        VbExpression(term, Add("QualRefFirstTerm", term.Span, Add("QualRefExpression", term.Span, node)));
                }
            }
            else
            {
                int node = Add(assignment.IsKind(VbKind.SimpleAssignmentStatement) ? "SimpleAssignment" : "ComplexAssignment", assignment.Span, parent);
                VbExpression(assignment.Left, node);
                VbExpression(assignment.Right, node);
            }
        }

        private static bool VbReference(Vb.ExpressionSyntax expression)
        {
            return expression is Vb.SimpleNameSyntax || expression is Vb.MemberAccessExpressionSyntax || expression is Vb.InvocationExpressionSyntax || expression is Vb.MeExpressionSyntax || expression is Vb.MyBaseExpressionSyntax;
        }

        private void VbExpression(Vb.ExpressionSyntax expression, int parent)
        {
            if (VbReference(expression))
                VbChain(expression, Add("QualRefExpression", expression.Span, parent));
            else if (expression is Vb.LiteralExpressionSyntax)
                Add(expression.IsKind(VbKind.StringLiteralExpression) ? "StringLiteral" : expression.Kind().ToString(), expression.Span, Add("Literal", expression.Span, parent));
            else if (expression is Vb.ObjectCreationExpressionSyntax creation)
            {
                int node = Add("NewExpression", creation.Span, parent);
                VbType(creation.Type, node);
                if (creation.ArgumentList != null)
                    VbArguments(creation.ArgumentList, node);
            }
            else if (expression is Vb.BinaryExpressionSyntax binary)
            {
                int node = Add(binary.Kind().ToString(), binary.Span, parent);
                VbExpression(binary.Left, node);
                string operatorSymbol = binary.IsKind(VbKind.OrElseExpression) || binary.IsKind(VbKind.OrExpression) ? "InclusiveOrOperator"
                    : binary.IsKind(VbKind.ExclusiveOrExpression) ? "ExclusiveOrOperator"
                    : binary.IsKind(VbKind.AndAlsoExpression) || binary.IsKind(VbKind.AndExpression) ? "ConditionalAndOperator"
                    : binary.IsKind(VbKind.LikeExpression) ? "LikeOperator" : "Operator";
                Add(operatorSymbol, binary.OperatorToken.Span, node);
                VbExpression(binary.Right, node);
            }
            else
                VbOther(expression, parent);
        }

        private int VbChain(Vb.ExpressionSyntax expression, int reference)
        {
            switch (expression)
            {
                case Vb.MemberAccessExpressionSyntax access:
                    if (access.Expression == null)
                    {
                        int first = Add("QualRefFirstTerm", access.Name.Span, reference);
                        VbName(access.Name.Identifier, first);
                        return first;
                    }
                    VbChain(access.Expression, reference);
                    int term = Add("QualRefTerm", access.Name.Span, reference);
                    VbName(access.Name.Identifier, term);
                    return term;
                case Vb.InvocationExpressionSyntax invocation:
                    int called = VbChain(invocation.Expression, reference);
                    if (invocation.ArgumentList != null)
                    {
                        Extend(called, invocation.ArgumentList.Span.End);
                        VbArguments(invocation.ArgumentList, Add("ArgumentsTag", invocation.ArgumentList.Span, called));
                    }
                    return called;
                case Vb.SimpleNameSyntax name:
                    int firstTerm = Add("QualRefFirstTerm", expression.Span, reference);
                    VbName(name.Identifier, firstTerm);
                    return firstTerm;
            }
            int other = Add("QualRefFirstTerm", expression.Span, reference);
            if (!(expression is Vb.MeExpressionSyntax || expression is Vb.MyBaseExpressionSyntax))
                VbExpression(expression, other);
            return other;
        }

        private void VbArguments(Vb.ArgumentListSyntax arguments, int parent)
        {
            int node = Add("PositionalArgumentList", arguments.Span, Add("ArgumentList", arguments.Span, parent));
            foreach (Vb.ArgumentSyntax argument in arguments.Arguments)
            {
                int argumentNode = Add("Argument", argument.Span, node);
                Vb.ExpressionSyntax value = argument.ChildNodes().OfType<Vb.ExpressionSyntax>().LastOrDefault();
                if (value != null)
                    VbExpression(value, argumentNode);
            }
        }

        private void VbOther(SyntaxNode syntax, int parent)
        {
            int node = Add(syntax.Kind().ToString(), syntax.Span, parent);
            foreach (SyntaxNode child in syntax.ChildNodes())
            {
                if (child is Vb.StatementSyntax)
                    VbStatement((Vb.StatementSyntax)child, node);
                else if (child is Vb.TypeSyntax)
                    VbType((Vb.TypeSyntax)child, node);
                else if (child is Vb.ExpressionSyntax)
                    VbExpression((Vb.ExpressionSyntax)child, node);
                else
                    VbOther(child, node);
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

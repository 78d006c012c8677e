// Stand-in for Visual Studio's form designer loader: it loads a form's design from the code that its designer file's
// InitializeComponent holds (C# or VB, read with Roslyn): the root component, of the class's base type and named after
// the class, the components that InitializeComponent creates (Me.x = New T() / this.x = new T()), named after their
// fields (a control's own Name too, which follows the component's renames), the properties it sets to plain values
// (literals, New Point(...), New Size(...)) and the parent each control is added to (Controls.Add / Controls.AddRange).
// Other statements are left out.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.IO;
using System.Linq;
using Microsoft.CodeAnalysis;
using Cs = Microsoft.CodeAnalysis.CSharp.Syntax;
using Vb = Microsoft.CodeAnalysis.VisualBasic.Syntax;

namespace VisualStudioStandIn
{
    internal sealed class FormDesignerLoader : DesignerLoader
    {
        private readonly Document document;
        private readonly List<string> namespaces = new List<string> { "System.Windows.Forms" };
        private IDesignerLoaderHost host;

        internal FormDesignerLoader(Document document)
        {
            this.document = document;
        }

        /// <summary>A value that the loader makes: an object of the type named, from the values given.</summary>
        private sealed class New
        {
            internal string Type;
            internal object[] Arguments;
        }

        public override void BeginLoad(IDesignerLoaderHost host)
        {
            this.host = host;
            // Mono's Control.Name doesn't follow its site's name, as the framework's does: a rename sets it.
            ((IComponentChangeService)host.GetService(typeof(IComponentChangeService))).ComponentRename += (sender, e) =>
            {
                if (e.Component is System.Windows.Forms.Control renamed)
                    renamed.Name = e.NewName;
            };
            bool basic = document.Language == "Basic";
            string file = document.FullName;
            // The other part of the form: its designer file beside it, or the form's file beside the designer file.
            string other = Path.GetFileNameWithoutExtension(file).EndsWith(".Designer", StringComparison.OrdinalIgnoreCase)
                ? Path.ChangeExtension(Path.ChangeExtension(file, null), Path.GetExtension(file)) : Path.ChangeExtension(file, ".Designer" + Path.GetExtension(file));
            var roots = new List<SyntaxNode> { Parse(document.TextDocument.Buffer.Text, basic) };
            if (File.Exists(other))
                roots.Add(Parse(File.ReadAllText(other), basic));
            namespaces.AddRange(roots.SelectMany(r => r.DescendantNodes()).Select(n => (n as Cs.UsingDirectiveSyntax)?.Name.ToString()
                ?? ((n as Vb.SimpleImportsClauseSyntax)?.Name.ToString())).Where(n => n != null));

            SyntaxNode method = roots.SelectMany(r => r.DescendantNodes()).FirstOrDefault(n => n is Cs.MethodDeclarationSyntax m && m.Identifier.Text == "InitializeComponent"
                || n is Vb.MethodBlockSyntax b && b.SubOrFunctionStatement.Identifier.Text.Equals("InitializeComponent", StringComparison.OrdinalIgnoreCase));
            SyntaxNode type = method?.Ancestors().FirstOrDefault(n => n is Cs.ClassDeclarationSyntax || n is Vb.ClassBlockSyntax)
                ?? roots[0].DescendantNodes().FirstOrDefault(n => n is Cs.ClassDeclarationSyntax || n is Vb.ClassBlockSyntax);
            string className = type is Cs.ClassDeclarationSyntax cs ? cs.Identifier.Text
                : type is Vb.ClassBlockSyntax vb ? vb.ClassStatement.Identifier.Text : Path.GetFileNameWithoutExtension(file);
            // The base type is named by whichever part of the class names one.
            Type rootType = roots.SelectMany(r => r.DescendantNodes()).Where(n => ClassName(n) == className)
                .SelectMany(n => n is Cs.ClassDeclarationSyntax c ? (c.BaseList?.Types.Select(t => t.Type.ToString()) ?? Enumerable.Empty<string>())
                    : ((Vb.ClassBlockSyntax)n).Inherits.SelectMany(i => i.Types.Select(t => t.ToString())))
                .Select(Resolve).FirstOrDefault(t => t != null && typeof(IComponent).IsAssignableFrom(t)) ?? typeof(System.Windows.Forms.Form);
            if (host.CreateComponent(rootType, className) is System.Windows.Forms.Control root)
            {
                root.Text = "";
                root.Name = className;
            }

            foreach (SyntaxNode statement in method?.DescendantNodes().Where(n => n is Cs.ExpressionStatementSyntax
                || n is Vb.AssignmentStatementSyntax || n is Vb.ExpressionStatementSyntax || n is Vb.CallStatementSyntax) ?? Enumerable.Empty<SyntaxNode>())
            {
                try
                {
                    Run(statement is Cs.ExpressionStatementSyntax e ? e.Expression : statement is Vb.ExpressionStatementSyntax v ? v.Expression
                        : statement is Vb.CallStatementSyntax c ? c.Invocation : statement);
                }
                catch (Exception)
                {
                    // A statement that the design can't take is left out, as the designer leaves out what it can't load.
                }
            }
            host.EndLoad(className, true, null);
        }

        public override void Dispose()
        {
        }

        private static SyntaxNode Parse(string text, bool basic)
        {
            return basic ? Microsoft.CodeAnalysis.VisualBasic.VisualBasicSyntaxTree.ParseText(text).GetRoot()
                : Microsoft.CodeAnalysis.CSharp.CSharpSyntaxTree.ParseText(text).GetRoot();
        }

        private static string ClassName(SyntaxNode node)
        {
            return node is Cs.ClassDeclarationSyntax c ? c.Identifier.Text : node is Vb.ClassBlockSyntax v ? v.ClassStatement.Identifier.Text : null;
        }

        /// <summary>Runs one statement of InitializeComponent: an assignment, or a call of Controls.Add or AddRange.</summary>
        private void Run(SyntaxNode statement)
        {
            if (statement is Cs.AssignmentExpressionSyntax ca)
                Assign(Names(ca.Left), Value(ca.Right));
            else if (statement is Vb.AssignmentStatementSyntax va && va.IsKind(Microsoft.CodeAnalysis.VisualBasic.SyntaxKind.SimpleAssignmentStatement))
                Assign(Names(va.Left), Value(va.Right));
            else if (statement is Cs.InvocationExpressionSyntax || statement is Vb.InvocationExpressionSyntax)
            {
                string[] method = Names(statement is Cs.InvocationExpressionSyntax ci ? ci.Expression : ((Vb.InvocationExpressionSyntax)statement).Expression);
                IEnumerable<SyntaxNode> arguments = statement is Cs.InvocationExpressionSyntax cs ? cs.ArgumentList.Arguments.Select(a => a.Expression)
                    : ((Vb.InvocationExpressionSyntax)statement).ArgumentList.Arguments.Select(a => (SyntaxNode)a.GetExpression());
                if (method.Length < 2 || method.Length > 3 || method[method.Length - 2] != "Controls")
                    return;
                var parent = (System.Windows.Forms.Control)(method.Length == 3 ? host.Container.Components[method[0]] : host.RootComponent);
                if (method.Last() == "Add")
                    parent.Controls.Add((System.Windows.Forms.Control)host.Container.Components[Names(arguments.First()).Single()]);
                else if (method.Last() == "AddRange")
                    foreach (SyntaxNode control in arguments.First().DescendantNodes().Where(n => n.Parent is Cs.InitializerExpressionSyntax || n.Parent is Vb.CollectionInitializerSyntax))
                        parent.Controls.Add((System.Windows.Forms.Control)host.Container.Components[Names(control).Single()]);
            }
        }

        /// <summary>Me.x = New T(): a component named x; Me.x.P = value or Me.P = value: a property of x or of the root.</summary>
        private void Assign(string[] target, object value)
        {
            Type type = value is New created ? Resolve(created.Type) : null;
            if (target.Length == 1 && type != null && typeof(IComponent).IsAssignableFrom(type))
            {
                // Mono's designer gives a control its name as its text, as Visual Studio's does to one dropped from the
                // toolbox only: a loaded control has the text that its code sets. Its own Name is its site's (Mono's
                // Control.Name doesn't fall back to the site's, as the framework's does).
                if (host.CreateComponent(type, target[0]) is System.Windows.Forms.Control control)
                {
                    control.Text = "";
                    control.Name = target[0];
                }
                return;
            }
            if (target.Length > 2)
                return;
            object component = target.Length == 1 ? host.RootComponent : host.Container.Components[target[0]];
            PropertyDescriptor property = TypeDescriptor.GetProperties(component)[target.Last()];
            if (property != null && value is New made)
                value = made.Arguments.Contains(null) ? null : Activator.CreateInstance(type, made.Arguments);
            if (property != null && value != null)
                property.SetValue(component, value is IConvertible && property.PropertyType.IsPrimitive ? Convert.ChangeType(value, property.PropertyType) : value);
        }

        /// <summary>The names of a member access without Me / this: Me.Button1.Text is { "Button1", "Text" }.</summary>
        private static string[] Names(SyntaxNode expression)
        {
            string[] names = expression.ToString().Split('.').Select(n => n.Trim()).ToArray();
            return names.Length > 1 && (names[0] == "this" || names[0].Equals("Me", StringComparison.OrdinalIgnoreCase)) ? names.Skip(1).ToArray() : names;
        }

        /// <summary>A literal's value, -literal, New T(values), or null for what the loader doesn't work out.</summary>
        private static object Value(SyntaxNode expression)
        {
            switch (expression)
            {
                case Cs.LiteralExpressionSyntax c:
                    return c.Token.Value;
                case Vb.LiteralExpressionSyntax v:
                    return v.Token.Value;
                case Cs.PrefixUnaryExpressionSyntax c when c.OperatorToken.Text == "-":
                    return Negate(Value(c.Operand));
                case Vb.UnaryExpressionSyntax v when v.OperatorToken.Text == "-":
                    return Negate(Value(v.Operand));
                case Cs.ObjectCreationExpressionSyntax c:
                    return new New { Type = c.Type.ToString(), Arguments = c.ArgumentList?.Arguments.Select(a => Value(a.Expression)).ToArray() ?? new object[0] };
                case Vb.ObjectCreationExpressionSyntax v:
                    return new New { Type = v.Type.ToString(), Arguments = v.ArgumentList?.Arguments.Select(a => Value(a.GetExpression())).ToArray() ?? new object[0] };
            }
            return null;
        }

        private static object Negate(object value)
        {
            return value is int i ? -i : value is double d ? -d : value is float f ? -f : (object)null;
        }

        /// <summary>The type of a name as the file writes it: full, or in a namespace that it imports (VB: any case).</summary>
        private Type Resolve(string name)
        {
            name = name.Replace("global::", "").Replace("Global.", "");
            foreach (string prefix in new[] { "" }.Concat(namespaces.Select(n => n + ".")))
                foreach (System.Reflection.Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
                {
                    Type type = assembly.GetType(prefix + name, false, document.Language == "Basic");
                    if (type != null)
                        return type;
                }
            return null;
        }
    }
}

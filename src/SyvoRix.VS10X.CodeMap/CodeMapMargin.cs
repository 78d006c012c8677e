/*
 * Puts a navigation list of code elements to the right of the editor for C#, VB and C++ documents.
 * The provider maps the buffer's content type to a per-language option and creates a margin only
 * when that option is not stored as false. The margin rebuilds its list from the file code model,
 * either on Show or when an idle timer fires after buffer changes. Double-click or Enter on an
 * entry moves the caret to that element. The margin puts itself in the view's property bag when
 * created and removes that entry on Dispose.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Composition;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Threading;
using EnvDTE;
using EnvDTE80;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Utilities;
using SyvoRix.VS10X.Common;

namespace SyvoRix.VS10X.CodeMap
{
    /// <summary>
    /// Adds the CodeMAP panel to the right of C#, VB and C++ editors, for each language that is
    /// enabled in BasicOptionsManager.
    /// </summary>
    [Export(typeof(IWpfTextViewMarginProvider))]
    [Name(CodeMapMargin.MarginName)]
    [MarginContainer(PredefinedMarginNames.Right)]
    [Order(After = PredefinedMarginNames.RightControl)]
    [ContentType("code")]
    [TextViewRole(PredefinedTextViewRoles.Document)]
    internal sealed class CodeMapMarginProvider : IWpfTextViewMarginProvider
    {
        public IWpfTextViewMargin CreateMargin(IWpfTextViewHost wpfTextViewHost, IWpfTextViewMargin marginContainer)
        {
            // A content type outside the three languages yields null, so no margin is added for
            // it.
            BasicOptionKind? kind = CodeMapMargin.GetOptionKind(wpfTextViewHost.TextView.TextBuffer.ContentType.TypeName);
            if (kind == null)
                return null;
            object enabled = new BasicOptionsManager().LoadOption(kind.Value);
            // Only a stored bool false disables the margin; a missing or non-bool value counts as
            // enabled, the same rule ShowCustomize uses for its check boxes.
            if (enabled is bool && !(bool)enabled)
                return null;
            return new CodeMapMargin(wpfTextViewHost.TextView);
        }
    }

    /// <summary>
    /// Lists the document's code elements (from its file code model) and moves the caret to the
    /// one clicked. It is kept in the view's properties under "CodeMap877", where
    /// CodeMapControllerService finds it.
    /// </summary>
    internal sealed class CodeMapMargin : DockPanel, IWpfTextViewMargin, ICodeMapMenuActions
    {
        public const string MarginName = "VS10xCodeMap";

        private readonly IWpfTextView _textView;
        private readonly ListBox _list = new ListBox { Width = 220 };
        private readonly DispatcherTimer _refreshTimer;
        private bool _isDisposed;

        public CodeMapMargin(IWpfTextView textView)
        {
            _textView = textView;
            Children.Add(_list);
            _list.MouseDoubleClick += _OnListActivated;
            _list.KeyDown += (s, e) => { if (e.Key == Key.Enter) _OnListActivated(s, e); };
            // This DispatcherTimer overload starts the timer at once, so the first rebuild comes
            // about two seconds after creation even without edits. The tick stops the timer before
            // calling Refresh, so each start gives one rebuild rather than one every two seconds.
            // ApplicationIdle priority holds the tick back until the UI thread has nothing more
            // urgent.
            _refreshTimer = new DispatcherTimer(TimeSpan.FromSeconds(2), DispatcherPriority.ApplicationIdle, (s, e) => { _refreshTimer.Stop(); Refresh(); }, Dispatcher.CurrentDispatcher);
            // Unsubscribed in Dispose; while subscribed, the buffer holds a reference to this
            // margin and keeps driving its timer.
            _textView.TextBuffer.Changed += _OnBufferChanged;
            // Overwrites any earlier margin stored under the same key for this view.
            _textView.Properties["CodeMap877"] = this;
        }

        /// <summary>
        /// Each language is matched by both its classic and its Roslyn content type name; any other
        /// name returns null.
        /// </summary>
        internal static BasicOptionKind? GetOptionKind(string contentType)
        {
            if (contentType == "CSharp" || contentType == "Roslyn C#")
                return BasicOptionKind.EnabledInCS;
            if (contentType == "Basic" || contentType == "Roslyn Visual Basic")
                return BasicOptionKind.EnabledInVB;
            if (contentType == "C/C++")
                return BasicOptionKind.EnabledInCPP;
            return null;
        }

        /// <summary>
        /// Rebuilds the list from the file code model; a document outside any project shows
        /// nothing.
        /// </summary>
        public void Refresh()
        {
            // Cleared before the code model check, so a document without a code model ends with an
            // empty list rather than stale entries.
            _list.Items.Clear();
            FileCodeModel2 fcm = new DteAdapter(_textView.TextBuffer).GetTexBufferFcm(_textView.TextBuffer);
            if (fcm == null)
                return;
            try
            {
                // If the code model throws partway through, the exception is logged and the
                // entries added before it stay in the list.
                _AddElements(fcm.CodeElements, 0);
            }
            catch (Exception ex)
            {
                Xout.LogExc("CodeMapMargin.Refresh", ex);
            }
        }

        /// <summary>
        /// Walks the code model depth-first. Namespaces add no item and keep the depth, so their
        /// members are not indented; types add a bold item and recurse one level deeper; functions,
        /// properties, events, variables and delegates add a plain item. Example: namespace N {
        /// class A { void M(); } } lists "A" at depth 0 and "   M" (three spaces) at depth 1. Any
        /// other element kind is skipped.
        /// </summary>
        private void _AddElements(CodeElements elements, int depth)
        {
            foreach (CodeElement ce in elements)
            {
                switch (ce.Kind)
                {
                    case vsCMElement.vsCMElementNamespace:
                        _AddElements(((CodeNamespace)ce).Members, depth);
                        break;
                    case vsCMElement.vsCMElementClass:
                    case vsCMElement.vsCMElementStruct:
                    case vsCMElement.vsCMElementInterface:
                    case vsCMElement.vsCMElementModule:
                    case vsCMElement.vsCMElementEnum:
                        // Tag keeps the CodeElement so _OnListActivated can navigate to it.
                        _list.Items.Add(new ListBoxItem { Content = new string(' ', depth * 3) + ce.Name, FontWeight = FontWeights.Bold, Tag = ce });
                        _AddElements(ce.Children, depth + 1);
                        break;
                    case vsCMElement.vsCMElementFunction:
                    case vsCMElement.vsCMElementProperty:
                    case vsCMElement.vsCMElementEvent:
                    case vsCMElement.vsCMElementVariable:
                    case vsCMElement.vsCMElementDelegate:
                        _list.Items.Add(new ListBoxItem { Content = new string(' ', depth * 3) + ce.Name, Tag = ce });
                        break;
                }
            }
        }

        /// <summary>
        /// Shared by double-click and the Enter key; with nothing selected it does nothing.
        /// </summary>
        private void _OnListActivated(object sender, EventArgs e)
        {
            var item = _list.SelectedItem as ListBoxItem;
            if (item != null)
                Support.NavigateTo(item.Tag as CodeElement, _textView, false);
        }

        private void _OnBufferChanged(object sender, Microsoft.VisualStudio.Text.TextContentChangedEventArgs e)
        {
            // Called on every buffer edit; the timer's tick handler is what runs Refresh.
            Support.RestartTimer(_refreshTimer);
        }

        public void Show()
        {
            Visibility = Visibility.Visible;
            // Rebuilds at once instead of waiting for the timer.
            Refresh();
        }

        public void Hide()
        {
            Visibility = Visibility.Collapsed;
        }

        public void SetFocus()
        {
            _list.Focus();
        }

        /// <summary>
        /// Lets the user switch CodeMAP on or off for each language; a change applies to code
        /// windows opened afterwards.
        /// </summary>
        public void ShowCustomize()
        {
            var options = new BasicOptionsManager();
            var panel = new StackPanel { Margin = new Thickness(10) };
            var boxes = new Dictionary<BasicOptionKind, CheckBox>();
            foreach (var pair in new[] { new KeyValuePair<BasicOptionKind, string>(BasicOptionKind.EnabledInCS, "Enabled for C#"),
                                         new KeyValuePair<BasicOptionKind, string>(BasicOptionKind.EnabledInVB, "Enabled for VB"),
                                         new KeyValuePair<BasicOptionKind, string>(BasicOptionKind.EnabledInCPP, "Enabled for C++") })
            {
                object value = options.LoadOption(pair.Key);
                // A box is checked unless the stored value is a bool false, matching
                // CreateMargin's rule.
                boxes[pair.Key] = new CheckBox { Content = pair.Value, IsChecked = !(value is bool) || (bool)value, Margin = new Thickness(0, 0, 0, 6) };
                panel.Children.Add(boxes[pair.Key]);
            }
            var ok = new Button { Content = "OK", IsDefault = true, Width = 80, HorizontalAlignment = HorizontalAlignment.Right };
            panel.Children.Add(ok);
            var window = new System.Windows.Window { Title = "VS10x CodeMAP - Customize", Content = panel, SizeToContent = SizeToContent.WidthAndHeight, ResizeMode = ResizeMode.NoResize, WindowStartupLocation = WindowStartupLocation.CenterScreen };
            // Setting DialogResult closes the modal window and makes ShowDialog return true;
            // closing it any other way saves nothing.
            ok.Click += (s, e) => window.DialogResult = true;
            if (window.ShowDialog() == true)
            {
                // Stores 1 or 0 for every language, including those left unchanged.
                foreach (var box in boxes)
                    options.SaveOption(box.Key, box.Value.IsChecked == true ? 1 : 0);
            }
        }

        public FrameworkElement VisualElement
        {
            get { return this; }
        }

        public double MarginSize
        {
            get { return ActualWidth; }
        }

        public bool Enabled
        {
            get { return true; }
        }

        public ITextViewMargin GetTextViewMargin(string marginName)
        {
            // Answers only to its own margin name.
            return marginName == MarginName ? this : null;
        }

        public void Dispose()
        {
            // Guards against repeated calls so the timer stop, unsubscribe and property removal
            // run once.
            if (_isDisposed)
                return;
            _isDisposed = true;
            _refreshTimer.Stop();
            _textView.TextBuffer.Changed -= _OnBufferChanged;
            _textView.Properties.RemoveProperty("CodeMap877");
        }
    }
}

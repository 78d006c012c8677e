/*
 * Highlights the names of types and members, and the lines they are declared on, in code editor
 * views. An MEF-exported provider creates one highlighter per view. That highlighter reads the
 * document's file code model about two seconds after the last buffer edit and keeps the results as
 * tracking spans paired with a format name. GetTags maps those spans onto whatever snapshot the
 * editor asks about and filters them by the current option flags, so switching an option only
 * needs a TagsChanged event, not a new walk. The three exported marker format definitions supply
 * the look that the editor matches to those format names.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Composition;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Threading;
using EnvDTE;
using EnvDTE80;
using Microsoft.VisualStudio.Text;
using Microsoft.VisualStudio.Text.Classification;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Text.Tagging;
using Microsoft.VisualStudio.Utilities;
using SyvoRix.VS10X.Common;

namespace SyvoRix.VS10X.EditorViewEnhancer
{
    /// <summary>
    /// Creates the per-view highlighter and keeps it in the view's properties under
    /// "DefinitionsHighlightMenuActions377", where DefinitionsHighlightService finds it.
    /// </summary>
    [Export(typeof(IViewTaggerProvider))]
    [ContentType("code")]
    [TextViewRole(PredefinedTextViewRoles.Document)]
    [TagType(typeof(TextMarkerTag))]
    internal sealed class DefinitionsHighlightTaggerProvider : IViewTaggerProvider
    {
        /// <summary>
        /// Only the view's own top-level buffer gets a tagger. Because the highlighter is a
        /// singleton property of the view, every request for that view shares one instance and one
        /// refresh timer.
        /// </summary>
        public ITagger<T> CreateTagger<T>(ITextView textView, ITextBuffer buffer) where T : ITag
        {
            if (textView == null || textView.TextBuffer != buffer)
                return null;
            return textView.Properties.GetOrCreateSingletonProperty("DefinitionsHighlightMenuActions377", () => new DefinitionsHighlighter(textView)) as ITagger<T>;
        }
    }

    /// <summary>
    /// Highlights the names of types and members and their definition lines, as found in the
    /// document's file code model; each kind is switched by its flag in the options service.
    /// </summary>
    internal sealed class DefinitionsHighlighter : ITagger<TextMarkerTag>, IDefinitionsHighlightMenuActions
    {
        private const string ClassNameFormat = "VS10xEveClassName";
        private const string MethodNameFormat = "VS10xEveMethodName";
        private const string DefinitionLineFormat = "VS10xEveDefinitionLine";

        private readonly ITextView _textView;
        private readonly OptionsService _optionsService;
        /// <summary>
        /// This timer is a debounce: each buffer change restarts it, and the tick stops it before
        /// refreshing. A burst of edits therefore causes one code model walk after two quiet
        /// seconds.
        /// </summary>
        private readonly DispatcherTimer _refreshTimer;
        /// <summary>
        /// Each entry pairs a tracking span with the format name that decides both its look and its
        /// option flag. The list is replaced as a whole on refresh and never changed in place, so
        /// GetTags never sees a half-built list.
        /// </summary>
        private List<KeyValuePair<ITrackingSpan, string>> _spans = new List<KeyValuePair<ITrackingSpan, string>>();

        public DefinitionsHighlighter(ITextView textView)
        {
            _textView = textView;
            _optionsService = new DteAdapter(textView.TextBuffer).OptionsService;
            // No refresh is started here, so the list stays empty and no tags appear until the
            // first buffer change lets the timer fire.
            _refreshTimer = new DispatcherTimer(TimeSpan.FromSeconds(2), DispatcherPriority.ApplicationIdle, (s, e) => { _refreshTimer.Stop(); _Refresh(); }, Dispatcher.CurrentDispatcher);
            _textView.TextBuffer.Changed += _OnBufferChanged;
            _textView.Closed += _OnClosed;
        }

        private void _OnBufferChanged(object sender, TextContentChangedEventArgs e)
        {
            Support.RestartTimer(_refreshTimer);
        }

        /// <summary>
        /// Detaching from the buffer's Changed event removes the buffer's reference to this
        /// highlighter through the handler, and stopping the timer prevents a late refresh for a
        /// closed view.
        /// </summary>
        private void _OnClosed(object sender, EventArgs e)
        {
            _refreshTimer.Stop();
            _textView.TextBuffer.Changed -= _OnBufferChanged;
            _textView.Closed -= _OnClosed;
        }

        public event EventHandler<SnapshotSpanEventArgs> TagsChanged;

        public IEnumerable<ITagSpan<TextMarkerTag>> GetTags(NormalizedSnapshotSpanCollection spans)
        {
            if (spans.Count == 0)
                yield break;
            // A normalized collection holds spans of one snapshot, so the first span gives the
            // snapshot that all stored spans are translated to.
            ITextSnapshot snapshot = spans[0].Snapshot;
            foreach (var item in _spans)
            {
                // The option flags are applied at query time rather than at collection time. This
                // is why raising TagsChanged is enough after the options change.
                if (!_IsEnabled(item.Value))
                    continue;
                SnapshotSpan span = item.Key.GetSpan(snapshot);
                // The tag's type is the format name, for example "VS10xEveClassName", which the
                // editor resolves to the marker definition exported under the same name.
                if (spans.IntersectsWith(new NormalizedSnapshotSpanCollection(span)))
                    yield return new TagSpan<TextMarkerTag>(span, new TextMarkerTag(item.Value));
            }
        }

        private bool _IsEnabled(string format)
        {
            // Without an options service every kind counts as enabled. The default branch covers
            // DefinitionLineFormat and any other name.
            if (_optionsService == null)
                return true;
            switch (format)
            {
                case ClassNameFormat: return _optionsService.ClassNameHighlightEnabled;
                case MethodNameFormat: return _optionsService.MethodNameHighlightEnabled;
                default: return _optionsService.DefinitionLinesHighlightEnabled;
            }
        }

        /// <summary>
        /// When no file code model is available, the spans are simply cleared. If the walk throws,
        /// the spans collected before the failure are kept.
        /// </summary>
        private void _Refresh()
        {
            var spans = new List<KeyValuePair<ITrackingSpan, string>>();
            FileCodeModel2 fcm = new DteAdapter(_textView.TextBuffer).GetTexBufferFcm(_textView.TextBuffer);
            if (fcm != null)
            {
                try
                {
                    _Collect(fcm.CodeElements, _textView.TextBuffer.CurrentSnapshot, spans);
                }
                catch (Exception ex)
                {
                    Xout.LogExc("DefinitionsHighlighter._Refresh", ex);
                }
            }
            _spans = spans;
            // The whole current snapshot is reported as changed, because old and new spans can lie
            // anywhere in the document.
            _RaiseTagsChanged();
        }

        private void _Collect(CodeElements elements, ITextSnapshot snapshot, List<KeyValuePair<ITrackingSpan, string>> spans)
        {
            foreach (CodeElement ce in elements)
            {
                switch (ce.Kind)
                {
                    case vsCMElement.vsCMElementNamespace:
                        // Namespaces produce no highlight themselves. Only their members are
                        // walked.
                        _Collect(((CodeNamespace)ce).Members, snapshot, spans);
                        break;
                    case vsCMElement.vsCMElementClass:
                    case vsCMElement.vsCMElementStruct:
                    case vsCMElement.vsCMElementInterface:
                    case vsCMElement.vsCMElementModule:
                    case vsCMElement.vsCMElementEnum:
                        _AddDefinition(ce, snapshot, ClassNameFormat, spans);
                        // The children of type-like elements are walked so that nested types and
                        // members are found. Functions, properties and events are not descended
                        // into, and all other element kinds are ignored.
                        _Collect(ce.Children, snapshot, spans);
                        break;
                    case vsCMElement.vsCMElementFunction:
                    case vsCMElement.vsCMElementProperty:
                    case vsCMElement.vsCMElementEvent:
                        _AddDefinition(ce, snapshot, MethodNameFormat, spans);
                        break;
                }
            }
        }

        /// <summary>
        /// EnvDTE lines and columns start at 1, snapshot ones at 0.
        /// </summary>
        private static void _AddDefinition(CodeElement ce, ITextSnapshot snapshot, string nameFormat, List<KeyValuePair<ITrackingSpan, string>> spans)
        {
            TextPoint start, end;
            try
            {
                start = ce.GetStartPoint(vsCMPart.vsCMPartName);
                end = ce.GetEndPoint(vsCMPart.vsCMPartName);
            }
            catch
            {
                // An element that has no name part throws here and is skipped without adding any
                // span.
                return;
            }
            ITextSnapshotLine line = snapshot.GetLineFromLineNumber(start.Line - 1);
            int nameStart = line.Start.Position + start.LineCharOffset - 1;
            int nameEnd = snapshot.GetLineFromLineNumber(end.Line - 1).Start.Position + end.LineCharOffset - 1;
            // The definition line is the whole line holding the start of the name, without its
            // line break. EdgeExclusive keeps both spans from growing when text is typed at their
            // edges.
            spans.Add(new KeyValuePair<ITrackingSpan, string>(snapshot.CreateTrackingSpan(line.Extent, SpanTrackingMode.EdgeExclusive), DefinitionLineFormat));
            // The name span is added only when its end lies after its start, so empty or inverted
            // name parts get a line highlight only.
            if (nameEnd > nameStart)
                spans.Add(new KeyValuePair<ITrackingSpan, string>(snapshot.CreateTrackingSpan(nameStart, nameEnd - nameStart, SpanTrackingMode.EdgeExclusive), nameFormat));
        }

        private void _RaiseTagsChanged()
        {
            var handler = TagsChanged;
            ITextSnapshot snapshot = _textView.TextBuffer.CurrentSnapshot;
            if (handler != null)
                handler(this, new SnapshotSpanEventArgs(new SnapshotSpan(snapshot, 0, snapshot.Length)));
        }

        public void ShowInfo(IWpfTextView textView)
        {
            // The states shown come from _IsEnabled, so without an options service all three read
            // "on".
            MessageBox.Show(
                "VS10x Editor View Enhancer highlights the names of classes and members and their definition lines.\n\n" +
                "Class names: " + (_IsEnabled(ClassNameFormat) ? "on" : "off") + "\n" +
                "Member names: " + (_IsEnabled(MethodNameFormat) ? "on" : "off") + "\n" +
                "Definition lines: " + (_IsEnabled(DefinitionLineFormat) ? "on" : "off") + "\n\n" +
                "Use 'Customize' to switch them.",
                "VS10x Editor View Enhancer", MessageBoxButton.OK, MessageBoxImage.Information);
        }

        /// <summary>
        /// Switches the three highlights in the shared options service.
        /// </summary>
        public void ShowCustomize(IWpfTextView textView)
        {
            if (_optionsService == null)
            {
                MessageBox.Show("The VS10x options service is not available.", "VS10x Editor View Enhancer", MessageBoxButton.OK, MessageBoxImage.Error);
                return;
            }
            var panel = new StackPanel { Margin = new Thickness(10) };
            var classNames = new CheckBox { Content = "Highlight class names", IsChecked = _optionsService.ClassNameHighlightEnabled };
            var methodNames = new CheckBox { Content = "Highlight member names", IsChecked = _optionsService.MethodNameHighlightEnabled };
            var definitionLines = new CheckBox { Content = "Highlight definition lines", IsChecked = _optionsService.DefinitionLinesHighlightEnabled };
            var ok = new Button { Content = "OK", IsDefault = true, Width = 80, HorizontalAlignment = HorizontalAlignment.Right, Margin = new Thickness(0, 6, 0, 0) };
            panel.Children.Add(classNames);
            panel.Children.Add(methodNames);
            panel.Children.Add(definitionLines);
            panel.Children.Add(ok);
            var window = new System.Windows.Window { Title = "VS10x Editor View Enhancer - Customize", Content = panel, SizeToContent = SizeToContent.WidthAndHeight, ResizeMode = ResizeMode.NoResize, WindowStartupLocation = WindowStartupLocation.CenterScreen };
            ok.Click += (s, e) => window.DialogResult = true;
            // Only the OK button sets DialogResult to true. Closing the window any other way
            // leaves the options unchanged.
            if (window.ShowDialog() == true)
            {
                _optionsService.ClassNameHighlightEnabled = classNames.IsChecked == true;
                _optionsService.MethodNameHighlightEnabled = methodNames.IsChecked == true;
                _optionsService.DefinitionLinesHighlightEnabled = definitionLines.IsChecked == true;
                // No recollection is needed, because GetTags rereads the flags on each call.
                _RaiseTagsChanged();
            }
        }
    }

    /// <summary>
    /// The Name must equal ClassNameFormat for tags of that kind to pick up this fill.
    /// </summary>
    [Export(typeof(EditorFormatDefinition))]
    [Name("VS10xEveClassName")]
    [UserVisible(true)]
    internal sealed class ClassNameFormatDefinition : MarkerFormatDefinition
    {
        public ClassNameFormatDefinition()
        {
            DisplayName = "VS10x Class Name Highlight";
            // Both name formats use ZOrder 2, above the definition line's 0, so the name fill is
            // drawn over the line marker.
            ZOrder = 2;
            Fill = new SolidColorBrush(Color.FromArgb(0x40, 0x00, 0x80, 0xFF));
            // Freezing makes the brush immutable, so WPF can share it and use it from any thread.
            Fill.Freeze();
        }
    }

    [Export(typeof(EditorFormatDefinition))]
    [Name("VS10xEveMethodName")]
    [UserVisible(true)]
    internal sealed class MethodNameFormatDefinition : MarkerFormatDefinition
    {
        public MethodNameFormatDefinition()
        {
            DisplayName = "VS10x Member Name Highlight";
            ZOrder = 2;
            Fill = new SolidColorBrush(Color.FromArgb(0x30, 0xFF, 0x80, 0x00));
            Fill.Freeze();
        }
    }

    [Export(typeof(EditorFormatDefinition))]
    [Name("VS10xEveDefinitionLine")]
    [UserVisible(true)]
    internal sealed class DefinitionLineFormatDefinition : MarkerFormatDefinition
    {
        public DefinitionLineFormatDefinition()
        {
            DisplayName = "VS10x Definition Line Highlight";
            ZOrder = 0;
            // The line format has only a border and no fill, so the name fills inside the line
            // stay visible.
            Border = new Pen(new SolidColorBrush(Color.FromArgb(0x50, 0x80, 0x80, 0x80)), 0.5);
            Border.Freeze();
        }
    }
}

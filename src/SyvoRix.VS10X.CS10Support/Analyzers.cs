/*
 * Registers six named marker formats with the Visual Studio editor through MEF. Each format
 * supplies the fill brush and border pen used to draw text marker tags that carry the same name
 * string, such as the tags built in Editor0.cs. Each constructor sets its visuals once and freezes
 * them. If anything throws, the exception goes to Xout.LogExc, and the export still succeeds with
 * whatever properties were set before the failure.
 */
using System;
using System.ComponentModel.Composition;
using System.Windows.Media;
using SyvoRix.VS10X.Common;
using Microsoft.VisualStudio.Text.Classification;
using Microsoft.VisualStudio.Text.Tagging;
using Microsoft.VisualStudio.Utilities;

namespace SyvoRix.VS10X.CS10Support
{
    /// <summary>
    /// Marker format
    /// </summary>
    [Export(typeof(EditorFormatDefinition))]
    [Name("CS10ExtFind1")]
    internal sealed class ExtFind1MarkerDefinition : MarkerFormatDefinition
    {
        /// <summary>
        /// Sets a translucent green fill with a thin dark outline. Freeze makes each brush and pen
        /// read-only so the editor can share it while rendering, so it has to come after every
        /// property of that object is set.
        /// </summary>
        public ExtFind1MarkerDefinition()
        {
            try
            {
                // All six formats in this file use the same ZOrder of 1.
                ZOrder = 1;
                Fill = new SolidColorBrush(Color.FromArgb(0x35, 0x00, 0xff, 0x00)); //RGB alpha to A
                Fill.Freeze();

                Border = new Pen(new SolidColorBrush(Color.FromArgb(0x8F, 0x00, 0x00, 0x00)), 0.1);
                Border.Freeze();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }
    }

    /// <summary>
    /// Marker format
    /// </summary>
    [Export(typeof(EditorFormatDefinition))]
    [Name("CS10ExtFind2")]
    internal sealed class ExtFind2MarkerDefinition : MarkerFormatDefinition
    {
        /// <summary>
        /// Same layout as ExtFind1, but with a denser yellow fill at alpha 0x75 instead of 0x35, so
        /// this set of hits stands out more than the first.
        /// </summary>
        public ExtFind2MarkerDefinition()
        {
            try
            {
                ZOrder = 1;
                Fill = new SolidColorBrush(Color.FromArgb(0x75, 0xff, 0xff, 0x00)); //RGB alpha to A
                Fill.Freeze();

                Border = new Pen(new SolidColorBrush(Color.FromArgb(0x8F, 0x00, 0x00, 0x00)), 0.1);
                Border.Freeze();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }
    }

    /// <summary>
    /// Marker format
    /// </summary>
    [Export(typeof(EditorFormatDefinition))]
    [Name("CS10FindRefs")]
    internal sealed class FindRefsMarkerDefinition : MarkerFormatDefinition
    {
        /// <summary>
        /// Same thin dark outline as the find formats, with a translucent cyan fill at alpha 0x35.
        /// </summary>
        public FindRefsMarkerDefinition()
        {
            try
            {
                ZOrder = 1;
                Fill = new SolidColorBrush(Color.FromArgb(0x35, 0x00, 255, 255)); //RGB alpha to A
                Fill.Freeze();

                Border = new Pen(new SolidColorBrush(Color.FromArgb(0x8F, 0x00, 0x00, 0x00)), 0.1);
                Border.Freeze();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }
    }//FindRefsMarkerDefinition

    /// <summary>
    /// Marker format
    /// </summary>
    [Export(typeof(EditorFormatDefinition))]
    [Name("CS10CodeAnalyzer")]
    internal sealed class CodeAnalyzerMarkerDefinition : MarkerFormatDefinition
    {
        /// <summary>
        /// Defines only a border: a solid red pen 1.0 wide, drawn dashed with rounded caps. No Fill
        /// is set, so the marked text keeps its own background.
        /// </summary>
        public CodeAnalyzerMarkerDefinition()
        {
            try
            {
                ZOrder = 1;
                Border = new Pen(new SolidColorBrush(Color.FromRgb(0xff, 0, 0)), 1.0);
                // DashStyle and DashCap must be assigned before the Freeze call below, because a
                // frozen pen throws on any later change.
                Border.DashStyle = DashStyles.Dash;
                Border.DashCap = PenLineCap.Round;
                Border.Freeze();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }
    }//CodeAnalyzerMarkerDefinition

    /// <summary>
    /// Marker format
    /// </summary>
    [Export(typeof(EditorFormatDefinition))]
    [Name("CS10SpellingChecker")]
    internal sealed class SpellingCheckerMarkerDefinition : MarkerFormatDefinition
    {
        /// <summary>
        /// Green fill like ExtFind1, but with a darker green channel (0xAF) and a slightly higher
        /// alpha (0x45).
        /// </summary>
        public SpellingCheckerMarkerDefinition()
        {
            try
            {
                ZOrder = 1;
                Fill = new SolidColorBrush(Color.FromArgb(0x45, 0x00, 0xAF, 0x00)); //RGB alpha to A
                Fill.Freeze();

                Border = new Pen(new SolidColorBrush(Color.FromArgb(0x8F, 0x00, 0x00, 0x00)), 0.1);
                Border.Freeze();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }
    }

    /// <summary>
    /// Marker format
    /// </summary>
    [Export(typeof(EditorFormatDefinition))]
    [Name("CS10ReviewStrings")]
    internal sealed class ReviewStringsMarkerDefinition : MarkerFormatDefinition
    {
        /// <summary>
        /// Faintest fill of the file: blue at alpha 0x15, which is 21 of 255, or about 8 percent
        /// opacity.
        /// </summary>
        public ReviewStringsMarkerDefinition()
        {
            try
            {
                ZOrder = 1;
                Fill = new SolidColorBrush(Color.FromArgb(0x15, 0, 0, 0xff)); //RGB alpha to A
                Fill.Freeze();

                Border = new Pen(new SolidColorBrush(Color.FromArgb(0x8F, 0x00, 0x00, 0x00)), 0.1);
                Border.Freeze();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }
    }
}

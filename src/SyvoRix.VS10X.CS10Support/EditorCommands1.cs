/*
 * Registers three more named marker formats with the editor through MEF, for AutoText,
 * find-bookmark and super-copy-paste highlights. Tags built with the same name strings are drawn
 * with these visuals. Each constructor sets and freezes a brush and a pen, and logs any exception
 * through Xout.LogExc instead of letting the export fail.
 */
using System;
using System.ComponentModel.Composition;
using System.Windows.Media;
using SyvoRix.VS10X.Common;
using Microsoft.VisualStudio.Text;
using Microsoft.VisualStudio.Text.Classification;
using Microsoft.VisualStudio.Text.Tagging;
using Microsoft.VisualStudio.Utilities;

namespace SyvoRix.VS10X.CS10Support
{
    /// <summary>
    /// Marker format for AutoText
    /// </summary>
    [Export(typeof(EditorFormatDefinition))]
    [Name("CS10AutoText")]
    internal sealed class AutoTextMarkerDefinition : MarkerFormatDefinition
    {
        public AutoTextMarkerDefinition()
        {
            try
            {
                ZOrder = 1;
                // One grey colour at alpha 0x40 is used for both the fill and the border, so the
                // outline blends into the fill rather than framing it.
                var color = Color.FromArgb(0x40, 0x80, 0x80, 0x80);
                Fill = new SolidColorBrush(color);
                Fill.Freeze();

                Border = new Pen(new SolidColorBrush(color), 0.1);
                Border.Freeze();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }
    }

    /// <summary>
    /// Marker format for Find Bookmarks
    /// </summary>
    [Export(typeof(EditorFormatDefinition))]
    [Name("CS10FindBookmarks")]
    internal sealed class FindBookmarksMarkerDefinition : MarkerFormatDefinition
    {
        public FindBookmarksMarkerDefinition()
        {
            try
            {
                ZOrder = 1;
                // Translucent magenta fill at alpha 0x25, with the same thin dark outline the
                // other highlight formats use.
                Fill = new SolidColorBrush(Color.FromArgb(0x25, 0xff, 0, 0xff)); //RGB alpha to A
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
    [Name("CS10SuperCopyPaste")]
    internal sealed class SuperCopyPasteMarkerDefinition : MarkerFormatDefinition
    {
        public SuperCopyPasteMarkerDefinition()
        {
            try
            {
                ZOrder = 1;
                // Very faint red fill at alpha 0x15, which is about 8 percent opacity.
                Fill = new SolidColorBrush(Color.FromArgb(0x15, 0xff, 0x00, 0x00)); //RGB alpha to A
                Fill.Freeze();
                // The border width is 1, ten times the 0.1 outline of the other filled formats, so
                // these spans get a visible frame despite their faint fill.
                Border = new Pen(new SolidColorBrush(Color.FromArgb(0x8F, 0x00, 0x00, 0x00)), 1);
                Border.Freeze();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }
    }
}

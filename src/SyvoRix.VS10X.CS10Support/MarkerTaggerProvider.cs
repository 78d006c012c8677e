/*
 * An editor factory exported through MEF that gives views whose content type is text or projection
 * a MarkerTagger and declares TextMarkerTag as its tag type. A tagger is created only for the
 * view's own top-level buffer, so other buffers the view contains, such as in difference or
 * projection views, get no marker tagger.
 */
namespace SyvoRix.VS10X.CS10Support
{
	#region Using directives

	using System;
	using System.ComponentModel.Composition;

	using Microsoft.VisualStudio.Text;
	using Microsoft.VisualStudio.Text.Editor;
	using Microsoft.VisualStudio.Text.Tagging;
	using Microsoft.VisualStudio.Utilities;
	using SyvoRix.VS10X.Common;
	#endregion

	[Export(typeof(IViewTaggerProvider))]
	[ContentType("projection")]
	[ContentType("text")]
	[TagType(typeof(TextMarkerTag))]

	public class MarkerTaggerProvider : IViewTaggerProvider
	{
		ITagger<T> IViewTaggerProvider.CreateTagger<T>(ITextView textView, ITextBuffer buffer)
		{
			try
			{
				if (textView == null)
					return null;

				// Note: markers should only show up in the primary/ first buffer, not in any additional ones.
				// https://stackoverflow.com/questions/19333464/writing-tagger-to-work-in-diff-view-in-visual-studio
				if (textView.TextBuffer != buffer)
					return null;

				// ITagger is covariant, so the cast succeeds when T is TextMarkerTag or a base
				// type such as ITag and gives null otherwise, which is logged and returned.
				var tagger = new MarkerTagger(textView) as ITagger<T>;
				if (tagger == null)
				{
					Xout.LogInf("MarkerTaggerProvider.CreateTagger - tagger is null");
				}
				return tagger;
			}
			catch (Exception exc)
			{
				Xout.LogExc(exc);
				// Returning null tells the editor that this provider adds no tagger for the view.
				return null;
			}
		}
	}
}

/*
 * Attaches one menu-action object to each code view in the document role and lets that object show
 * a modal description box. MEF creates the listener from its export attributes, and the editor
 * calls it for each view it creates.
 */
using System;
using System.ComponentModel.Composition;
using System.Windows;

using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Utilities;

namespace SyvoRix.VS10X.SuperCopyPaste {
	////////////////////////////////////////////////////////////////////////////////

	/// <summary>
	/// Gives each code view its menu-action object under the key that SuperCopyPasteService
	/// reads.
	/// </summary>
	[Export(typeof(IWpfTextViewCreationListener))]
	[ContentType("code")]
	[TextViewRole(PredefinedTextViewRoles.Document)]
	internal sealed class SuperCopyPasteViewListener : IWpfTextViewCreationListener {
		public void TextViewCreated(IWpfTextView textView) {
			// The factory runs only when the key is absent, so a view keeps its first object; any
			// reader must use this exact key string.
			textView.Properties.GetOrCreateSingletonProperty<ISuperCopyPasteMenuActions>("SuperCopyPasteMenuActions481", () => new SuperCopyPasteMenuActions());
		}
	}

	////////////////////////////////////////////////////////////////////////////////

	internal sealed class SuperCopyPasteMenuActions : ISuperCopyPasteMenuActions {
		public void ShowInfo() {
			// The box is modal, so ShowInfo returns only after the user closes it.
			MessageBox.Show("VS10x Super Copy Paste: adds multiple copy and paste buffers to the editor, with on-paste buffers visualization.",
				"VS10x Super Copy Paste", MessageBoxButton.OK, MessageBoxImage.Information);
		}
	}
}

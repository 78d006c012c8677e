/*
 * Declares the service contract the package registers, through which a caller asks for info to be
 * shown for one editor view.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Controls;

using Microsoft.VisualStudio;
using Microsoft.VisualStudio.Text.Editor;

namespace SyvoRix.VS10X.SuperCopyPaste {
	////////////////////////////////////////////////////////////////////////////////

	[Guid("CAF13249-2F1F-4C21-A77C-5E4BAF5E9F62")]
	public interface ISuperCopyPasteService {
		/// <summary>
		/// The view's own property bag supplies the actions to run.
		/// </summary>
		void ShowInfo(IWpfTextView textView);
	}
}

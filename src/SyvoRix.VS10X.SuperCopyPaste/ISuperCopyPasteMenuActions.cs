/*
 * Declares the per-view action that SuperCopyPasteService finds and invokes.
 */
namespace SyvoRix.VS10X.SuperCopyPaste {
	////////////////////////////////////////////////////////////////////////////////

	public interface ISuperCopyPasteMenuActions {
		void ShowInfo();
	}
}

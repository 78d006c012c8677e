/*
 * Lists the message kinds DisplayMessage can show; only one exists.
 */
namespace SyvoRix.VS10X.Common
{
    public enum MessageKind
    {
        UndoIsOpen = 0
    }
}

/*
 * Per-view actions that show info or customization.
 */
namespace SyvoRix.VS10X.XComments
{
    public interface ICommentsExtenderMenuActions
    {
        void ShowInfo();
        void ShowCustomize();
    }
}

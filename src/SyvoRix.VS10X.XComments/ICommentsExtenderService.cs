/*
 * A service contract with a fixed COM GUID for showing info or customization on a given text view.
 */
namespace SyvoRix.VS10X.XComments
{
   using System.Runtime.InteropServices;
   using Microsoft.VisualStudio.Text.Editor;


   [Guid( "02DA45BB-C4B1-429B-BECD-076CD3F71F6A" )]
   public interface ICommentsExtenderService
   {
       void ShowInfo( IWpfTextView textView );

       void ShowCustomize( IWpfTextView textView );       
   }
}

namespace SyvoRix.VS10X.XComments
{
   using System.ComponentModel.Composition;
   using System.Windows;
   using Microsoft.VisualStudio.Text.Editor;
   using Microsoft.VisualStudio.Utilities;


   /// <summary>
   /// Gives each code view its menu-action object under the key that CommentsExtenderService
   /// reads.
   /// </summary>
   [Export(typeof(IWpfTextViewCreationListener))]
   [ContentType("code")]
   [TextViewRole(PredefinedTextViewRoles.Document)]
   internal sealed class CommentsExtenderViewListener : IWpfTextViewCreationListener
   {
       public void TextViewCreated( IWpfTextView textView )
       {
           textView.Properties.GetOrCreateSingletonProperty<ICommentsExtenderMenuActions>("CommentsExtenderMenuActions388", () => new CommentsExtenderMenuActions());
       }
   }


   internal sealed class CommentsExtenderMenuActions : ICommentsExtenderMenuActions
   {
       const string Caption = "VS10x Comments Extender";

       public void ShowInfo()
       {
           MessageBox.Show("VS10x Comments Extender: a simple way to highlight certain comments (C#, VB, C++, F#, HTML/ASP/XML/XAML).",
                           Caption, MessageBoxButton.OK, MessageBoxImage.Information);
       }

       /// <summary>
       /// The comment highlighting keeps no settings of its own here, so there is nothing to change.
       /// </summary>
       public void ShowCustomize()
       {
           MessageBox.Show("VS10x Comments Extender has no settings to customize.",
                           Caption, MessageBoxButton.OK, MessageBoxImage.Information);
       }
   }
}

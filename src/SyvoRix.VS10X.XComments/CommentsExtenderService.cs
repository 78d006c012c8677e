/*
 * Forwards "show info" and "customize" requests for a WPF text view to a menu-actions object
 * stored in that view's property collection. Both public methods look the object up through
 * _GetMenuActions and do nothing when none is found. Lookup and call failures are logged rather
 * than thrown, so callers see no exceptions.
 */
namespace SyvoRix.VS10X.XComments
{
   using SyvoRix.VS10X.Common;
   using Microsoft.VisualStudio.Text.Editor;
   using Microsoft.VisualStudio.Utilities;
   using System;

   
   public class CommentsExtenderService : ICommentsExtenderService
   {
       ICommentsExtenderMenuActions _GetMenuActions( IWpfTextView textView )
       {        // --- get CommentsExtenderMenuActions object for the text view
           ICommentsExtenderMenuActions menuActions = null;
           try
           {
               // The key has to match the one the menu-actions object was stored under on the
               // view. A missing key leaves menuActions null.
               textView.Properties.TryGetProperty("CommentsExtenderMenuActions388", out menuActions);
               if (menuActions == null)
                   Xout.LogInf("Cannot get menuActions object for Comments Extender");
           }
           catch(Exception exc)
           {
               Xout.LogExc("Exception while getting menuActions object for Comments Extender", exc);
           }

           // Null here means no object was found or the lookup threw, so callers must check for
           // it.
           return menuActions;
       }


       /// <exclude/>
       public void ShowInfo( IWpfTextView textView )
       {        // --- show info about the extension currently active in given textView
           try
           {
               ICommentsExtenderMenuActions menuActions = _GetMenuActions(textView);
               // Views without a registered menu-actions object are skipped quietly, because the
               // lookup has already logged them.
               if (menuActions != null)
                   menuActions.ShowInfo();
           }
           catch(Exception exc)
           {
               Xout.LogExc(exc);
           }
        }


       /// <exclude/>
       public void ShowCustomize( IWpfTextView textView )
       {        // --- customize the extension currently active in given textView
           try
           {
               ICommentsExtenderMenuActions menuActions = _GetMenuActions(textView);
               if (menuActions != null)
                   menuActions.ShowCustomize();
           }
           catch(Exception exc)
           {
               Xout.LogExc(exc);
           }
       }
    }
}

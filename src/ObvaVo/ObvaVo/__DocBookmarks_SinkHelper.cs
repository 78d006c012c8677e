/*
 * Receives COM calls for the nine DocBookmarks events and forwards each one to the delegate in its
 * field, ignoring the call when that delegate is null. The provider creates one instance per added
 * handler and sets a single delegate field on it, so each instance forwards only one event.
 * m_dwCookie holds that instance's Advise cookie for Unadvise.
 */
namespace ObvaVo;
using GridEX20;

using System;
using System.Runtime.InteropServices;
/// <summary>
/// SinkHelper class for DocBookmarks.
/// </summary>
[ClassInterface(ClassInterfaceType.None)]
[TypeLibType(TypeLibTypeFlags.FHidden)]
public sealed class  __DocBookmarks_SinkHelper : __DocBookmarks
{
   /// <summary>
   /// Zero until the provider stores the cookie returned by Advise.
   /// </summary>
   public  int m_dwCookie;

   public  __DocBookmarks_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;

   public  __DocBookmarks_FindNewAskedEventHandler m_FindNewAskedDelegate;

   public  __DocBookmarks_FindSelectInCodeEventHandler m_FindSelectInCodeDelegate;

   public  __DocBookmarks_NewFindBmkEventHandler m_NewFindBmkDelegate;

   public  __DocBookmarks_RefreshEventHandler m_RefreshDelegate;

   public  __DocBookmarks_CollapseAllEventHandler m_CollapseAllDelegate;

   public  __DocBookmarks_ExpandAllEventHandler m_ExpandAllDelegate;

   public  __DocBookmarks_HighlightEventHandler m_HighlightDelegate;

   public  __DocBookmarks_ClearAllEventHandler m_ClearAllDelegate;

   public  void FindMenuPopupAsked(ref jgexHitTestConstants HitType, ref Boolean Cancel, ref Int32 MenuItemId, ref Boolean BookmarkIsInCurrentDoc, ref String DocFileName)
   {
      if(m_FindMenuPopupAskedDelegate != null)
      {
         // By-ref arguments let a handler change Cancel, MenuItemId and the other values, and
         // those changes reach the COM caller when the call returns.
         m_FindMenuPopupAskedDelegate(ref HitType, ref Cancel, ref MenuItemId, ref BookmarkIsInCurrentDoc, ref DocFileName);
      }
   }

   public  void FindNewAsked()
   {
      if(m_FindNewAskedDelegate != null)
      {
         m_FindNewAskedDelegate();
      }
   }

   public  void FindSelectInCode(ref Object bookmark)
   {
      if(m_FindSelectInCodeDelegate != null)
      {
         // The bookmark is passed by ref as Object, so a handler may replace the reference that
         // goes back to the caller.
         m_FindSelectInCodeDelegate(ref bookmark);
      }
   }

   public  void NewFindBmk()
   {
      if(m_NewFindBmkDelegate != null)
      {
         m_NewFindBmkDelegate();
      }
   }

   public  void Refresh()
   {
      if(m_RefreshDelegate != null)
      {
         m_RefreshDelegate();
      }
   }

   public  void CollapseAll()
   {
      if(m_CollapseAllDelegate != null)
      {
         m_CollapseAllDelegate();
      }
   }

   public  void ExpandAll()
   {
      if(m_ExpandAllDelegate != null)
      {
         m_ExpandAllDelegate();
      }
   }

   public  void Highlight(ref Boolean HighlightState)
   {
      if(m_HighlightDelegate != null)
      {
         // HighlightState is passed by ref, so a value the handler assigns is returned to the
         // caller.
         m_HighlightDelegate(ref HighlightState);
      }
   }

   public  void ClearAll()
   {
      if(m_ClearAllDelegate != null)
      {
         m_ClearAllDelegate();
      }
   }

   /// <summary>
   /// Internal, so only code in this assembly, such as the provider, creates sinks; every delegate
   /// starts null and the cookie starts at zero.
   /// </summary>
   internal __DocBookmarks_SinkHelper()
   {
      m_dwCookie = 0;
      m_FindMenuPopupAskedDelegate = null;
      m_FindNewAskedDelegate = null;
      m_FindSelectInCodeDelegate = null;
      m_NewFindBmkDelegate = null;
      m_RefreshDelegate = null;
      m_CollapseAllDelegate = null;
      m_ExpandAllDelegate = null;
      m_HighlightDelegate = null;
      m_ClearAllDelegate = null;
   }
}

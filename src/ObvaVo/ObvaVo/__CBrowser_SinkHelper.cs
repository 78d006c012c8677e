/*
 * Receives COM event calls from a CBrowser source and forwards each one to the delegate held in
 * its field, skipping the call when that delegate is null. The provider sets one delegate per
 * instance and keeps the Advise cookie in m_dwCookie for Unadvise.
 */
namespace ObvaVo;
using GridEX20;

using System;
using System.Runtime.InteropServices;
/// <summary>
/// SinkHelper class for CBrowser.
/// </summary>
[ClassInterface(ClassInterfaceType.None)]
[TypeLibType(TypeLibTypeFlags.FHidden)]
public sealed class  __CBrowser_SinkHelper : __CBrowser
{
   public  int m_dwCookie;

   public  __CBrowser_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;

   public  __CBrowser_SelectInCodeEventHandler m_SelectInCodeDelegate;

   public  void FindMenuPopupAsked(ref jgexHitTestConstants HitType, ref Boolean ShowForBookmark, ref Boolean BookmarkInCurrentDoc, ref Int32 MenuItemId, ref Boolean Cancel, ref Boolean BookmarkEditable, ref String DocFileName)
   {
      if(m_FindMenuPopupAskedDelegate != null)
      {
         // Arguments pass by ref, so values a handler assigns, such as Cancel or MenuItemId, flow
         // back to the COM caller.
         m_FindMenuPopupAskedDelegate(ref HitType, ref ShowForBookmark, ref BookmarkInCurrentDoc, ref MenuItemId, ref Cancel, ref BookmarkEditable, ref DocFileName);
      }
   }

   public  void SelectInCode(Int32 lineNumber)
   {
      if(m_SelectInCodeDelegate != null)
      {
         m_SelectInCodeDelegate(lineNumber);
      }
   }

   internal __CBrowser_SinkHelper()
   {
      m_dwCookie = 0;
      m_FindMenuPopupAskedDelegate = null;
      m_SelectInCodeDelegate = null;
   }
}

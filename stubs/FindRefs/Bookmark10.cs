// Stand-in for CodeSMART 10's bookmark inserter (SynoLia.CBookmarkClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `New SynoLia.CBookmark` in 049's CbrBookmarks. It hands each call on to the 2K5
// edition's stand-in (Bookmark2K5.cs), which does the same work on the same IDE.
using System.Runtime.InteropServices;

namespace FindRefsStandIn
{
    [Guid("C1EE5F49-BF24-4701-B36F-52D96CAB0A8B"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CBookmark10 : SynoLia.CBookmark
    {
        private readonly CBookmark2K5 bookmark = new CBookmark2K5();

        public void Init(ref EnvDTE80.DTE2 DTEObject, ref EnvDTE.AddIn AddInObject, ref DraraRen.CAppSettings AppSettingsObject)
        {
            EnvDTE.DTE dte = (EnvDTE.DTE)DTEObject;
            CyvaTor.CAppSettings settings = null;
            bookmark.Init(ref dte, ref AddInObject, ref settings);
        }

        public void InsertBookmark() => bookmark.InsertBookmark();

        public void InsertCSBookmarks(bool FromCodeWindow) => bookmark.InsertCSBookmarks(FromCodeWindow);

        public void RemoveCSBookmarks(bool FromCodeWindow) => bookmark.RemoveCSBookmarks(FromCodeWindow);
    }
}

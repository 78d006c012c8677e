// Stand-in for CodeSMART 2008's (VS 2003) bookmark inserter (DalroTo.CBookmarkClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `New DalroTo.CBookmark` in 016's CbrBookmarks. It hands each call on to the 2K5
// edition's stand-in (Bookmark2K5.cs), which does the same work on the same IDE.
using System.Runtime.InteropServices;

namespace FindRefsStandIn
{
    [Guid("D04174B7-A62A-4F55-A708-CC810FC26BD1"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CBookmark2K3 : DalroTo.CBookmark
    {
        private readonly CBookmark2K5 bookmark = new CBookmark2K5();

        public void Init(ref EnvDTE.DTE DTEObject, ref EnvDTE.AddIn AddInObject, ref SolvaRen.CAppSettings AppSettingsObject)
        {
            CyvaTor.CAppSettings settings = null;
            bookmark.Init(ref DTEObject, ref AddInObject, ref settings);
        }

        public void InsertBookmark() => bookmark.InsertBookmark();

        public void InsertCSBookmarks(bool FromCodeWindow) => bookmark.InsertCSBookmarks(FromCodeWindow);

        public void RemoveCSBookmarks(bool FromCodeWindow) => bookmark.RemoveCSBookmarks(FromCodeWindow);
    }
}

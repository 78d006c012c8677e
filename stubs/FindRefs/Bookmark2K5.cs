// Stand-in for the 2K5 edition's bookmark inserter (ObvaVo.CBookmarkClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `New CBookmark` in 022's CbrBookmarks. InsertBookmark puts a bookmark comment
// (' BOOKMARK in VB, // BOOKMARK in C#), indented as the caret's line, on a new line above it: the comment that
// Find Bookmarks lists. The control statement bookmarks' markers aren't known: InsertCSBookmarks and
// RemoveCSBookmarks throw NotImplementedException.
using System;
using System.Runtime.InteropServices;
using EnvDTE;

namespace FindRefsStandIn
{
    [Guid("067DF6BC-3A73-4B96-B534-5951D7C7C8D5"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CBookmark2K5 : ObvaVo.CBookmark
    {
        private DTE dte;

        public void Init(ref DTE DTEObject, ref AddIn AddInObject, ref CyvaTor.CAppSettings AppSettingsObject)
        {
            dte = DTEObject;
        }

        public void InsertBookmark()
        {
            var document = (TextDocument)dte.ActiveDocument.Object("TextDocument");
            int line = document.Selection.ActivePoint.Line;
            var start = document.CreateEditPoint(null);
            start.MoveToLineAndOffset(line, 1);
            string text = start.GetLines(line, line + 1);
            string indent = text.Substring(0, text.Length - text.TrimStart().Length);
            start.Insert(indent + (dte.ActiveDocument.Language == "CSharp" ? "// " : "' ") + "BOOKMARK\r\n");
        }

        public void InsertCSBookmarks(bool FromCodeWindow) => throw new NotImplementedException();

        public void RemoveCSBookmarks(bool FromCodeWindow) => throw new NotImplementedException();
    }
}

// Stand-in for the tab images of the 2K5 tiny-tools COM component (AxCsTinyToolsNet2K5.CTabImagesClass), which can't
// be had; ComStandIns (stubs/ole32) creates it for `New CTabImages` in 026's SetWindowTabPicture. The product's tab
// artwork isn't in the repository: every tab picture is one plain 16x16 bitmap.
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using AxCsTinyToolsNet2K5;

namespace TinyTools2K5StandIn
{
    [Guid("BAE27790-0513-4343-9B0F-DF4849DBD698"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CTabImages : AxCsTinyToolsNet2K5.CTabImages
    {
        public stdole.StdPicture GetTabImage(ETabPicture Picture)
        {
            return new TabPicture();
        }
    }

    /// <summary>A picture (stdole's IPictureDisp) of a plain 16x16 bitmap.</summary>
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class TabPicture : stdole.StdPicture
    {
        private const int PICTYPE_BITMAP = 1, HIMETRIC_PER_PIXEL = 26;
        private readonly Bitmap bitmap = new Bitmap(16, 16);

        public int Handle => unchecked((int)bitmap.GetHbitmap().ToInt64());
        public int hPal { get; set; }
        public short Type => PICTYPE_BITMAP;
        public int Width => bitmap.Width * HIMETRIC_PER_PIXEL;
        public int Height => bitmap.Height * HIMETRIC_PER_PIXEL;
        public void Render(int hdc, int x, int y, int cx, int cy, int xSrc, int ySrc, int cxSrc, int cySrc, IntPtr prcWBounds) => throw new NotImplementedException();
    }
}

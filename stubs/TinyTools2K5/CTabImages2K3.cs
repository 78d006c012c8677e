// Stand-in for the tab images of the VS 2003 tiny-tools COM component (AxCsTinyToolsNet2K3.CTabImagesClass, declared
// in 017), which can't be had; ComStandIns (stubs/ole32) creates it for `New CTabImages` in 017's SetWindowTabPicture.
// As the 2K5 one (CTabImages.cs): every tab picture is one plain 16x16 bitmap.
using System.Runtime.InteropServices;
using AxCsTinyToolsNet2K3;

namespace TinyTools2K5StandIn
{
    [Guid("9A6C2E47-1F85-4B3D-B0E9-5D7A4C816F32"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CTabImages2K3 : AxCsTinyToolsNet2K3.CTabImages
    {
        public stdole.StdPicture GetTabImage(ETabPicture Picture)
        {
            return new TabPicture();
        }
    }
}

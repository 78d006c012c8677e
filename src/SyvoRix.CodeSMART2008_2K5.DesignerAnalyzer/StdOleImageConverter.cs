/*
 * Derives from AxHost only to reach its protected static converters between System.Drawing images
 * and OLE picture objects. The code here uses only its static methods, and the base constructor
 * receives a null class id.
 */
using System.Windows.Forms;
using stdole;


namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    internal class StdOleImageConverter : AxHost
    {
        public StdOleImageConverter()
            : base(null)
        {
        }
        public static IPictureDisp ImageToIPicture(System.Drawing.Image image)
        {
            return (IPictureDisp)AxHost.GetIPictureDispFromPicture(image);
        }
        public static System.Drawing.Image IPictureToImage(StdPicture picture)
        {
            return AxHost.GetPictureFromIPicture(picture);
        }
    }
}

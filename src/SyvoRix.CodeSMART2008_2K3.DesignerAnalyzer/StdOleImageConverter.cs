using System.Windows.Forms;
using stdole;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// Subclass the AxHost class that will allow access to the AxHost conversion 
	/// methods used to go between an IPicture and an Image.
	/// </summary>
	internal class StdOleImageConverter : AxHost
	{

		/// <summary>
		///  Constructor needed because AxHost requires a clsid. We
		///  don't need the constructor to be visible to anything else
		///  since it serves no purpose in the outside world.
		/// </summary>
		public StdOleImageConverter() : base(null) {}

		/// <summary>
		///  This static method is togetter the ability to convert from a 
		///  Image to an IPictureDisp object so that a .NET Image can be
		///  handed to COM code that expects an OLE picture.
		/// </summary>
		/// <param name="image">a image to convert to a IPerDisp OLE object</param>
		/// <returns>the IPictureDisp object</returns>
		public static IPictureDisp ImageToIPicture(System.Drawing.Image  image)
		{
			// The work here is done by the protected static GetIPictureDispFromPicture method
			// of AxHost. The caveat is that you can't explicitly create the AxHost class 
			// from outside itself to call the method. So the class uses an inheritence of
			// AxHost and exposes the static methods that AxHost has to mortals.
			return (IPictureDisp) GetIPictureDispFromPicture(image);
		}

		/// <summary>
		/// This static method is togetter the ability to convert from a 
		/// IPictureDisp object to a Image.
		/// </summary>
		/// <param name="picture">An generic oject that represent a image.</param>
		/// <returns>the Image class</returns>
		public static System.Drawing.Image IPictureToImage(StdPicture  picture)
		{
			// This is the inverse of ImageToIPicture. The inherited protected static helper does
			// the work, so no instance is created.
			return GetPictureFromIPicture(picture);
		}
	}
}

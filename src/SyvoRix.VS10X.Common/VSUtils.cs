/*
 * Helpers for editor colour and host-version questions, each reaching Visual Studio through a
 * DteAdapter. The dark-theme test first reads the theme identifier from the per-user registry. If
 * that value is not one of the known identifiers, it averages the Plain Text background colour
 * from the font and colour store. Failures on either path end in a "not dark" answer rather than
 * an exception.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Media;

using Microsoft.VisualStudio;
using Microsoft.VisualStudio.Editor;
using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.Text;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.Win32;

namespace SyvoRix.VS10X.Common
{
    public class VSUtils
    {
        /// <summary>
        /// Returns false for a null buffer or for any exception while building the adapter or
        /// testing it.
        /// </summary>
        public static bool IsDarkTheme(ITextBuffer textBuffer)
        {
            if (textBuffer == null)
            {
                return false;
            }

            DteAdapter dteAdapter = null;
            try
            {
                dteAdapter = new DteAdapter(textBuffer);
                if (dteAdapter == null)
                {
                    return false;
                }

                return IsDarkTheme(dteAdapter);
            }
            catch
            {
                return false;
            }
        }
        public static bool IsDarkTheme(DteAdapter dteAdapter)
        {
            if (dteAdapter == null)
            {
                return false;
            }

            // Theme identifiers compared with the registry value; any other value, including the
            // empty string left after a failure, goes to the colour test.
            const string defaultBlueThemeGUID = "de3dbbcd-f642-433c-8353-8f1df4370aba";
            const string defaultLightThemeGUID = "a4d6a176-b948-4b29-8c66-53c97a1ed7d0";
            const string defaultDarkThemeGUID = "1ded0138-47ce-435e-84ef-9ec1f439b749";

            string theme = String.Empty;
            try
            {
                // Reads CurrentTheme from the General key under the host's registry root; a
                // missing key or any exception leaves theme empty.
                RegistryKey root = Registry.CurrentUser.OpenSubKey(dteAdapter.DTE2.RegistryRoot + @"\General", false);
                if (root != null)
                {
                    theme = root.GetValue("CurrentTheme", String.Empty).ToString();
                }
            }
            catch
            {
                ;
            }

            switch (theme)
            {
                case defaultBlueThemeGUID:
                    {
                        return false;
                    }

                case defaultLightThemeGUID:
                    {
                        return false;
                    }

                case defaultDarkThemeGUID:
                    {
                        return true;
                    }

                default:
                    {
                        System.Drawing.Color background = GetPlainTextBkgColor(dteAdapter);
                        // Transparent is what GetPlainTextBkgColor returns on failure, so an
                        // unknown colour counts as not dark.
                        if (background == System.Drawing.Color.Transparent)
                        {
                            return false;
                        }
                        else
                        {
                            // Integer mean of the three channels: (30, 30, 30) gives 30, below
                            // 100, so dark; (128, 128, 128) gives 128, so not dark.
                            int averageRgb = (background.R + background.G + background.B) / 3;
                            return averageRgb < 100;
                        }
                    }
            }
        }

        /// <summary>
        /// Opens the text editor font category with the no-auto-colours, load-defaults and
        /// read-only flags, then reads the "Plain Text" item. Its background is converted from an
        /// OLE COLORREF. Returns Transparent if the service is missing or anything throws.
        /// </summary>
        public static System.Drawing.Color GetPlainTextBkgColor(DteAdapter dteAdapter)
        {
            System.Drawing.Color oleNone = System.Drawing.Color.Transparent;
            IVsFontAndColorStorage fontAndColorStorage;
            try
            {
                fontAndColorStorage = (IVsFontAndColorStorage)dteAdapter.ServiceProvider.GetService(typeof(SVsFontAndColorStorage));
            }
            catch
            {
                Xout.LogInf("Could not get IVsFontAndColorStorage service");
                return oleNone;
            }

            try
            {
                System.Drawing.Color background = oleNone;
                Guid category = DefGuidList.guidTextEditorFontCategory;
                if (fontAndColorStorage.OpenCategory(ref category,
                                    (uint)(__FCSTORAGEFLAGS.FCSF_NOAUTOCOLORS | __FCSTORAGEFLAGS.FCSF_LOADDEFAULTS |
                                           __FCSTORAGEFLAGS.FCSF_READONLY)) == VSConstants.S_OK)
                {
                    ColorableItemInfo[] colorInfo = new ColorableItemInfo[1];
                    if (fontAndColorStorage.GetItem("Plain Text", colorInfo) == VSConstants.S_OK)
                    {
                        background = System.Drawing.ColorTranslator.FromOle((int)(colorInfo[0].crBackground));
                        fontAndColorStorage.CloseCategory();
                    }
                }

                return background;
            }
            catch (Exception e)
            {
                Xout.LogExc(e);
                return oleNone;
            }
        }

        /// <summary>
        /// Lightens or darkens given color (without affecting alpha channel)
        /// </summary>
        /// <para>Correction factor is a value in -1.0 - 1.0 range. If negative given color is darkened, else it is lightened</para>
        public static Color ChangeColorBrightness(Color color, float correctionFactor)
        {
            float red = color.R;
            float green = color.G;
            float blue = color.B;

            // A negative factor scales toward black: -0.25 becomes a multiplier of 0.75, so a
            // channel of 200 becomes 150.
            if (correctionFactor < 0)
            {
                correctionFactor = 1 + correctionFactor;
                red *= correctionFactor;
                green *= correctionFactor;
                blue *= correctionFactor;
            }
            else
            {
                // A positive factor moves each channel that fraction of the way to 255: with 0.5,
                // a channel of 100 becomes 177.5.
                red = (255 - red) * correctionFactor + red;
                green = (255 - green) * correctionFactor + green;
                blue = (255 - blue) * correctionFactor + blue;
            }

            // The byte casts drop fractions, so 177.5 becomes 177; alpha is copied unchanged.
            return Color.FromArgb(color.A, (byte)red, (byte)green, (byte)blue);
        }

        /// <summary>
        /// Takes the major version from the text before the first dot of DTE2.Version, so "10.0"
        /// gives true and "11.0" gives false. If the version cannot be read or has no dot, ver
        /// stays 10 and the result is true.
        /// </summary>
        public static bool IsVS10(ITextView textView)
        {
            DteAdapter dteAdapter = new DteAdapter(textView.TextBuffer);
            var dte2 = dteAdapter.DTE2;

            int ver = 10;
            try
            {
                int idx = dte2.Version.IndexOf(".", StringComparison.Ordinal);
                if (idx > -1)
                {
                    ver = Convert.ToInt32(dte2.Version.Substring(0, idx));
                }
            }
            catch
            {
                ;
            }

            return ver == 10;
        }
    }
}

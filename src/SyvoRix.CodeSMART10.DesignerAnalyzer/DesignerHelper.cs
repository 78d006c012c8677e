using System;
using EnvDTE;
using System.ComponentModel.Design;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
    class DesignerHelper
    {
        /// <summary>
        /// The designer host behind a designer window, or null for any other window (or none).
        /// </summary>
        public static IDesignerHost GetDesignerHost(Window wndX)
        {
            try
            {
                return wndX.Object as IDesignerHost;
            }
            catch
            {
                return null;
            }
        }
    }
}

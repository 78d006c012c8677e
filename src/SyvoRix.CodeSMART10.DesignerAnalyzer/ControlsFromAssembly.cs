/*
 * Lists the public, non-abstract Windows Forms control types of one loaded assembly and answers
 * COM queries about them: their toolbox images, browsable properties and where the assembly came
 * from. Init or InitFileName must run first, because they set the assembly, its name, the
 * type-name list and the count that the other members read. The list holds full type names, and
 * callers reach an entry by its zero-based index. Images are turned into OLE pictures through
 * StdOleImageConverter, so COM clients can show them.
 */
using System;
using System.IO;
using System.Reflection;
using System.Drawing;
using System.ComponentModel;
using stdole;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
    [Guid("9911FC4A-52BD-4bee-B776-37EB249DF3D4"), ComVisible(true)]
    public class ControlsFromAssembly
    {
        /// <summary>
        /// Set by Init or InitFileName, and used by GetAssembly and GetAssemblyName to name the
        /// assembly again.
        /// </summary>
        private AssemblyName m_assemblyName;
        private Assembly m_assembly;
        private int m_count;
        /// <summary>
        /// Full names of the qualifying control types, in the order GetTypes returned them. The
        /// list is empty until an Init method succeeds.
        /// </summary>
        List<string> m_controlTypes = new List<string>();

        public ControlsFromAssembly()
        {
        }

        /// <summary>
        /// Loads by display name, for example "Name, Version=..., Culture=..., PublicKeyToken=...".
        /// If Assembly.Load throws, the exception goes to the caller and the fields keep their old
        /// values, apart from m_assemblyName, which is already replaced.
        /// </summary>
        public void Init(string assemblyFullName)
        {

            AssemblyName TempAssemblyName = new AssemblyName(assemblyFullName);
            this.m_assemblyName = TempAssemblyName;
            Assembly assembly = Assembly.Load(TempAssemblyName);
            if (assembly != null)
            {
                this.m_assembly = assembly;
                this.m_controlTypes = this.ObtainAllComponents();
                this.m_count = this.m_controlTypes.Count;
            }

        }

        /// <summary>
        /// Reads the identity from the file with AssemblyName.GetAssemblyName, then loads by that
        /// identity rather than by path.
        /// </summary>
        public void InitFileName(string assemblyFileName)
        {

            AssemblyName TempAssemblyName = new AssemblyName();
            TempAssemblyName = AssemblyName.GetAssemblyName(assemblyFileName);
            this.m_assemblyName = TempAssemblyName;
            Assembly assembly = Assembly.Load(TempAssemblyName);
            if (assembly != null)
            {
                this.m_assembly = assembly;
                this.m_controlTypes = this.ObtainAllComponents();
                this.m_count = this.m_controlTypes.Count;
            }

        }

        public Assembly GetAssembly()
        {
            // Loads again from the stored name instead of returning m_assembly.
            return Assembly.Load(this.m_assemblyName);
        }

        private List<string> ObtainAllComponents()
        {
            List<string> temp = new List<string>();
            foreach (Type type in this.m_assembly.GetTypes())
            {
                try
                {
                    // A type qualifies only when it is public, concrete, and derives directly or
                    // indirectly from Control. Control itself is left out. The try lets a type
                    // that throws during these checks be skipped while the loop goes on.
                    if (type.IsPublic && !type.IsAbstract && (type.IsSubclassOf(typeof(System.Windows.Forms.Control))))
                    {
                        temp.Add(type.FullName);
                    }
                }
                catch
                {
                }
            }
            return temp;
        }

        public StdPicture FromStream(Stream stream)
        {
            // Copying into a new Bitmap gives a bitmap that MakeTransparent can change, whatever
            // image type the stream decodes to.
            Bitmap bmp = new Bitmap(Image.FromStream(stream));
            bmp.MakeTransparent();
            return (StdPicture)StdOleImageConverter.ImageToIPicture(bmp);
        }

        public StdPicture ImageControl(string controlName, bool large)
        {                                                
            try
            {
                // If the name is not found, ControlType is null. Any exception here, from lookup
                // or conversion, makes the method return null.
                Type ControlType = m_assembly.GetType(controlName);
                ToolboxBitmapAttribute attr = new ToolboxBitmapAttribute(ControlType);
                // The large flag chooses the large or the small toolbox image for the type.
                return (StdPicture)StdOleImageConverter.ImageToIPicture(attr.GetImage(ControlType, large));
            }
            catch
            {
            }
            return null;
        }

        public string GetControlTypeName(int index)
        {
            // The index must be from 0 to GetTypesNumber - 1. Otherwise List throws
            // ArgumentOutOfRangeException.
            return this.m_controlTypes[index];
        }

        public string GetAssemblyFullName()
        {
            return this.m_assembly.FullName;
        }

        public string GetAssemblyPath()
        {
            // Assemblies from the GAC are reported with a fixed label instead of their file
            // location.
            if (this.m_assembly.GlobalAssemblyCache)
            {
                return "Global Assembly Cache";
            }
            return this.m_assembly.Location;
        }
        
        public string GetAssemblyName
        {
            get
            {
                // Only the simple name, without version, culture or key token.
                return this.m_assemblyName.Name;
            }
        }

        public int GetTypesNumber
        {
            get
            {
                return this.m_count;
            }
        }

        public bool TypeHasThisProperty(string sType, string sPropertyName)
        {
            try
            {
                Type instType = this.m_assembly.GetType(sType);
                if (instType!=null)
                {
                    PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(instType);
                    if (properties != null)
                    {
                        // The search is case-sensitive (ignoreCase is false). The result is true
                        // only when the type exists, the property is found and it is browsable.
                        // Every other outcome, including an exception, gives false.
                        PropertyDescriptor a = properties.Find(sPropertyName, false);
                        if (a != null)
                        {
                            if (a.IsBrowsable)
                                return true;
                            return false;
                        }
                        return false;
                    }
                    return false;
                }
                return false;

            }
            catch
            {
                return false;
            }

        }

    }

    /// <summary>
    /// Derives from AxHost only to reach its protected static picture-conversion helpers, which are
    /// not reachable from outside a derived class.
    /// </summary>
    internal class StdOleImageConverter : System.Windows.Forms.AxHost
    {

        public StdOleImageConverter() : base(null)
        {
        }

        public static stdole.IPictureDisp ImageToIPicture(Image image)
        {
            return (stdole.IPictureDisp)GetIPictureDispFromPicture(image);
        }

        public static Image IPictureToImage(stdole.StdPicture picture)
        {
            return GetPictureFromIPicture(picture);
        }
    }

}

using System;
using EnvDTE;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	class DesignerHelper
	{
		/// <summary>
		/// Recognises a host by comparing the lower-cased ToString of the window's Object with two
		/// type names. Anything else, or any exception such as one from a null window, gives null.
		/// </summary>
		public static IDesignerHost GetDesignerHost(Window wndX)
		{
			IDesignerHost desHost = null;
			try
			{
                object oObject = wndX.Object;
                string objectname = oObject.ToString().ToLower();

				if (objectname.Equals("microsoft.visualstudio.designer.host.designerhost")  
                || objectname.Equals("system.componentmodel.design.designerhost") ) 
				{
					desHost = (IDesignerHost)oObject;
				}
			}

			catch
			{
                desHost = null;
			}
			return desHost;
		}
		/// <summary> 
		/// This returns the value of a requested property for a selected Component.
		/// If the property did not exist, or it was not possible to retrieve it, this returns NULL.
        /// </summary>
		public static System.Object GetPropertyValue(IComponent compX, string sPropName)
		{
			// Find ignores case. A missing property makes Find return null and the call throw, so
			// a null result can mean missing, unreadable or a real null value.
			try
			{
				//Use a property Name to Find and Get the value
				return TypeDescriptor.GetProperties(compX).Find(sPropName, true).GetValue(compX);
			}
			catch 
			{
				return null;
			}
		}

		/// <summary> 
		/// This sets the value of a requested property for a selected Component.
		/// If the property did not exist, or it was not possible to set it, this returns false.
		/// </summary>
		public static bool SetPropertyValue(IComponent compX, string sPropName, object oValue)
		{
			// The value is not converted. A type mismatch or any other failure gives false.
			try
			{
				//Use a property Name to Find and Set the value
                TypeDescriptor.GetProperties(compX).Find(sPropName, true).SetValue(compX, oValue);
                return true;
			}
            catch
			{
				return false;
			}
		}
	}
}

/*
 * Loads a .NET assembly by display name or file path, collects the names of its public,
 * non-abstract Component subclasses, and exposes them to COM clients by count and index. Init or
 * InitFileName must run first, because every other member reads the assembly or name that they
 * store. Toolbox bitmaps are returned as OLE pictures through StdOleImageConverter.
 */
using System;
using System.IO;
using System.ComponentModel;
using System.Reflection;
using System.Resources;
using System.Collections;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using stdole;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// Clase to get properties from the component parator.
	/// </summary>
	[GuidAttribute("80A0C1C5-7345-4EDA-B62B-02DB7F3FB75B"), 
	ComVisible(true)]
	public class ControlsFromAssembly
	{
public ControlsFromAssembly()
{
}

private AssemblyName m_assemblyName=null;
private Assembly m_assembly=null;
private ArrayList m_controlTypes = new ArrayList();
/// <summary>
/// Cached size of m_controlTypes, refreshed after each successful load; GetTypesNumber returns it.
/// </summary>
private int m_count=0;

public void Init(string assemblyFullName)
{
	Assembly a=Assembly.Load(assemblyFullName);
	m_assemblyName=a.GetName();

	if(a!=null)
	{
		m_assembly=a;
		m_controlTypes=ObtainAllComponents();
		m_count=m_controlTypes.Count;
	}
}

public void InitFileName(string assemblyFileName)
{
	AssemblyName myassemName=new AssemblyName();
	// Reads the identity from the file's manifest, then loads by that identity rather than from
	// the path itself.
	AssemblyName name=AssemblyName.GetAssemblyName(assemblyFileName);
	myassemName=name;
	m_assemblyName=name;

	Assembly a=Assembly.Load(name);

	if(a!=null)
	{
		m_assembly=a;
		m_controlTypes=ObtainAllComponents();
		m_count=m_controlTypes.Count;
	}
		}

public Assembly GetAssembly()
{
	// Loads again from the stored name on every call instead of returning m_assembly.
	return Assembly.Load(m_assemblyName);
}

public StdPicture FromStream(Stream stream)
{
	System.Drawing.Image image=System.Drawing.Image.FromStream(stream);
	System.Drawing.Bitmap bmp=new System.Drawing.Bitmap(image);
	// Makes the bitmap's default transparent color transparent before the OLE conversion.
	bmp.MakeTransparent();
	
	return (StdPicture)StdOleImageConverter.ImageToIPicture(bmp);
}

private ArrayList ObtainAllComponents()
{
	ArrayList list=new ArrayList();
	
	foreach( Type t in m_assembly.GetTypes())
	{
		// The empty catch skips any type that throws while it is inspected, so one bad type does
		// not stop the scan.
		try
		{			
			if(t.IsPublic && !t.IsAbstract && t.IsSubclassOf(typeof(Component)))
			{
				// Stored as the full type name, the form that ImageControl and TypeHasThisProperty
				// pass to Assembly.GetType.
				list.Add(t.ToString());
			}		
				 
		}
		catch{;}
	}
			 
	return list;
}

public StdPicture ImageControl(string controlName, bool large)
{
	// Any failure, such as an unknown type name, yields null rather than an exception.
	try
	{
		Type clase = m_assembly.GetType(controlName);
	    
		ToolboxBitmapAttribute   attribute = new ToolboxBitmapAttribute (clase);
		Image image=attribute.GetImage(clase,large);
	 
		return (StdPicture)StdOleImageConverter.ImageToIPicture(image);
	}
	catch{}
	return null;
}

public string GetControlTypeName(int index)
{
	return (string)m_controlTypes[index];
}

public string GetAssemblyFullName()
{
	return m_assembly.FullName;
}

public string GetAssemblyPath()
{
	// GAC assemblies report a fixed label instead of their file location.
	if(m_assembly.GlobalAssemblyCache==true)
	{
		return "Global Assembly Cache";
	}
	else
	{
		return m_assembly.Location;
	}
}

public string GetAssemblyName
{
	get
	{
		return m_assemblyName.Name;
	}
}

public int GetTypesNumber
{	get
	{
		return m_count;
	}
}

public bool TypeHasThisProperty(string sType, string sPropertyName)
{
	try
	{
		Type type=m_assembly.GetType(sType);

		if(type!=null)
		{
			PropertyDescriptorCollection properties = TypeDescriptor.GetProperties(type);

			if(properties!=null)
			{
				// The lookup is case-sensitive, and a property counts only if it exists and is
				// browsable; every other path, including exceptions, returns false.
				PropertyDescriptor member=properties.Find(sPropertyName,false);

				if(member!=null)
				{
					if(member.IsBrowsable)
						return true;
					else
						return false;
				}
				else
					return false;
			}
			else
				return false;
		}
		else
			return false;
	}
	catch
	{
		return false;
	}
}


	}
}

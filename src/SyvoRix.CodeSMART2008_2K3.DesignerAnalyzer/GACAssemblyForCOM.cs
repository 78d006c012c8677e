/*
 * Builds, during construction, a list of AssemblyName entries for every assembly the Global
 * Assembly Cache enumerator yields, and lets COM clients read names or load assemblies by index or
 * full name. Each entry is rebuilt from the cache record's name, version, culture and public key
 * token. Records that fail to convert are skipped, and AddAssemblyToList appends further
 * assemblies loaded from a file path.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.InteropServices;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	/// <summary>
	/// Lists the assemblies of the Global Assembly Cache for COM clients.
	/// </summary>

	[ComVisible(true)]
	[Guid("B2EF5B99-CD0C-4FB0-B9C4-C9545FF5FEBD")]
	public class GACAssemblyForCOM
	{
public GACAssemblyForCOM()
{
	m_enum=AssemblyCache.CreateGACEnum();
	LoadAssembliesInList();
}

public int GetAssembliesNumber
{
	get
	{
		return m_assemblyNamesList.Count;
	}
}

public string GetAnAssemblyName(int index)
{
	return ((AssemblyName)m_assemblyNamesList[index]).FullName;
}

public string GetAssemblyName(int index)
{
	return ((AssemblyName)m_assemblyNamesList[index]).Name;
}

public Assembly GetAnAssembly(int index)
{
	Assembly assembly;
	 
	assembly=Assembly.Load((AssemblyName)m_assemblyNamesList[index]);
	return assembly;
}

public Assembly GetAnAssemblyFromString(string name)
{
	AssemblyName assemblyName=null;
	// Linear search for the first entry whose FullName matches exactly, using ordinal,
	// case-sensitive comparison.
	foreach (AssemblyName a in m_assemblyNamesList)
	{
		if (a.FullName==name)
		{
			assemblyName=a;
			break;
		}
	}
	 
	Assembly assembly;
	assembly=Assembly.Load(assemblyName);
	return assembly;
}

private void LoadAssembliesInList()
{
	IAssemblyName pIAssemblyName;

	// A nonzero return ends the enumeration.
	while (AssemblyCache.GetNextAssembly(m_enum, out pIAssemblyName) == 0) 
	{
		try
		{
			AssemblyName assemblyName=GetAssemblyName(pIAssemblyName);
			m_assemblyNamesList.Add(assemblyName);
		}
		catch{}
	}
}

public void AddAssemblyToList(string assemblypath)
{
	AssemblyName myAssemblyName;
	Assembly myAssembly;
	// Loads the file to read its identity; the new entry is appended without any duplicate check.
	myAssembly=Assembly.LoadFrom(assemblypath);
	myAssemblyName=myAssembly.GetName();
	m_assemblyNamesList.Add(myAssemblyName);
}

private AssemblyName GetAssemblyName(IAssemblyName nameRef)
{
	AssemblyName name=new AssemblyName();
        
	name.Name=AssemblyCache.GetName(nameRef);
	name.Version=AssemblyCache.GetVersion(nameRef);
	name.CultureInfo=AssemblyCache.GetCulture(nameRef);
	name.SetPublicKeyToken(AssemblyCache.GetPublicKeyToken(nameRef));

	return name;
}

#region Private Fields
private IAssemblyEnum m_enum;
private ArrayList m_assemblyNamesList = new ArrayList();
#endregion

	}
}

Imports System.Reflection
Imports System.Security.Permissions
Imports System.Runtime.InteropServices

<Assembly: AssemblyVersion("6.3.0.0")> 

<Assembly: AssemblyTitle("SyvoRix.CodeSMART2008_2K3.XmlExtender.dll")> 

<Assembly: AssemblyDescription("")> 
<Assembly: AssemblyCompany("SyvoRix GbR")> 
<Assembly: AssemblyProduct("SyvoRix.CodeSMART2008_2K3.XmlExtender.dll ")> 
<Assembly: AssemblyCopyright("Copyright © 2007")> 
<Assembly: AssemblyTrademark("")> 

'The following GUID is for the ID of the typelib if this project is exposed to COM
<Assembly: Guid("72b8eaf5-3c66-4b50-8354-88c8d8b8e492")> 

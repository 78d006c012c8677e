' Defines the COM interface that CAsmData implements. The fixed Guid and DispIds keep the
' identifiers of its three members stable for late-bound callers.
Option Explicit On
Option Strict On

Imports EnvDTE


<System.Runtime.InteropServices.Guid("71E0C575-D723-4ccb-9768-737EE8B69DBE")> _
Public Interface _CAsmData

    <System.Runtime.InteropServices.DispId(1)> _
    Function GetAssemblyName(ByVal sAssemblyFile As String) As String
    <System.Runtime.InteropServices.DispId(2)> _
    Function GetTypeFullName(ByVal prjX As Project, ByVal sType As String) As String
    <System.Runtime.InteropServices.DispId(3)> _
    Sub GCCollect()

End Interface

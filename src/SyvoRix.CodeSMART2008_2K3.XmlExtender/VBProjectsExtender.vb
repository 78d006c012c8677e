' Supplies an automation extender that adds two persisted XML-comment settings to Visual Basic
' projects in the IDE. VBProjExtenderProvider first checks the category and extender name to
' decide whether to extend an object. It then resolves the extended object to an EnvDTE.Project,
' either directly or by matching the project file path during a recursive walk of the solution. It
' hands out a VBProjExtender only while a specific add-in is loaded and connected. VBProjExtender
' must receive its project through Init; each property then stores its value as a persisting
' variable in that project's Globals, writing defaults on first read unless the project is
' read-only.
Imports Microsoft.VisualBasic
Imports EnvDTE
Imports System.Runtime.InteropServices

#Region "VBProjExtenderProvider"

''' <summary>
''' The GUID and ProgID give the provider a fixed COM identity under which it can be registered and
''' created.
''' </summary>
<GuidAttribute("9D265614-6DB4-4456-97A3-DFBBF26B9AD5")> _
<ProgIdAttribute("VBProjXMLExtender.VBProjExtProvider")> _
Public Class VBProjExtenderProvider
    Implements IExtenderProvider

    ''' <summary>
    ''' Written in upper case because every Select Case below compares against Kind.ToUpper, so this
    ''' entry matches without conversion.
    ''' </summary>
    Private Const S_VB_SDA_KIND As String = "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}"

    ''' <summary>
    ''' Handles only the extender name "XMLComments", compared case-sensitively, for either of the
    ''' two category GUIDs, compared case-insensitively; ExtendeeObject is not examined.
    ''' </summary>
    Public Function CanExtend(ByVal ExtenderCATID As String, ByVal ExtenderName As String, ByVal ExtendeeObject As Object) As Boolean Implements EnvDTE.IExtenderProvider.CanExtend

        If ExtenderName.Equals("XMLComments") Then
            Return (UCase(ExtenderCATID) = UCase("{E0FDC879-C32A-4751-A3D3-0B3824BD575F}") Or UCase(ExtenderCATID) = UCase("{610D4614-D0D5-11D2-8599-006097C68E81}"))
        End If

        Return False

    End Function

    ''' <summary>
    ''' Yields Nothing when CanExtend refuses, when no project can be resolved, when the add-in
    ''' lookup throws or finds nothing, or when the add-in is not connected, because GetExtender is
    ''' then never assigned.
    ''' </summary>
    Public Function GetExtender(ByVal ExtenderCATID As String, ByVal ExtenderName As String, ByVal ExtendeeObject As Object, ByVal ExtenderSite As EnvDTE.IExtenderSite, ByVal Cookie As Integer) As Object Implements EnvDTE.IExtenderProvider.GetExtender
        Dim boolC As Boolean = True
        Dim addinC As EnvDTE.AddIn
        Dim dteMain As EnvDTE.DTE
        Dim vbExt As VBProjExtender
        Dim vbPropC As VSLangProj.ProjectProperties
        Dim prjC As EnvDTE.Project
        Dim strC As String

        If Not CanExtend(ExtenderCATID, ExtenderName, ExtendeeObject) Then
            Return Nothing
        End If
        strC = ""

        ' For this category the extended object is cast straight to a Project; a failed cast
        ' leaves prjC as Nothing.
        If ExtenderCATID.ToUpper.Equals("{610D4614-D0D5-11D2-8599-006097C68E81}".ToUpper) Then
            Try
                dteMain = ExtenderSite.GetObject("")
                prjC = ExtendeeObject
            Catch ex As System.Exception
                prjC = Nothing
            End Try
        Else
            ' For the other category the extended object is treated as
            ' VSLangProj.ProjectProperties, and its FullPath and FileName are combined into the
            ' project file path. For example, "C:\Src\App\" and "App.vbproj" give
            ' "C:\Src\App\App.vbproj", which is then searched for in the solution.
            Try
                dteMain = ExtenderSite.GetObject("")
                vbPropC = ExtendeeObject
            Catch ex As System.Exception
                vbPropC = Nothing
            End Try
            If Not vbPropC Is Nothing Then
                Try
                    strC = System.IO.Path.Combine(vbPropC.FullPath, vbPropC.FileName)
                Catch ex As System.Exception
                    strC = ""
                End Try
                ' An empty path from a failed cast or exception skips the search, so no extender
                ' is created.
                If strC.Length > 0 Then
                    prjC = GetValidProjectFromSolution(dteMain, strC)
                End If
            End If
        End If

        If Not prjC Is Nothing Then
            Try
                addinC = Nothing
                ' Looks up the add-in by name; if the lookup throws, the empty Catch below turns
                ' that into no extender.
                addinC = dteMain.AddIns.Item("AxtCs2008_2K3.Connect")
                If Not addinC Is Nothing Then
                    If addinC.Connected = boolC Then
                        vbExt = New VBProjExtender

                        ' Init must run before the extender is returned, because both properties
                        ' dereference the project stored here.
                        vbExt.Init(prjC, Cookie, ExtenderSite)
                        GetExtender = vbExt
                    End If
                End If
            Catch ex As System.Exception
            End Try
        End If
    End Function

    ''' <summary>
    ''' Searches the top-level projects depth-first and stops at the first match. A match is a
    ''' project of one of the two kinds in the first Case whose FullName equals FullName exactly,
    ''' which is a case-sensitive comparison. Projects of the second kind are searched through their
    ''' items. A Kind that cannot be read counts as empty and is skipped, and an empty solution or
    ''' no match gives Nothing.
    ''' </summary>
    Private Function GetValidProjectFromSolution(ByVal dteMain As EnvDTE.DTE, ByVal FullName As String) As EnvDTE.Project

        Dim prjProject As EnvDTE.Project
        Dim strProjectKind As String = ""

        For Each prjProject In dteMain.Solution.Projects
            strProjectKind = ""
            Try
                strProjectKind = prjProject.Kind
            Catch ex As System.Exception
                strProjectKind = ""
            End Try
            Select Case strProjectKind.ToUpper
                Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}".ToUpper, S_VB_SDA_KIND
                    If FullName.Equals(prjProject.FullName) Then
                        GetValidProjectFromSolution = prjProject
                        Exit For
                    End If

                Case "{7D353B21-6E36-11D2-B35A-0000F81F0C06}".ToUpper
                    prjProject = GetETProjectChild(dteMain, FullName, prjProject)
                    If Not prjProject Is Nothing Then
                        GetValidProjectFromSolution = prjProject
                        Exit For
                    End If

            End Select
        Next

    End Function

    ''' <summary>
    ''' Tests each item's SubProject the same way as a top-level project. An item without a
    ''' subproject is descended into only when its own Kind matches the GUID tested below. Mutual
    ''' recursion with GetVirtualFolderChild reaches containers and folders nested to any depth.
    ''' </summary>
    Private Function GetETProjectChild(ByVal dteMain As EnvDTE.DTE, ByVal FullName As String, ByVal ETProject As EnvDTE.Project) As EnvDTE.Project

        Dim piProjectItem As EnvDTE.ProjectItem
        Dim prjProject As EnvDTE.Project
        Dim strProjectKind As String = ""

        For Each piProjectItem In ETProject.ProjectItems
            prjProject = Nothing
            Try
                prjProject = piProjectItem.SubProject
            Catch ex As System.Exception
                prjProject = Nothing
            End Try

            If Not prjProject Is Nothing Then
                strProjectKind = ""
                Try
                    strProjectKind = prjProject.Kind
                Catch ex As System.Exception
                    strProjectKind = ""
                End Try
                Select Case strProjectKind.ToUpper
                    Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}".ToUpper, S_VB_SDA_KIND
                        If FullName.Equals(prjProject.FullName) Then
                            GetETProjectChild = prjProject
                            Exit For
                        End If

                    Case "{7D353B21-6E36-11D2-B35A-0000F81F0C06}".ToUpper
                        prjProject = GetETProjectChild(dteMain, FullName, prjProject)
                        If Not prjProject Is Nothing Then
                            GetETProjectChild = prjProject
                            Exit For
                        End If
                End Select
            Else
                strProjectKind = ""
                Try
                    strProjectKind = piProjectItem.Kind
                Catch ex As System.Exception
                    strProjectKind = ""
                End Try
                If strProjectKind.ToUpper.Equals("{6BB5F8F0-4483-11D3-8BCF-00C04F8EC28C}".ToUpper) Then
                    prjProject = GetVirtualFolderChild(dteMain, FullName, piProjectItem)
                    If Not prjProject Is Nothing Then
                        GetETProjectChild = prjProject
                        Exit For
                    End If
                End If

            End If
        Next

    End Function

    ''' <summary>
    ''' Applies the same matching as GetETProjectChild to a project item's children, and returns
    ''' Nothing when the item's ProjectItems cannot be read.
    ''' </summary>
    Private Function GetVirtualFolderChild(ByVal dteMain As EnvDTE.DTE, ByVal FullName As String, ByVal piX As EnvDTE.ProjectItem) As EnvDTE.Project

        Dim piProjectItem As EnvDTE.ProjectItem
        Dim piList As EnvDTE.ProjectItems
        Dim prjProject As EnvDTE.Project
        Dim strProjectKind As String = ""

        Try
            piList = piX.ProjectItems
        Catch ex As System.Exception
            piList = Nothing
        End Try
        If piList Is Nothing Then Return Nothing

        For Each piProjectItem In piList
            prjProject = Nothing
            Try
                prjProject = piProjectItem.SubProject
            Catch ex As System.Exception
                prjProject = Nothing
            End Try

            If Not prjProject Is Nothing Then
                strProjectKind = ""
                Try
                    strProjectKind = prjProject.Kind
                Catch ex As System.Exception
                    strProjectKind = ""
                End Try
                Select Case strProjectKind.ToUpper
                    Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}".ToUpper, S_VB_SDA_KIND
                        If FullName.Equals(prjProject.FullName) Then
                            GetVirtualFolderChild = prjProject
                            Exit For
                        End If

                    Case "{7D353B21-6E36-11D2-B35A-0000F81F0C06}".ToUpper
                        prjProject = GetETProjectChild(dteMain, FullName, prjProject)
                        If Not prjProject Is Nothing Then
                            GetVirtualFolderChild = prjProject
                            Exit For
                        End If
                End Select
            Else
                strProjectKind = ""
                Try
                    strProjectKind = piProjectItem.Kind
                Catch ex As System.Exception
                    strProjectKind = ""
                End Try
                If strProjectKind.ToUpper.Equals("{6BB5F8F0-4483-11D3-8BCF-00C04F8EC28C}".ToUpper) Then
                    prjProject = GetVirtualFolderChild(dteMain, FullName, piProjectItem)
                    If Not prjProject Is Nothing Then
                        GetVirtualFolderChild = prjProject
                        Exit For
                    End If
                End If

            End If
        Next

    End Function

End Class

#End Region

#Region "VBProjExtender"

''' <summary>
''' A dual interface exposes both properties through IDispatch as well as through the vtable.
''' </summary>
<InterfaceTypeAttribute(ComInterfaceType.InterfaceIsDual)> Public Interface IVBProjXMLExtender
    Property XMLCommentsOutputFile() As String
    Property XMLCommentsActionBuild() As Boolean
End Interface

''' <summary>
''' ClassInterfaceType.None means COM clients see only the members of IVBProjXMLExtender.
''' </summary>
<ClassInterfaceAttribute(ClassInterfaceType.None), _
GuidAttribute("02793BC5-C5F7-3348-8203-DE908253B86F")> _
Public Class VBProjExtender
    Implements IVBProjXMLExtender

#Region "A. Variablen, Konstanten, Properties und Funktionen"

    Private Cookie As Integer
    Private Site As IExtenderSite
    Private AProject As EnvDTE.Project

    'Extender defaults
    Private Const XML_COMMENTS_ACTION_BUILD As String = "XMLCommentsActionBuild"
    Private Const XML_COMMENTS_OUTPUT_FILE As String = "XMLCommentsOutputFile"

    ''' <summary>
    ''' Stored when the user clears the file name, so a deliberately empty setting can be told apart
    ''' from a missing or blank variable; those fall back to the project name plus ".xml".
    ''' </summary>
    Private Const XML_FILENAME_EMPTY As String = "<empty>"

#End Region

#Region "B. Init-Funktion und Properties"

    ''' <summary>
    ''' Must be called before either property is used. With a Nothing project every access throws
    ''' inside its Try, so getters return False or "" and setters store nothing.
    ''' </summary>
    Public Sub Init(ByVal prjX As EnvDTE.Project, ByVal ExtenderCookie As Integer, ByVal ExtenderSite As IExtenderSite)
        Site = ExtenderSite
        Cookie = ExtenderCookie
        AProject = prjX
    End Sub

    Public Property XMLCommentsActionBuild() As Boolean Implements IVBProjXMLExtender.XMLCommentsActionBuild
        Get
            Dim fGlobals As EnvDTE.Globals
            Dim bReadOnly As Boolean

            ' Any exception leaves the getter without a Return, so the property then yields False.
            Try
                fGlobals = AProject.Globals

                Try
                    bReadOnly = IsProjectReadOnly(AProject)
                Catch ex As System.Exception
                    bReadOnly = False
                End Try

                ' On the first read the default True is written and persisted unless the project
                ' is read-only. True is returned in both cases, so a read-only project reports
                ' True without storing it.
                If Not fGlobals.VariableExists(XML_COMMENTS_ACTION_BUILD) Then
                    If Not bReadOnly Then
                        fGlobals.VariableValue(XML_COMMENTS_ACTION_BUILD) = True
                        fGlobals.VariablePersists(XML_COMMENTS_ACTION_BUILD) = True
                    End If

                    Return True
                Else
                    Return CBool(fGlobals.VariableValue(XML_COMMENTS_ACTION_BUILD))
                End If
            Catch ex As System.Exception
            End Try
        End Get

        Set(ByVal Value As Boolean)
            Dim fGlobals As EnvDTE.Globals
            Try
                ' Writes without a read-only check; any failure is swallowed and the value is
                ' lost.
                fGlobals = AProject.Globals
                fGlobals.VariableValue(XML_COMMENTS_ACTION_BUILD) = Value
                fGlobals.VariablePersists(XML_COMMENTS_ACTION_BUILD) = True
            Catch ex As System.Exception
            End Try
        End Set
    End Property

    Public Property XMLCommentsOutputFile() As String Implements IVBProjXMLExtender.XMLCommentsOutputFile
        Get
            Dim bReadOnly As Boolean
            Dim fGlobals As EnvDTE.Globals
            Dim strRet As String = ""

            Try
                fGlobals = AProject.Globals

                ' With no stored variable the default is the project name plus ".xml", so project
                ' "App" gives "App.xml", stored unless read-only. If reading Name throws, "" is
                ' stored and returned.
                If Not fGlobals.VariableExists(XML_COMMENTS_OUTPUT_FILE) Then
                    Try
                        strRet = ""
                        strRet = AProject.Name & ".xml"
                    Catch ex As System.Exception
                    End Try

                    Try
                        bReadOnly = IsProjectReadOnly(AProject)
                    Catch ex As System.Exception
                        bReadOnly = False
                    End Try

                    If Not bReadOnly Then
                        fGlobals.VariableValue(XML_COMMENTS_OUTPUT_FILE) = strRet
                        fGlobals.VariablePersists(XML_COMMENTS_OUTPUT_FILE) = True
                    End If
                Else
                    ' A blank stored value returns the default name but is not rewritten.
                    If fGlobals.VariableValue(XML_COMMENTS_OUTPUT_FILE).ToString.Trim.Length = 0 Then
                        Try
                            strRet = ""
                            strRet = AProject.Name & ".xml"
                        Catch ex As System.Exception
                        End Try
                    ElseIf fGlobals.VariableValue(XML_COMMENTS_OUTPUT_FILE).ToString.Equals(XML_FILENAME_EMPTY) Then
                        ' The sentinel maps back to "", so callers never see "<empty>".
                        strRet = ""
                    Else
                        strRet = fGlobals.VariableValue(XML_COMMENTS_OUTPUT_FILE).ToString
                    End If
                End If
            Catch ex As System.Exception
            End Try

            Return strRet
        End Get

        Set(ByVal Value As String)
            Dim fGlobals As EnvDTE.Globals
            Dim strFileName As String = ""
            Dim arrChars() As Char = {"."c}
            Try
                fGlobals = AProject.Globals
                ' Trims whitespace, then dots at both ends, then strips * ? " and |. For example,
                ' " ..Docs*.. " becomes "..Docs*..", then "Docs*", then "Docs", and finally
                ' "Docs.xml".
                strFileName = Value.Trim
                strFileName = strFileName.Trim(arrChars)
                strFileName = strFileName.Replace("*", "")
                strFileName = strFileName.Replace("?", "")
                strFileName = strFileName.Replace(Chr(34), "")
                strFileName = strFileName.Replace("|", "")
                ' Both an empty result and the literal sentinel are stored as the sentinel, so the
                ' getter later returns "".
                If (strFileName.Length = 0) Or (strFileName.Equals(XML_FILENAME_EMPTY)) Then
                    strFileName = XML_FILENAME_EMPTY
                ElseIf strFileName.Length > 0 Then
                    ' The extension check ignores case, so "Out.XML" is kept as it is while "Out"
                    ' becomes "Out.xml".
                    If Not strFileName.ToLower.EndsWith(".xml") Then
                        strFileName = strFileName & ".xml"
                    End If
                End If
                fGlobals.VariableValue(XML_COMMENTS_OUTPUT_FILE) = strFileName
                fGlobals.VariablePersists(XML_COMMENTS_OUTPUT_FILE) = True
            Catch ex As System.Exception
            End Try
        End Set
    End Property

#End Region

#Region "C. Sonstige Funktionen"

    ''' <summary>
    ''' A project counts as read-only only when its file is under source control and not checked
    ''' out. A Nothing project or an uncontrolled file gives False, and callers treat exceptions
    ''' from here as writable.
    ''' </summary>
    Private Function IsProjectReadOnly(ByVal AProject As EnvDTE.Project) As Boolean
        Dim bRes As Boolean = False

        If Not AProject Is Nothing Then
            If (AProject.DTE.SourceControl.IsItemUnderSCC(AProject.FileName)) Then
                bRes = Not AProject.DTE.SourceControl.IsItemCheckedOut(AProject.FileName)
            Else
                bRes = False
            End If
        End If

        Return bRes
    End Function

#End Region

End Class

#End Region

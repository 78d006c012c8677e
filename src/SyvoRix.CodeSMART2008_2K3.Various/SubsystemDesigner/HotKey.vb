' Connects a Windows Forms designer to a hot key helper object so the captions of the designer's
' controls can be edited together and written back. SetHotKey finds the designer host for the
' stored window and creates and initialises the helper. LoadControls then feeds the helper one
' entry per eligible control through AddControl before asking for its options. When the helper
' raises ChangeCaption, each entry's caption is written to the Text property of the component with
' the same site name. ShutDown releases the helper and the host, which lets SetHotKey run its
' setup again.
Imports EnvDTE
Imports SolvaRen
Imports System.ComponentModel.Design

Namespace SubsystemDesigner
Public Class HotKey

#Region " Read/Write Properties "
    ''' <summary>
    ''' Declared WithEvents so oHotKey_ChangeCaption is wired whenever this field holds an object;
    ''' setting it to Nothing in ShutDown detaches that handler.
    ''' </summary>
    Private WithEvents oHotKey As RenvaRel.CHotKeySupp
#End Region

#Region " Private Member Variables "
    Private Const S_NO_CONTROLS As String = _
        "The current designer doesn't contain any controls - cannot use this tool."

    ''' <summary>
    ''' Designer host of the window given to New; it is also the container searched by name when
    ''' captions are written back.
    ''' </summary>
    Private m_DesX As IDesignerHost
    Private dteMain As EnvDTE.DTE
    Private oAppSettings_HKCU As SolvaRen.CAppSettings
    Private m_wndActiveWindow As EnvDTE.Window
    Private m_oDBServer As Globals.DbServer
    Private m_oWorkspace As DAO.Workspace
#End Region

#Region " ShutDown "
    ''' <summary>
    ''' Evaluation counter passed in by the caller; any value above zero makes every caption change
    ''' show the demo warning first.
    ''' </summary>
    Private m_iTimes As Integer
    ''' <summary>
    ''' Only stores references; no designer work happens until SetHotKey is called.
    ''' </summary>
    Public Sub New(ByVal DteObject As EnvDTE.DTE, _
                   ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, _
                   ByVal WindowObject As EnvDTE.Window, _
                   ByVal DbServerObject As Globals.DbServer, _
                   ByVal WorkspaceObject As DAO.Workspace, _
                   ByVal iTimes As Integer)
        MyBase.New()

        dteMain = DteObject
        oAppSettings_HKCU = AppSettingsObject_HKCU
        m_wndActiveWindow = WindowObject
        m_iTimes = iTimes
        m_oDBServer = DbServerObject
        m_oWorkspace = WorkspaceObject
    End Sub

    Public Sub ShutDown()
        ' m_DesX is cleared only here. While m_DesX is set,
        ' SetHotKey does nothing.
        If Not oHotKey Is Nothing Then
            oHotKey.Shutdown()
            oHotKey = Nothing
        End If
        m_DesX = Nothing
    End Sub
#End Region

#Region " AddControl "
    ''' <summary>
    ''' Copies one component into a new control entry for the helper: its site name, its class name,
    ''' an empty parent key unless one is given, a selected flag, and its current Text as the
    ''' caption.
    ''' </summary>
    Private Sub AddControl(ByVal compX As System.ComponentModel.IComponent, ByVal desX As System.ComponentModel.Design.IDesignerHost, Optional ByVal ParentKeyString As String = "")
        Dim siteX As System.ComponentModel.ISite
        Dim oCtrl As RenvaRel.CControl
        Dim oHelper As DesignerHelper

        'Get the site object
        siteX = compX.Site

        'Create a new control object
        oCtrl = New RenvaRel.CControlClass
        oHelper = New DesignerHelper

        With oCtrl
            .Name = siteX.Name
            .ParentKey = ParentKeyString
            .ClassName = System.ComponentModel.TypeDescriptor.GetClassName(compX)
            .IsSelected = True

            ' A missing Text property and a failure reading it both give an empty caption, so one
            ' odd component does not stop the list from loading.
            Try
                If oHelper.HasProperty(compX, "Text") = True Then
                    .Caption = oHelper.GetPropertyValue(compX, "Text")
                Else
                    .Caption = ""
                End If
            Catch ex As Exception
                .Caption = ""
            End Try
        End With

        ' Requires oHotKey to exist; AddControl is reached only from LoadControls, which SetHotKey
        ' calls after creating the helper.
        oHotKey.AddControl(oCtrl)
    End Sub

    Public Sub SetHotKey()
        If m_DesX Is Nothing Then
            Try
                m_DesX = DesignerHelper.GetDesignerHost(m_wndActiveWindow)

                If Not (m_DesX Is Nothing) Then
                    ' The root form counts as one component, so a designer holding only the form
                    ' (Count = 1) gets the no-controls warning and no helper is created.
                    If m_DesX.Container.Components.Count > 1 Then
                        'Get the host dose form name
                        Dim sName As String = ""
                        Try
                            ' The trimmed root component name is passed to Init; if it cannot be
                            ' read, an empty name is used instead of failing setup.
                            sName = System.ComponentModel.TypeDescriptor.GetComponentName(m_DesX.RootComponent).Trim
                        Catch ex As Exception
                            sName = ""
                        End Try

                        oHotKey = New RenvaRel.CHotKeySupp
                        ' m_oDBServer must be non-null here, because its gDbCode is read for Init.
                        oHotKey.Init(dteMain, oAppSettings_HKCU, m_oDBServer.gDbCode, m_oWorkspace, sName)

                        'Set the props
                        LoadControls()
                    Else
                        ' No helper is created on this path, so no ChangeCaption events can
                        ' arrive.
                        MsgBox(S_NO_CONTROLS, MsgBoxStyle.Exclamation, "CodeSMART")
                    End If
                End If
            Catch ex As Exception
                ' Errors are reported only once a host was obtained; ShutDown then clears it so a
                ' later SetHotKey can start over.
                If Not (m_DesX Is Nothing) Then
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CodeSMART")
                    ShutDown()
                    Exit Sub
                End If
            End Try

            ' Reached both when no host was found and when the lookup threw before assigning one,
            ' so both cases show the same hint.
            If m_DesX Is Nothing Then
                MsgBox("A designer window must be active when using this tool.", MsgBoxStyle.Information, "CodeSMART")
            End If
        End If
    End Sub

    Private Sub LoadControls()
        Dim objX As System.ComponentModel.IComponent
        Dim sText As String = ""
        Dim sClassName As String = ""

        Dim oHelper As DesignerHelper = New DesignerHelper

        If Not (m_DesX Is Nothing) Then
            If m_DesX.Container.Components.Count > 0 Then
                For Each objX In m_DesX.Container.Components
                    ' The root component is the form being designed, not one of its controls, so
                    ' it is left out.
                    If Not m_DesX.RootComponent Is objX Then

                        Try
                            sClassName = System.ComponentModel.TypeDescriptor.GetClassName(objX)
                        Catch ex As Exception
                            sClassName = ""
                        End Try

                        ' Class names are compared in lowercase, so casing does not matter; seven
                        ' types are excluded, and a component whose class name could not be read
                        ' passes this test with an empty name.
                        If sClassName.ToLower.Equals("system.windows.forms.textbox") = False AndAlso sClassName.ToLower.Equals("system.windows.forms.combobox") = False AndAlso sClassName.ToLower.Equals("system.windows.forms.richtextbox") = False AndAlso sClassName.ToLower.Equals("system.windows.forms.statusbar") = False AndAlso sClassName.ToLower.Equals("system.windows.forms.statusbarpanel") = False AndAlso sClassName.ToLower.Equals("system.windows.forms.domainupdown") = False AndAlso sClassName.ToLower.Equals("system.windows.forms.notifyicon") = False Then
                            ' Only components whose Text property is browsable become entries.
                            If oHelper.HasBrowsableProperty(objX, "Text") = True Then
                                AddControl(objX, m_DesX)
                            End If
                        End If
                    End If
                Next
            End If
        End If

        ' Called once after all entries are added, even when no component qualified.
        oHotKey.GetOption()
    End Sub
#End Region


    Private Sub oHotKey_ChangeCaption() Handles oHotKey.ChangeCaption
        ' The source control check runs before anything else, so a read-only document leaves every
        ' Text property unchanged.
        If SyvoRix.Utility.IdeSupport.InsureDocumentIsModifiable(dteMain, dteMain.ActiveDocument) = False Then
            MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
            Exit Sub
        End If

        Dim oCtrl As RenvaRel.CControl
        Dim cpnComp As System.ComponentModel.IComponent
        Dim oDHelper As DesignerHelper
        Dim cSupp As New SolvaRen.CSuppGlobal

        ' The warning does not cancel the change; the captions are still applied afterwards.
        If m_iTimes > 0 Then
            cSupp.ShowWarning(S_DEMO_TIMED_POPUP)
        End If

        oDHelper = New DesignerHelper
        For Each oCtrl In oHotKey.Controls
            ' Entries are looked up by the site name AddControl stored, so those names must still
            ' match the designer's components when this event fires.
            cpnComp = m_DesX.Container.Components.Item(oCtrl.Name)
            oDHelper.SetPropertyValue(cpnComp, "Text", oCtrl.Caption)
        Next
    End Sub
End Class
End Namespace

' Collects the components of the active designer that have a browsable Text property and hands
' them to a CHotKeySupp object as CControl entries. When that object raises ChangeCaption, each
' entry's Caption is written back to the Text of the component with the same name. SetHotKey must
' run first: it resolves the designer host once, creates and initializes the support object, and
' then loads the controls. While m_DesX is set, further SetHotKey calls do nothing. ShutDown
' releases both the support object and the host, so setup can run again.
Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Web
Imports System.ComponentModel
Imports System.ComponentModel.Design

Imports CyvaTor
Imports System.Data         ' Database access


Namespace SubsystemDesigner

Public Class HotKey
    ''' <summary>
    ''' Shown when the designer holds only its root component.
    ''' </summary>
    Private Shadows Const S_NO_CONTROLS As String = "The current designer doesn't contain any controls - cannot use this tool."
    ''' <summary>
    ''' Declared WithEvents so that oHotKey_ChangeCaption runs when the support object raises
    ''' ChangeCaption.
    ''' </summary>
    Private WithEvents oHotKey As CytaTra.CHotKeySupp
    ''' <summary>
    ''' Designer host found by SetHotKey. While it is non-Nothing, SetHotKey skips all setup.
    ''' </summary>
    Private m_DesX As IDesignerHost
    Private dteMain As EnvDTE.DTE
    Private oAppSettings_HKCU As CyvaTor.CAppSettings

    Private m_wndActiveWindow As EnvDTE.Window
    ''' <summary>
    ''' Any value above zero makes ChangeCaption show an evaluation warning before it applies the
    ''' captions.
    ''' </summary>
    Private m_iTimes As Integer
    Private m_oDBServer As SyvoRix.CodeSMART2008_2K5.Globals.DbServer
    Private m_oWorkspace As DAO.Workspace

    Public Sub New(ByVal DteObject As EnvDTE.DTE, _
                    ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, _
                    ByVal WindowObject As EnvDTE.Window, _
                    ByVal DbServerObject As SyvoRix.CodeSMART2008_2K5.Globals.DbServer, _
                    ByVal WorkspaceObject As DAO.Workspace, _
                    ByVal iTimes As Integer)

        dteMain = DteObject
        oAppSettings_HKCU = AppSettingsObject_HKCU

        m_wndActiveWindow = WindowObject
        m_iTimes = iTimes
        m_oDBServer = DbServerObject
        m_oWorkspace = WorkspaceObject
    End Sub

    Public Sub ShutDown()
        If Me.oHotKey Is Nothing = False Then
            Me.oHotKey.Shutdown()
            Me.oHotKey = Nothing
        End If
        Me.m_DesX = Nothing
    End Sub

    ''' <summary>
    ''' Builds a CControl from the component's site name, class name and current Text, marks it
    ''' selected, and adds it to oHotKey. The component must be sited, and oHotKey must already
    ''' exist. A missing Text property, or a failed read, gives an empty Caption.
    ''' </summary>
    Private Sub AddControl(ByVal compX As IComponent, ByVal desX As IDesignerHost, Optional ByVal ParentKeyString As String = "")

        Dim siteX As ISite = compX.Site

        Dim controlX As CytaTra.CControl = New CytaTra.CControlClass
        Dim designX As DesignerHelper = New DesignerHelper

        With controlX
            .Name = siteX.Name
            .ParentKey = ParentKeyString
            .ClassName = TypeDescriptor.GetClassName(compX)
            .IsSelected = True

            Try
                If designX.HasProperty(compX, "Text") Then
                    .Caption = designX.GetPropertyValue(compX, "Text")
                Else
                    .Caption = ""
                End If

            Catch eX As Exception
                .Caption = ""
            End Try
        End With

        Me.oHotKey.AddControl(controlX)
    End Sub

    Public Sub SetHotKey()

        If Me.m_DesX Is Nothing Then
            Try
                Me.m_DesX = DesignerHelper.GetDesignerHost(Me.m_wndActiveWindow)
                If Me.m_DesX Is Nothing = False Then
                    ' The root component is counted too, so an empty form has a count of 1 and
                    ' gets the no-controls message.
                    If Me.m_DesX.Container.Components.Count > 1 Then
                        Dim sDesignerName As String = ""

                        Try
                            ' The root component's name is passed to Init. If the lookup fails, an
                            ' empty string is passed instead.
                            sDesignerName = TypeDescriptor.GetComponentName(Me.m_DesX.RootComponent).Trim
                        Catch eX As Exception
                            sDesignerName = ""
                        End Try

                        Me.oHotKey = New CytaTra.CHotKeySuppClass
                        Me.oHotKey.Init(Me.dteMain, Me.oAppSettings_HKCU, _
                                            Me.m_oDBServer.gDbCode, Me.m_oWorkspace, sDesignerName)

                        ' Runs after Init, because AddControl and GetOption both use the new
                        ' support object.
                        Me.LoadControls()
                    Else
                        ' m_DesX stays assigned on this path, so later SetHotKey calls skip setup
                        ' until ShutDown clears it.
                        MsgBox(S_NO_CONTROLS, _
                                MsgBoxStyle.Exclamation, "CodeSMART")
                    End If
                End If
            Catch eX As Exception
                ' Errors raised after the host was found are shown, and ShutDown releases
                ' everything. If the host lookup itself threw, m_DesX is still Nothing and the
                ' message below is shown instead.
                If Me.m_DesX Is Nothing = False Then
                    MsgBox(eX.Message, MsgBoxStyle.Exclamation, "CodeSMART")
                    Me.ShutDown()
                    Exit Sub
                End If
            End Try
            ' Also reached when GetDesignerHost returned Nothing without throwing.
            If Me.m_DesX Is Nothing Then
                MsgBox("A designer window must be active when using this tool.", _
                        MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "CodeSMART")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds each non-root component with a browsable Text property, except the listed class names,
    ''' and then calls GetOption even when no component qualified.
    ''' </summary>
    Private Sub LoadControls()

        Dim compX As IComponent
        Dim sName As String = ""
        Dim sClassName As String = ""
        Dim DesignerX As DesignerHelper = New DesignerHelper()

        If Me.m_DesX Is Nothing = False Then
            If Me.m_DesX.Container.Components.Count > 0 Then

                For Each compX In Me.m_DesX.Container.Components
                    If Me.m_DesX.RootComponent Is compX = False Then
                        Try
                            sClassName = TypeDescriptor.GetClassName(compX)
                        Catch eX As Exception
                            sClassName = ""
                        End Try

                        ' Class names are compared case-insensitively. A component whose
                        ' class-name lookup failed has an empty name, so it passes this filter.
                        If sClassName.ToLower.Equals("system.windows.forms.textbox") = False AndAlso sClassName.ToLower.Equals("system.windows.forms.combobox") = False AndAlso _
                           sClassName.ToLower.Equals("system.windows.forms.richtextbox") = False AndAlso sClassName.ToLower.Equals("system.windows.forms.statusbar") = False AndAlso _
                           sClassName.ToLower.Equals("system.windows.forms.statusbarpanel") = False AndAlso sClassName.ToLower.Equals("system.windows.forms.domainupdown") = False AndAlso _
                           sClassName.ToLower.Equals("system.windows.forms.notifyicon") = False Then

                            If DesignerX.HasBrowsableProperty(compX, "Text") Then
                                Me.AddControl(compX, Me.m_DesX)
                            End If
                        End If
                    End If
                Next
            End If
        End If

        ' Runs after the loop, so the support object already holds every added control.
        Me.oHotKey.GetOption()
    End Sub

    Private Sub oHotKey_ChangeCaption() Handles oHotKey.ChangeCaption
        ' If the active document cannot be made modifiable, the source-control message is shown
        ' and no caption is changed.
        If Utility.IdeSupport.InsureDocumentIsModifiable(dteMain, Me.dteMain.ActiveDocument) = False Then
            MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
            Exit Sub
        End If

        Dim controlX As CytaTra.CControl
        Dim compX As IComponent
        Dim suppX As New CyvaTor.CSuppGlobalClass
        Dim sMessage As String

        ' Only a warning: the captions below are still applied afterwards.
        If Me.m_iTimes > 0 Then
            sMessage = "This feature is available two times per session in the evaluation version."
            suppX.ShowWarning(sMessage)
        End If

        Dim designX As New DesignerHelper

        For Each controlX In CType(Me.oHotKey.Controls, System.Collections.IEnumerable)
            ' Each entry is matched by name, and these names came from the site names in
            ' AddControl.
            compX = m_DesX.Container.Components(controlX.Name)
            designX.SetPropertyValue(compX, "Text", controlX.Caption, True)
        Next
    End Sub

End Class

End Namespace

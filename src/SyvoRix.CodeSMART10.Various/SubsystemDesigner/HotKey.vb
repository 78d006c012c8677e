'======================================================================
'   File:      HotKey.vb
'
'   Summary:   CodeSMART Feature - This can asssign Hot Keys for Form Controls
'======================================================================
Imports System.ComponentModel
Imports EnvDTE
Imports EnvDTE80
Imports System.Reflection
Imports Microsoft.VisualStudio.OLE.Interop
Imports System.ComponentModel.Design

Imports WelsaZo

Namespace SubsystemDesigner

''' <summary>
''' This builds the CHotKeySupp caption dialog from the active designer's components. It writes the
''' edited captions back to their Text properties when the dialog raises ChangeCaption.
''' </summary>
Public Class HotKey

#Region " MESSAGES "

    Const S_NO_CONTROLS As String = "The current designer doesn't contain any controls - cannot use this tool."

#End Region

#Region " WithEvents "

    ''' <summary>
    ''' WithEvents binds oHotKey_ChangeCaption automatically each time a new instance is assigned in
    ''' SetHotKey.
    ''' </summary>
    Private WithEvents oHotKey As WelsaZo.CHotKeySupp

#End Region

#Region "main module code"


#Region " Member Variables "

    Private m_DesX As IDesignerHost
    Private dteMain As EnvDTE80.DTE2
    Private oAppSettings_HKCU As DraraRen.CAppSettings

    Private m_wndActiveWindow As EnvDTE.Window
    Private m_oDBServer As SyvoRix.CodeSMART10.Globals.DbServer
    Private m_oWorkspace As DAO.Workspace
    Private m_iTimes As Integer
#End Region

    Public Sub New(ByVal DteObject As EnvDTE80.DTE2, ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, _
                   ByVal WindowObject As EnvDTE.Window, _
                   ByVal DbServerObject As SyvoRix.CodeSMART10.Globals.DbServer, _
                   ByVal WorkspaceObject As DAO.Workspace, _
                   ByVal iTimes As Integer)
        ' The constructor only stores references. The designer is not touched until SetHotKey.
        dteMain = DteObject
        oAppSettings_HKCU = AppSettingsObject_HKCU
        m_wndActiveWindow = WindowObject
        m_iTimes = iTimes
        m_oDBServer = DbServerObject
        m_oWorkspace = WorkspaceObject
    End Sub

#Region " "

    Public Sub ShutDown()
        ' The dialog is shut only once SetHotKey has created it. Clearing m_DesX lets a later
        ' SetHotKey call build it again.
        If (Not oHotKey Is Nothing) Then
            oHotKey.Shutdown()
            oHotKey = Nothing
        End If
        m_DesX = Nothing
    End Sub


#End Region

#End Region

#Region " NEW HOTKEY CODE "

    ''' <summary> Add controls to feature dialog </summary>
    Private Sub AddControl(ByVal compX As System.ComponentModel.IComponent, ByVal desX As System.ComponentModel.Design.IDesignerHost, Optional ByVal ParentKeyString As String = "")
        ' REQUIRES: Imports CodeSMART.UTILITY
        Dim oSite As System.ComponentModel.ISite = compX.Site
        Dim objControl As New WelsaZo.CControl
        Dim designObj As New SyvoRix.CodeSMART10.Various.SubsystemDesigner.DesignerHelper

        With objControl
            ' compX must be sited. Site.Name is the key ChangeCaption later uses to find the
            ' component in the container.
            .Name = oSite.Name
            .ParentKey = ParentKeyString
            .ClassName = TypeDescriptor.GetClassName(compX)
            .IsSelected = True
            Try
                ' Both helpers swallow their own errors, so the Catch below is only a last guard.
                If designObj.HasProperty(compX, "Text") Then
                    .Caption = designObj.GetPropertyValue(compX, "Text")
                Else 'If Control has no Text property
                    .Caption = ""
                End If
            Catch ex As Exception ' Control has no Text property
                .Caption = ""
            End Try
        End With

        oHotKey.AddControl(objControl)
    End Sub

    ''' <summary> For Selected Windows runs the Variable Assignment Feature </summary>
    Public Sub SetHotKey()

        ' While m_DesX is set, further calls do nothing. ShutDown resets it.
        If m_DesX Is Nothing Then  ' Call only once.
            Try
                '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Check there are components on the designer
                m_DesX = DesignerHelper.GetDesignerHost(m_wndActiveWindow)
                If Not (m_DesX Is Nothing) Then
                    ' The root component (the form itself) is counted in the container, so a form
                    ' with one button gives 2. A count of 1 means there are no controls.
                    If m_DesX.Container.Components.Count > 1 Then

                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        '   Check for Form's Name.Text - if ok use it, else send a String
                        Dim sNames As String = ""
                        Try
                            ' The root component's name is passed to Init. If it cannot be read,
                            ' an empty string is sent instead.
                            sNames = TypeDescriptor.GetComponentName(m_DesX.RootComponent).Trim
                        Catch
                            sNames = ""
                        End Try
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''   
                        oHotKey = New WelsaZo.CHotKeySupp
                        ' Init must run before LoadControls, because AddControl calls oHotKey.
                        oHotKey.Init(dteMain, oAppSettings_HKCU, m_oDBServer.gDbCode, m_oWorkspace, sNames)

                        Call LoadControls()

                        ' This leaves before the check below, so the "designer must be active"
                        ' message appears only when no host was found.
                        Exit Sub
                    Else
                        MsgBox(S_NO_CONTROLS, MsgBoxStyle.Exclamation, "CodeSMART")
                        m_DesX = Nothing
                        Exit Sub
                    End If
                End If
            Catch ex As Exception
                If Not (m_DesX Is Nothing) Then
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CodeSMART")
                    ShutDown()
                    Exit Sub
                End If
            End Try
            If m_DesX Is Nothing Then
                MsgBox("A designer window must be active when using this tool.", MsgBoxStyle.Information, "CodeSMART")
            End If
        End If
    End Sub

    ''' <summary> Loads the designer's captioned controls into the feature dialog </summary>
    Private Sub LoadControls()

        Dim compX As IComponent
        Dim sComponentClassName As String = ""
        Dim designWork As New SyvoRix.CodeSMART10.Various.SubsystemDesigner.DesignerHelper

        '==================================
        If (Not m_DesX Is Nothing) AndAlso (m_DesX.Container.Components.Count > 0) Then
            For Each compX In m_DesX.Container.Components

                ' NOTES:
                ' CodeSMART VB6 allowed the LABEL text to be changed from the textbox - as I recall it
                ' assigned the textbox text value to a variable which it asssigned to the label.
                ' in this rewrite the user eneter the caption to the dialog (which could be the same as 
                ' ,for example ,the textbox  caption) it assigns the value of the prompt telll to the controls Text property.


                If m_DesX.RootComponent IsNot compX Then
                    Try
                        ' If the class name cannot be read it becomes "". That matches no excluded
                        ' type, so such a component is still listed when it has a browsable Text.
                        sComponentClassName = TypeDescriptor.GetClassName(compX)
                    Catch
                        sComponentClassName = ""
                    End Try
                    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''' 
                    If ((Not sComponentClassName.ToLower.Equals("system.windows.forms.textbox")) _
                         AndAlso (Not sComponentClassName.ToLower.Equals("system.windows.forms.combobox")) _
                         AndAlso (Not sComponentClassName.ToLower.Equals("system.windows.forms.richtextbox")) _
                         AndAlso (Not sComponentClassName.ToLower.Equals("system.windows.forms.statusbar")) _
                         AndAlso (Not sComponentClassName.ToLower.Equals("system.windows.forms.statusbarpanel")) _
                         AndAlso (Not sComponentClassName.ToLower.Equals("system.windows.forms.domainupdown")) _
                         AndAlso (Not sComponentClassName.ToLower.Equals("system.windows.forms.notifyicon")) _
                         AndAlso designWork.HasBrowsableProperty(compX, "Text")) Then
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        ' DO NOT add controls without Text property
                        AddControl(compX, m_DesX)
                    End If
                End If 'if not root
            Next compX
        End If 'if anything there

        '==========================================


        Call oHotKey.GetOption()

    End Sub

    ''' <summary> Handles RaiseEvent to run Changecaption </summary>
    Private Sub oHotKey_ChangeCaption() Handles oHotKey.ChangeCaption
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'PURPOSE:   UPDATE CAPTION FOR SELECTED LINE (CLAUSE)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If (SyvoRix.CodeSMART10.Utility.IdeSupport.InsureDocumentIsModifiable(dteMain, dteMain.ActiveDocument) = False) Then
            ' Nothing is written when the active document cannot be made modifiable.
            MsgBox(SyvoRix.CodeSMART10.Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
            Exit Sub
        End If

        Dim oCtl As WelsaZo.CControl
        Dim objComp As IComponent
        Dim designerHelper As New SyvoRix.CodeSMART10.Various.SubsystemDesigner.DesignerHelper

        ' Every control in the dialog's list is written back, changed or not. Each is looked up by
        ' the site name recorded in AddControl.
        For Each oCtl In oHotKey.Controls
            objComp = m_DesX.Container.Components(oCtl.Name)
            ' "Text" is not "name", so this always goes through the TypeConverter path. The
            ' returned success flag is not checked.
            designerHelper.SetPropertyValue(objComp, "Text", oCtl.Caption)
        Next
    End Sub

#End Region

End Class
End Namespace

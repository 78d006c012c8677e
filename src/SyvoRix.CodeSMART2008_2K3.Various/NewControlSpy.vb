' Wraps a NewControlSpyForm that does the actual work on designer components. It gives the add-in
' two entry points: one for a control just dropped on a designer, and one for the control
' currently selected in the active designer window. The constructor stores the IDE, add-in,
' settings and database objects and hands them to the form. The window it receives is kept only to
' find the designer host when a selection is processed. Exceptions from the form are reported
' through the shared exception message helper rather than propagated, and the form's ApplyChanges
' event is raised again to the owner.
Imports SolvaRen
Imports EnvDTE

Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization

Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Standards
Imports SyvoRix.CodeSMART2008_2K3.Options
Imports SyvoRix.CodeSMART2008_2K3.Various.SubsystemDifferences
Imports SyvoRix.CodeSMART2008_2K3.Various.SubsystemDesigner

Imports SyvoRix.Utility

Public Class NewControlSpy

    '===============================================================================
    '   Class:  NewControlSpy
    '===============================================================================
    Private WithEvents m_frmX As NewControlSpyForm

    ''' <summary>
    ''' Raised again, unchanged, from the form's ApplyChanges handler, so owners subscribe here
    ''' instead of to the form.
    ''' </summary>
    Public Event ApplyChanges(ByVal ControlName As String)

    Private dteMain As DTE
    Private addinMain As AddIn

    Private oAppSettings_HKCU As CAppSettings
    Private oAppSettings_HKLM As CAppSettings
    Private oDbServer As DbServer
    Private oWorkspace As DAO.Workspace

    Private m_wndActiveWindow As Window

    '===============================================================================
    Public Sub New(ByVal DteObject As DTE, _
                   ByVal AddinObject As AddIn, _
                   ByVal AppSettingsObject_HKCU As CAppSettings, _
                   ByVal AppSettingsObject_HKLM As CAppSettings, _
                   ByVal DbServerObject As DbServer, _
                   ByVal csWorkspace As DAO.Workspace, _
                   ByVal WindowObject As Window)

        '-------------------------------
        dteMain = DteObject
        addinMain = AddinObject

        oAppSettings_HKCU = AppSettingsObject_HKCU
        oAppSettings_HKLM = AppSettingsObject_HKLM
        oDbServer = DbServerObject
        oWorkspace = csWorkspace

        ' The window is fixed at construction, so HandleSelectedControl always looks for the
        ' designer in this window, not in whatever window is active later.
        m_wndActiveWindow = WindowObject
        '-------------------------------
        m_frmX = New NewControlSpyForm(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer, oWorkspace)


    End Sub

    '===============================================================================
    Public Sub Shutdown()

        ' Disposes the form. HandleNewControl or HandleSelectedControl called after
        ' this will throw inside their own Try blocks.
        If Not m_frmX Is Nothing Then m_frmX.Dispose()
        m_frmX = Nothing

    End Sub

    '===============================================================================
    Public Function HandleNewControl(ByRef NewControl As System.ComponentModel.IComponent, _
                                     ByVal oDesignerHost As System.ComponentModel.Design.IDesignerHost) As Boolean

        ' Stays False when NewControl is Nothing, so nothing reaches the form. It also stays False
        ' when the form throws, because the exception is reported and swallowed.
        Dim bResult As Boolean = False
        If NewControl IsNot Nothing Then

            Try

                bResult = m_frmX.HandleNewControl(NewControl, oDesignerHost)

            Catch ex As Exception

                SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while processing the newly added control.", ex)

            End Try
        End If

        Return bResult

    End Function

    '===============================================================================
    Public Function HandleSelectedControl(Optional ByVal bSelectName As Boolean = True) As String

        Dim oSelection As ISelectionService
        ' The empty string is returned when there is no designer, more than one control is
        ' selected, nothing is selected or an exception occurred. Otherwise the result is whatever
        ' the form returns.
        Dim sResult As String = ""
        Dim Desx As IDesignerHost = Nothing

        Try
            ' Nothing here means the window is not a recognised designer, and the method returns
            ' the empty string without any message.
            Desx = SyvoRix.CodeSMART2008_2K3.Various.SubsystemDesigner.DesignerHelper.GetDesignerHost(m_wndActiveWindow)

            If Desx IsNot Nothing Then

                Dim oSelectedComponent As System.ComponentModel.IComponent = Nothing

                Try
                    ' The selection service type is resolved by name from the System assembly. A
                    ' failure leaves oSelection as Nothing and is ignored here.
                    oSelection = CType(Desx.GetService(System.Type.GetType("System.ComponentModel.Design.ISelectionService,System")), ISelectionService)

                Catch ex As Exception

                End Try

                If oSelection IsNot Nothing Then
                    If oSelection.SelectionCount > 1 Then
                        MsgBox("The requested operation cannot be performed on multiple selected controls." & vbCrLf & _
                               "Please make sure you select only one control at the time and try again." _
                               , MsgBoxStyle.Exclamation, "CodeSMART")
                        ' Exit Try skips the rest of the outer block, so after the warning the
                        ' method returns the empty string without calling the form.
                        Exit Try
                    End If
                End If


                Try
                    ' When the selection service was not obtained, reading PrimarySelection throws
                    ' and this catch turns that into no selection, so the method ends quietly with
                    ' an empty result.
                    oSelectedComponent = CType(oSelection.PrimarySelection, System.ComponentModel.IComponent)
                Catch ex As Exception
                    oSelectedComponent = Nothing
                End Try

                If oSelectedComponent IsNot Nothing Then
                    sResult = Me.m_frmX.HandleSelectedControl(oSelectedComponent, Desx, bSelectName)
                End If
            End If

        Catch ex As Exception

            SyvoRix.CodeSMART2008_2K3.Globals.Utils.ExceptionMessage("Exception while processing the selected control.", ex)

        End Try

        Return sResult

    End Function

    '--------------------------------------------------------------------------------------------------------------------------------------------------------------
    Private Sub SelectControl(ByVal NewControl As System.ComponentModel.IComponent, ByVal oDesignerHost As System.ComponentModel.Design.IDesignerHost)

        Dim oSelect As ISelectionService

        ' Replaces the designer's selection with just the given component. A missing host or
        ' component returns at once, and any failure from the selection service is ignored.
        If oDesignerHost Is Nothing Then
            Exit Sub

        End If

        If NewControl Is Nothing Then
            Exit Sub
        End If

        Try
            oSelect = CType(oDesignerHost.GetService(System.Type.GetType("System.ComponentModel.Design.ISelectionService,System")), ISelectionService)

            oSelect.SetSelectedComponents(New Object() {NewControl}, System.ComponentModel.Design.SelectionTypes.Replace)

        Catch ex As Exception

        End Try

    End Sub

    '================================================================================================================================================================
    Private Sub m_frmX_ApplyChanges(ByVal ControlName As String) Handles m_frmX.ApplyChanges

        RaiseEvent ApplyChanges(ControlName)

    End Sub

End Class

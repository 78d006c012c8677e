' Wraps a single NewControlSpyForm that is built once from the environment objects passed to the
' constructor. It hands that form either a newly added designer component or the one component
' currently selected in the designer of the window given at construction. It also re-raises the
' form's ApplyChanges event to its own listeners. Failures are reported through
' Globals.Utils.ExceptionMessage, and the methods then return False or an empty string. Call
' Shutdown last, because it disposes the form that every handler uses.
Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports System.Web
Imports System.ComponentModel.Design

Imports CyvaTor
Imports System.Data          ' Database access


Public Class NewControlSpy

#Region "Variables and constants"
    Private dteMain As EnvDTE.DTE
    Private addinMain As EnvDTE.AddIn
    Private oAppSettings_HKCU As CyvaTor.CAppSettings
    Private oAppSettings_HKLM As CyvaTor.CAppSettings

    Private oDbServer As Globals.DbServer
    Private oWorkspace As DAO.Workspace
    ''' <summary>
    ''' HandleSelectedControl looks up the designer from this window, which is fixed at construction
    ''' and does not follow later window changes.
    ''' </summary>
    Private m_wndActiveWindow As EnvDTE.Window
#End Region

#Region "Properties and events"
    ''' <summary>
    ''' Declared WithEvents so that m_frmX_ApplyChanges receives the form's ApplyChanges event.
    ''' </summary>
    Private WithEvents m_frmX As NewControlSpyForm

    Public Shadows Event ApplyChanges(ByVal ControlName As String)
#End Region

#Region "Constructor and destructor"
    Public Sub New(ByVal DteObject As EnvDTE.DTE, _
                   ByVal AddinObject As EnvDTE.AddIn, _
                   ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, _
                   ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, _
                   ByVal DbServerObject As Globals.DbServer, _
                   ByVal csWorkspace As DAO.Workspace, _
                   ByVal WindowObject As EnvDTE.Window)

        Me.dteMain = DteObject
        Me.addinMain = AddinObject
        Me.oAppSettings_HKCU = AppSettingsObject_HKCU
        Me.oAppSettings_HKLM = AppSettingsObject_HKLM
        Me.oDbServer = DbServerObject
        Me.oWorkspace = csWorkspace
        Me.m_wndActiveWindow = WindowObject

        ' The form is created once here and reused for every call; Shutdown disposes it.
        Me.m_frmX = New NewControlSpyForm(Me.dteMain, Me.addinMain, Me.oAppSettings_HKCU, Me.oAppSettings_HKLM, Me.oDbServer, Me.oWorkspace)
    End Sub

    ''' <summary>
    ''' Disposes the form and clears the reference. A second call does nothing, because of the
    ''' Nothing check.
    ''' </summary>
    Public Sub Shutdown()
        If Not Me.m_frmX Is Nothing Then Me.m_frmX.Dispose()
        Me.m_frmX = Nothing
    End Sub
#End Region

#Region "Public functions"
    ''' <summary>
    ''' Returns the form's result for the component. It returns False when the component is Nothing
    ''' or when the form throws.
    ''' </summary>
    Public Function HandleNewControl(ByRef NewControl As System.ComponentModel.IComponent, _
                            ByVal oDesignerHost As IDesignerHost) As Boolean
        Dim bX As Boolean = False

        ' A Nothing component skips processing, so bX keeps its initial False.
        If NewControl Is Nothing Then
        Else
            Try
                bX = Me.m_frmX.HandleNewControl(NewControl, oDesignerHost)

            Catch eX As Exception
                Globals.Utils.ExceptionMessage("Exception while processing the newly added control.", eX)
            End Try
        End If

        Return bX

    End Function

    ''' <summary>
    ''' Returns the form's string for the single selected component, passing bSelectName through. It
    ''' returns an empty string when there is no designer, more than one control is selected, there
    ''' is no primary selection, or an exception occurs.
    ''' </summary>
    Public Function HandleSelectedControl(Optional ByVal bSelectName As Boolean = True) As String
        Dim sX As String = ""
        Dim designerX As IDesignerHost = Nothing
        Dim objX As IComponent
        Dim objSelectionService As ISelectionService = Nothing

        Try
            designerX = SyvoRix.CodeSMART2008_2K5.Various.SubsystemDesigner.DesignerHelper.GetDesignerHost(Me.m_wndActiveWindow)
            If designerX Is Nothing = False Then
                objX = Nothing

                ' Check whether there's more than one control selected simultaneously:
                Try
                    ' The service is requested by assembly-qualified type name. Any failure leaves
                    ' objSelectionService as Nothing, and no multi-selection check is made then.
                    objSelectionService = DirectCast(designerX.GetService(Type.GetType("System.ComponentModel.Design.ISelectionService,System")), ISelectionService)
                Catch eX As Exception
                    ' Ignore
                End Try

                If objSelectionService Is Nothing = False Then
                    ' Two or more selected controls show the warning and return an empty string. A
                    ' count of 0 or 1 carries on to read the primary selection.
                    If objSelectionService.SelectionCount > 1 Then
                        MsgBox("The requested operation cannot be performed on multiple selected controls." & vbCrLf & _
                                "Please make sure you select only one control at the time and try again.", _
                                MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, _
                                "CodeSMART")
                        Return sX
                    End If
                End If

                ' If the selection service is Nothing, or the primary selection is not an
                ' IComponent, this throws and the catch leaves objX Nothing, so the result stays
                ' empty.
                Try
                    ' Get the selected component
                    objX = DirectCast(objSelectionService.PrimarySelection, IComponent)

                Catch eX As Exception
                    objX = Nothing
                End Try

                If objX Is Nothing = False Then
                    sX = Me.m_frmX.HandleSelectedControl(objX, designerX, bSelectName)
                End If
            End If
        Catch eX As Exception
            Globals.Utils.ExceptionMessage("Exception while processing the selected control.", eX)
        End Try

        Return sX
    End Function
#End Region

#Region "Private functions"
    ''' <summary>
    ''' Replaces the designer's current selection with only the given component. It returns without
    ''' effect when either argument is Nothing, and it ignores any failure from the service.
    ''' </summary>
    Private Sub SelectControl(ByVal NewControl As System.ComponentModel.IComponent, _
                              ByVal oDesignerHost As IDesignerHost)
        Dim selectionService As ISelectionService

        If oDesignerHost Is Nothing OrElse NewControl Is Nothing Then
            Exit Sub
        End If

        Try
            selectionService = DirectCast(oDesignerHost.GetService(Type.GetType("System.ComponentModel.Design.ISelectionService,System")), ISelectionService)
            selectionService.SetSelectedComponents(New Object() {NewControl}, SelectionTypes.Replace)

        Catch eX As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Relays the form's event unchanged, with the same control name.
    ''' </summary>
    Private Sub m_frmX_ApplyChanges(ByVal ControlName As String) Handles m_frmX.ApplyChanges
        RaiseEvent ApplyChanges(ControlName)

    End Sub

End Class

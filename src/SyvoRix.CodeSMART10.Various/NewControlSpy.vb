' Passes Windows Forms designer components, either newly added or currently selected, to a
' NewControlSpyForm that the constructor builds from the stored environment, settings, database
' and workspace objects. HandleNewControl gets its component from the caller.
' HandleSelectedControl finds its component through the stored window's designer host and
' selection service. Both report exceptions through Globals.Utils.ExceptionMessage instead of
' throwing. The form's ApplyChanges event is re-raised here, and Shutdown disposes the form, so it
' comes after the last handler call.
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports ACS = SyvoRix.CodeSMART10.Globals.Configuration
Imports EnvDTE
Imports EnvDTE80
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Imports CSC = SyvoRix.CodeSMART10.Globals.Constants
Imports EAT = SyvoRix.CodeSMART10.Globals.EAxViewTypes
Imports ELF = SyvoRix.CodeSMART10.Globals.ELogFiles
Imports ESC = SyvoRix.CodeSMART10.Globals.EStatusCodes
Imports ECV = SyvoRix.CodeSMART10.Globals.ELoggingCodeView
Imports ET = SyvoRix.CodeSMART10.Globals.EValueTypes
Imports EVT = SyvoRix.CodeSMART10.Globals.EVsTexts

Public Class NewControlSpy

#Region "Declarations"

	Private dteMain As DTE2
	Private addinMain As AddIn
	Private oAppSettings_HKCU As DraraRen.CAppSettings
	Private oAppSettings_HKLM As DraraRen.CAppSettings
	Private oDbServer As Globals.DbServer
	Private oWorkspace As DAO.Workspace
	''' <summary>
	''' HandleSelectedControl gets the designer host from this window, so selection handling always
	''' targets the window given to the constructor.
	''' </summary>
	Private m_wndActiveWindow As Window		' Used in verbose error messages
	''' <summary>
	''' WithEvents wires m_frmX_ApplyChanges to the form; assigning Nothing in Shutdown detaches
	''' that handler.
	''' </summary>
	Private WithEvents m_frmX As NewControlSpyForm
#End Region


	Public Sub New(ByVal DteObject As DTE2, _
								 ByVal AddinObject As AddIn, _
 								 ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, _
								 ByVal AppSettingsObject_HKLM As DraraRen.CAppSettings, _
								 ByVal DbServerObject As Globals.DbServer, _
								 ByVal csWorkspace As DAO.Workspace, _
								 ByVal WindowObject As Window)

		dteMain = DteObject
		addinMain = AddinObject
		oAppSettings_HKCU = AppSettingsObject_HKCU
		oAppSettings_HKLM = AppSettingsObject_HKLM
		oDbServer = DbServerObject
		oWorkspace = csWorkspace
		m_wndActiveWindow = WindowObject
		m_frmX = New NewControlSpyForm(dteMain, addinMain, oAppSettings_HKCU, oAppSettings_HKLM, oDbServer, oWorkspace)
	End Sub
#Region " Shutdown "
	Public Sub Shutdown()
		If Not m_frmX Is Nothing Then
			m_frmX.Dispose()
		End If
		m_frmX = Nothing
	End Sub
#End Region
	''' <summary>
	''' Returns False without calling the form for a null component, and also when the form's
	''' handler throws, because bRet keeps its initial False.
	''' </summary>
	Public Function HandleNewControl(ByRef NewControl As IComponent, _
 																	 ByVal oDesignerHost As IDesignerHost) As Boolean
		Dim bRet As Boolean = False
		If NewControl Is Nothing Then
			Return False
		End If
		Try
			bRet = m_frmX.HandleNewControl(NewControl, oDesignerHost)

		Catch ex As Exception
			Globals.Utils.ExceptionMessage("Exception while processing the newly added control.", ex)
		End Try
		Return bRet
	End Function
	''' <summary>
	''' Returns the form's result for the single primary selection, or an empty string when there is
	''' no designer host, more than one component is selected, nothing is selected, or an exception
	''' occurs.
	''' </summary>
	Public Function HandleSelectedControl(Optional ByVal bSelectName As Boolean = True) As String

		Dim s As String = ""

		Dim oDesignerHost As IDesignerHost = Nothing

		Try
			oDesignerHost = SubsystemDesigner.DesignerHelper.GetDesignerHost(m_wndActiveWindow)
            If Not oDesignerHost Is Nothing Then
                Dim NewControl As IComponent
                Dim selectService As ISelectionService = Nothing
                NewControl = Nothing
                Try
                    ' A failure to resolve the service leaves selectService as Nothing instead of
                    ' ending the method.
                    selectService = oDesignerHost.GetService(Type.GetType("System.ComponentModel.Design.ISelectionService,System"))
                Catch
                End Try
                If Not (selectService Is Nothing) Then
                    ' Only a count above one is refused; with zero or one selected the method goes
                    ' on to PrimarySelection.
                    If selectService.SelectionCount > 1 Then
                        MsgBox("The requested operation cannot be performed on multiple selected controls." & ChrW(13) & ChrW(10) & "Please make sure you select only one control at the time and try again.", MsgBoxStyle.Exclamation, "CodeSMART")
                        Return (s)
                    End If
                End If
                ' When selectService is Nothing this read throws, and the catch gives the same
                ' empty-string result as having no primary selection.
                Try
                    NewControl = selectService.PrimarySelection
                Catch
                    NewControl = Nothing
                End Try
                If Not NewControl Is Nothing Then
                    Return m_frmX.HandleSelectedControl(NewControl, oDesignerHost, bSelectName)
                End If
            End If


		Catch ex As Exception
			Globals.Utils.ExceptionMessage("Exception while processing the selected control.", ex)
		End Try
		Return s
	End Function
	''' <summary>
	''' Makes NewControl the only selected component by replacing the whole selection; any failure,
	''' including a missing selection service, is ignored.
	''' </summary>
	Private Sub SelectControl(ByVal NewControl As IComponent, ByVal oDesignerHost As IDesignerHost)
		If Not oDesignerHost Is Nothing Then
			If Not (NewControl Is Nothing) Then
				Try
					Dim selectService As ISelectionService = oDesignerHost.GetService(Type.GetType("System.ComponentModel.Design.ISelectionService,System"))
					selectService.SetSelectedComponents(New [Object]() {NewControl}, SelectionTypes.Replace)
				Catch
				End Try
			End If

		End If
	End Sub
#Region "Custom events"
	''' <summary>
	''' Raised with the control name each time the wrapped form raises its own ApplyChanges.
	''' </summary>
	Public Event ApplyChanges(ByVal ControlName As String)
	Private Sub m_frmX_ApplyChanges(ByVal ControlName As String) Handles m_frmX.ApplyChanges
		RaiseEvent ApplyChanges(ControlName)
	End Sub
#End Region

End Class

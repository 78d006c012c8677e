' Lets a separate tab-order designer edit the tab order of the controls on the active form
' designer, then writes the result back. SetTabOrder caches the window's IDesignerHost in m_DesX
' and initializes the tab-order designer. It then uses LoadControls to send the designer one entry
' per eligible component, each with its text, TabIndex and position. After that the designer
' drives everything through events: ReloadControls rebuilds the list with new filters,
' SelectControl selects a component through ISelectionService, and ApplyOrder reads the edited
' list back and sets TabIndex and TabStop. m_DesX and oTabOrder are the shared state, and ShutDown
' releases both.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility
Imports CytaTra

Namespace SubsystemDesigner
Public Class TabOrder
    ''' <summary>
    ''' Registry subkey, under the HKCU settings object, that holds the OnlyTabStop and ShowLabels
    ''' flags read by SetTabOrder.
    ''' </summary>
    Private Const S_REG_TAB_ORDER_KEY As String = "Designer Tools\TabDesigner"

    ''' <summary>
    ''' Shown in two cases: when the designer holds only its root component, and when the tab-order
    ''' designer reports no listable controls after loading.
    ''' </summary>
    Private Const S_NO_CONTROLS As String = "The current designer doesn't contain any controls - cannot use this tool."
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive its ReloadControls, SelectControl
    ''' and ApplyOrder events; it exists from SetTabOrder until ShutDown.
    ''' </summary>
    Private WithEvents oTabOrder As CytaTra.CTabOrderDesigner

    ' CodeSMART objects
    Private m_DesX As IDesignerHost
    Private dteMain As EnvDTE.DTE
    Private oAppSettings_HKCU As CyvaTor.CAppSettings

    ''' <summary>
    ''' Window whose designer host SetTabOrder looks up; every later lookup, selection and property
    ''' write goes through the host cached in m_DesX.
    ''' </summary>
    Private m_wndActiveWindow As EnvDTE.Window
    ''' <summary>
    ''' Only compared with zero: a positive value makes ApplyOrder show the evaluation warning
    ''' before applying, without blocking the apply.
    ''' </summary>
    Private m_iTimes As Integer
    ''' <summary>
    ''' Set by LoadControls when the tab-order designer reports no controls, and checked by
    ''' SetTabOrder so it can stop before GetOption.
    ''' </summary>
    Private m_bHasNoControls As Boolean

    ''' <summary>
    ''' Only stores the references; no designer work happens until SetTabOrder.
    ''' </summary>
    Public Sub New(ByVal DteObject As EnvDTE.DTE, _
                   ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, _
                   ByVal WindowObject As EnvDTE.Window, _
                   ByVal iTimes As Integer)

        dteMain = DteObject
        oAppSettings_HKCU = AppSettingsObject_HKCU
        m_wndActiveWindow = WindowObject
        m_iTimes = iTimes
        m_bHasNoControls = False
    End Sub

    ''' <summary>
    ''' Starts a session only while m_DesX is Nothing, so repeated calls do nothing until ShutDown
    ''' or a failure clears it. The steps run in a fixed order: get the host, Init the tab-order
    ''' designer with the root's name, read the two filters, fill the list with LoadControls, then
    ''' call GetOption.
    ''' </summary>
    Public Sub SetTabOrder()
        Dim sName As String
        If m_DesX Is Nothing Then
            Try
                m_DesX = DesignerHelper.GetDesignerHost(m_wndActiveWindow)
                If Not m_DesX Is Nothing Then
                    ' The root component sits in the container too and LoadControls skips it, so a
                    ' count of 1 leaves nothing to order.
                    If m_DesX.Container.Components.Count > 1 Then

                        Dim bOnlyWithTabStop As Boolean
                        Dim bShowLabels As Boolean

                        sName = ""
                        Try
                            ' The root's trimmed name is handed to Init; a failed lookup leaves
                            ' the name empty.
                            sName = System.ComponentModel.TypeDescriptor.GetComponentName(m_DesX.RootComponent).Trim()
                        Catch
                            sName = ""
                        End Try

                        oTabOrder = New CtabOrderDesigner

                        oTabOrder.Init(dteMain, oAppSettings_HKCU, sName)
                        With oAppSettings_HKCU
                            ' Both flags are read with 1 as the default argument, and the returned
                            ' value is converted to Boolean on assignment.
                            bOnlyWithTabStop = .GetSetting(S_REG_TAB_ORDER_KEY, "OnlyTabStop", 1)
                            bShowLabels = .GetSetting(S_REG_TAB_ORDER_KEY, "ShowLabels", 1)
                        End With

                        LoadControls(bOnlyWithTabStop, bShowLabels)
                        If m_bHasNoControls Then
                            MsgBox(S_NO_CONTROLS, MsgBoxStyle.Exclamation, "CodeSMART")
                            Exit Sub
                        End If
                        ' Called only after the list is complete and known to be non-empty.
                        oTabOrder.GetOption()
                    Else
                        MsgBox(S_NO_CONTROLS, MsgBoxStyle.Exclamation, "CodeSMART")
                    End If
                End If
            Catch ex As Exception
                ' Any failure clears m_DesX, so the next SetTabOrder call starts over instead of
                ' doing nothing.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CodeSMART")
                m_DesX = Nothing
                Exit Sub
            End Try
            ' m_DesX is still Nothing here only when GetDesignerHost found no designer for the
            ' window.
            If m_DesX Is Nothing Then
                MsgBox("A designer window must be active when using this tool.", MsgBoxStyle.Information, "CodeSMART")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless a tab-order designer exists; m_DesX is cleared together with it so
    ''' SetTabOrder can start a new session.
    ''' </summary>
    Public Sub ShutDown()
        If Not oTabOrder Is Nothing Then
            oTabOrder.Shutdown()
            oTabOrder = Nothing
            m_DesX = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Feeds the tab-order designer one entry per qualifying component. A component qualifies when
    ''' it is not the root, has a TabIndex property that is browsable and reads as a non-negative
    ''' Short, and passes the label and TabStop filters. Each entry carries the name, display text,
    ''' TabIndex and a position summed over the enclosing containers. The ByRef flags are only read
    ''' here. The loop ends with FinishedAdding, after which HasNoControls is recorded.
    ''' </summary>
    Private Sub LoadControls(ByRef OnlyWithTabStop As Boolean, _
                             ByRef ShowLabels As Boolean)
        Dim bIsTabStop As Boolean
        Dim bIsContainer As Boolean
        Dim oControl As Control
        Dim oComponent As IComponent
        Dim i As Short
        Dim oDHelper As DesignerHelper
        Dim iParentLeft As Integer
        Dim iParentTop As Integer
        Dim ctParent As Control
        Dim sText As String = ""
        Dim sTypeName As String = ""

        oDHelper = New DesignerHelper()
        If Not m_DesX Is Nothing Then
            If m_DesX.Container.Components.Count > 0 Then
                For Each oComponent In m_DesX.Container.Components
                    ' Offsets restart at zero for each component. A component that is not a
                    ' Control fails the cast below; the empty Catch swallows the error and the
                    ' component keeps a zero offset.
                    iParentLeft = 0
                    iParentTop = 0
                    If Not m_DesX.RootComponent Is oComponent AndAlso _
                       oDHelper.HasProperty(oComponent, "TabIndex") Then
                        Try
                            oControl = CType(oComponent, Control)
                            ctParent = oControl.Parent
                            Try
                                ' A control with no parent makes GetClassName throw on Nothing,
                                ' which empties the type name and ends the walk before it starts.
                                sTypeName = System.ComponentModel.TypeDescriptor.GetClassName(ctParent)
                            Catch
                                sTypeName = ""
                            End Try
                            ' Every enclosing container's Left/Top is added, and not the
                            ' Form's. For example, a button at (10,20) in a panel at (100,50) is
                            ' listed at (110,70).
                            Do While sTypeName.Length > 0 AndAlso _
                                Not sTypeName.ToLower.Equals("system.windows.forms.form")
                                iParentLeft += ctParent.Left
                                iParentTop += ctParent.Top
                                ' A root that is not a Form, such as a UserControl, has its own
                                ' Left and Top added before the walk stops here.
                                If ctParent Is m_DesX.RootComponent Then Exit Do
                                ctParent = ctParent.Parent
                                Try
                                    sTypeName = System.ComponentModel.TypeDescriptor.GetClassName(ctParent)
                                Catch
                                    sTypeName = ""
                                End Try
                            Loop
                        Catch
                        End Try
                        If oDHelper.IsPropertyBrowsable(oComponent, "TabIndex") = 1 Then
                            'test on TabIndex just to make sure for controls who hide this property
                            '(e.g. class Panel in DataDynamics ActiveReports)
                            i = -1
                            Try
                                ' TabIndex is read into a Short; a value that fails to read or
                                ' convert leaves -1, which drops the component.
                                i = oDHelper.GetPropertyValue(oComponent, "TabIndex")
                            Catch ex As Exception
                                i = -1
                            End Try

                            If i > -1 Then
                                Try
                                    ' Text is preferred and Caption is the fallback. An empty or
                                    ' unreadable result becomes N/A, including when the value is
                                    ' Nothing and Length throws.
                                    sText = oDHelper.GetPropertyValue(oComponent, "Text")
                                    If sText.Length = 0 Then
                                        sText = oDHelper.GetPropertyValue(oComponent, "Caption")
                                    End If
                                    If sText.Length = 0 Then
                                        sText = "N/A"
                                    End If
                                Catch ex As Exception
                                    sText = "N/A"
                                End Try
                                Try
                                    ' The exact class name picks the branch below; an unreadable
                                    ' name is empty and falls to Case Else.
                                    sTypeName = System.ComponentModel.TypeDescriptor.GetClassName(oComponent)
                                Catch ex As Exception
                                    sTypeName = ""
                                End Try

                                ' The first argument to AddItemToList is the tab-stop flag. Labels
                                ' and group boxes always pass False and then True; in Case Else
                                ' the second argument is False only for controls whose TabStop is
                                ' browsable.
                                Select Case sTypeName.ToLower
                                    Case "system.windows.forms.label"

                                        'processing labels
                                        If ShowLabels Then
                                            oTabOrder.AddItemToList(False, _
                                                                    True, _
                                                                    oDHelper.GetPropertyValue(oComponent, "Name"), _
                                                                    sText, _
                                                                    i, _
                                                                    iParentLeft + CType(oDHelper.GetPropertyValue(oComponent, "Left"), Integer), _
                                                                    iParentTop + CType(oDHelper.GetPropertyValue(oComponent, "Top"), Integer))
                                        End If

                                    ' Group boxes are listed regardless of either filter.
                                    Case "system.windows.forms.groupbox"

                                        'processing groupboxes
                                        oTabOrder.AddItemToList(False, _
                                                                True, _
                                                                oDHelper.GetPropertyValue(oComponent, "Name"), _
                                                                sText, _
                                                                i, _
                                                                iParentLeft + CType(oDHelper.GetPropertyValue(oComponent, "Left"), Integer), _
                                                                iParentTop + CType(oDHelper.GetPropertyValue(oComponent, "Top"), Integer))

                                    Case Else

                                        'others (normal controls, frames, panels etc)
                                        bIsTabStop = False
                                        ' With OnlyWithTabStop on, a control whose browsable
                                        ' TabStop is False is dropped unless it is one of the five
                                        ' container types below, and a control whose TabStop is
                                        ' missing or hidden is dropped outright. With the filter
                                        ' off, every such control is listed.
                                        If oDHelper.HasProperty(oComponent, "TabStop") Then
                                            If oDHelper.IsPropertyBrowsable(oComponent, "TabStop") = 1 Then
                                                bIsTabStop = CType(oDHelper.GetPropertyValue(oComponent, "TabStop"), Boolean)
                                                If Not bIsTabStop Then
                                                    If OnlyWithTabStop Then
                                                        ' The five empty cases leave the Select, so these
                                                        ' containers still reach AddItemToList.
                                                        Select Case sTypeName.ToLower
                                                            Case "system.windows.forms.flowlayoutpanel"
                                                            Case "system.windows.forms.panel"
                                                            Case "system.windows.forms.splitcontainer"
                                                            Case "system.windows.forms.tabcontrol"
                                                            Case "system.windows.forms.tablelayoutpanel"
                                                            Case Else
                                                                'skip components without tab stop except containers
                                                                Continue For
                                                        End Select
                                                    End If
                                                End If
                                                oTabOrder.AddItemToList(bIsTabStop, _
                                                                        False, _
                                                                        oDHelper.GetPropertyValue(oComponent, "Name"), _
                                                                        sText, _
                                                                        i, _
                                                                        iParentLeft + CType(oDHelper.GetPropertyValue(oComponent, "Left"), Integer), _
                                                                        iParentTop + CType(oDHelper.GetPropertyValue(oComponent, "Top"), Integer))
                                            Else
                                                If Not OnlyWithTabStop Then
                                                    oTabOrder.AddItemToList(bIsTabStop, _
                                                                            True, _
                                                                            oDHelper.GetPropertyValue(oComponent, "Name"), _
                                                                            sText, _
                                                                            i, _
                                                                            iParentLeft + CType(oDHelper.GetPropertyValue(oComponent, "Left"), Integer), _
                                                                            iParentTop + CType(oDHelper.GetPropertyValue(oComponent, "Top"), Integer))
                                                End If
                                            End If
                                        Else
                                            If Not OnlyWithTabStop Then
                                                oTabOrder.AddItemToList(bIsTabStop, _
                                                                        True, _
                                                                        oDHelper.GetPropertyValue(oComponent, "Name"), _
                                                                        sText, _
                                                                        i, _
                                                                        iParentLeft + CType(oDHelper.GetPropertyValue(oComponent, "Left"), Integer), _
                                                                        iParentTop + CType(oDHelper.GetPropertyValue(oComponent, "Top"), Integer))
                                            End If
                                        End If
                                End Select
                            End If
                        End If
                    End If
                Next

                ' Called once after the loop and before HasNoControls is read.
                oTabOrder.FinishedAdding()
                If oTabOrder.HasNoControls Then
                    m_bHasNoControls = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the edited list by position, from 1 to ListCount, and writes each entry to the
    ''' designer at once; the name and index variables are reset before each GetNewOrder call.
    ''' </summary>
    Private Sub ApplyNewTabOrder()
        Dim sControl As String = ""
        Dim i As Short
        Dim sIndex As Short
        Dim bTabStop As Boolean

        Dim iListCount As Short = oTabOrder.ListCount()
        For i = 1 To iListCount
            sControl = ""
            sIndex = 0
            oTabOrder.GetNewOrder(i, sControl, sIndex, bTabStop)
            SetControlTabOrder(sControl, sIndex, bTabStop)
        Next i
    End Sub

    ''' <summary>
    ''' Finds the component by name in the designer's container and sets its values through
    ''' PropertyDescriptor.SetValue, the way the designer itself edits properties. A blank name, or
    ''' a name that is not found, changes nothing.
    ''' </summary>
    Private Sub SetControlTabOrder(ByVal ControlName As String, _
                                   ByVal Index As Short, _
                                   ByVal TabStop As Boolean)
        Dim oComponent As IComponent

        If Not m_DesX Is Nothing Then
            If ControlName.Trim.Length = 0 Then
                Exit Sub
            End If

            oComponent = Nothing
            Try
                oComponent = m_DesX.Container.Components.Item(ControlName)
            Catch
                oComponent = Nothing
            End Try

            If Not oComponent Is Nothing Then
                ' The entries LoadControls supplied all came from components with a TabIndex
                ' property; TabStop, below, may be absent and is then skipped.
                System.ComponentModel.TypeDescriptor.GetProperties(oComponent).Item("TabIndex").SetValue(oComponent, Index)
                Dim pdTabStop As PropertyDescriptor = System.ComponentModel.TypeDescriptor.GetProperties(oComponent).Item("TabStop")
                If Not pdTabStop Is Nothing Then
                    pdTabStop.SetValue(oComponent, TabStop)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-runs LoadControls with the flags the tab-order designer passes, so filter changes refresh
    ''' its list.
    ''' </summary>
    Private Sub oTabOrder_ReloadControls(ByRef OnlyWithTabStop As Boolean, _
                                         ByRef ShowLabels As Boolean) Handles oTabOrder.ReloadControls
        LoadControls(OnlyWithTabStop, ShowLabels)
    End Sub

    Private Sub oTabOrder_SelectControl(ByRef Name As String) Handles oTabOrder.SelectControl
        Dim oComponent As IComponent
        Dim oSSrv As ISelectionService

        If Not m_DesX Is Nothing Then
            oComponent = Nothing
            Try
                oComponent = m_DesX.Container.Components.Item(Name)
            Catch
                oComponent = Nothing
            End Try

            If Not oComponent Is Nothing Then
                Try
                    ' The selection service is looked up by its assembly-qualified type name; a
                    ' missing service or any other failure is ignored, leaving the selection
                    ' unchanged.
                    oSSrv = CType(m_DesX.GetService(Type.GetType("System.ComponentModel.Design.ISelectionService,System")), ISelectionService)
                    oSSrv.SetSelectedComponents(New Object() {oComponent}, SelectionTypes.Replace)
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    Private Sub oTabOrder_ApplyOrder() Handles oTabOrder.ApplyOrder
        Dim sMsg As String

        ' The active document must be writable before any property is changed; otherwise the
        ' standard source-control message is shown and nothing is applied.
        If Not IdeSupport.InsureDocumentIsModifiable(dteMain, dteMain.ActiveDocument) Then
            MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
            Exit Sub
        End If

        Dim oAppSettings As New CyvaTor.CSuppGlobal
        ' The warning does not stop the apply that follows.
        If m_iTimes > 0 Then
            sMsg = "This feature is available two times per session in the evaluation version."
            oAppSettings.ShowWarning(sMsg)
        End If
        applyNewTabOrder()
    End Sub
End Class
End Namespace

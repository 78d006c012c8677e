' Runs a tab-order editing session for the active form designer. SetTabOrder gets the designer
' host from the window and creates a CTabOrderDesigner. It reads two settings (tab-stop filter and
' label display) from the HKCU store, fills the list through LoadControls, then calls GetOption.
' The tab-order object then raises events back into this class: ReloadControls refills the list
' with new flags, SelectControl selects a named component in the designer, and ApplyOrder writes
' each entry's TabIndex and TabStop back to the components. m_DesX is the shared session state:
' SetTabOrder does nothing while it is set, and only ShutDown clears it.
Imports SyvoRix.VS10X.CS10Support
Namespace SubsystemDesigner
Public Class TabOrder

    ''' <summary>
    ''' Designer host of the session. It is set once by SetTabOrder, and every later handler works
    ''' against it, so ShutDown must run before a new session can start.
    ''' </summary>
    Private m_DesX As System.ComponentModel.Design.IDesignerHost
    Private dteMain As EnvDTE80.DTE2
    Private oAppSettings_HKCU As DraraRen.CAppSettings
    Private m_wndActiveWindow As EnvDTE.Window
    Private m_iTimes As Integer
    ''' <summary>
    ''' Copied from the tab-order object's HasNoControls at the end of every LoadControls call.
    ''' SetTabOrder checks it to stop with a message instead of showing options.
    ''' </summary>
    Private m_bHasNoControls As Boolean

    Private Const S_REG_TAB_ORDER_KEY As String = "Designer Tools\TabDesigner"

    Private Const S_NO_CONTROLS As String = "The current designer doesn't contain any controls - cannot use this tool."


    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive ReloadControls, SelectControl and
    ''' ApplyOrder.
    ''' </summary>
    Private WithEvents oTabOrder As WelsaZo.CTabOrderDesigner
    '---------------------------------------------------
    '---------------------------------------------------
    Public Sub New(ByVal DteObject As EnvDTE80.DTE2, ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, ByVal WindowObject As EnvDTE.Window, ByVal iTimes As Integer)
        dteMain = DteObject
        oAppSettings_HKCU = AppSettingsObject_HKCU
        m_wndActiveWindow = WindowObject
        m_iTimes = iTimes
        m_bHasNoControls = False
    End Sub
    '---------------------------------------------------
    '---------------------------------------------------
    Public Sub SetTabOrder()
        Dim bOnlyWithTabStop As Boolean
        Dim bLabels As Boolean
        If m_DesX Is Nothing Then
            Try
                ' If the window yields no host, m_DesX stays Nothing and the message after the Try
                ' is shown.
                m_DesX = DesignerHelper.GetDesignerHost(m_wndActiveWindow)
                If Not m_DesX Is Nothing Then

                    ' The root component is counted in Components, so a count of 1 means the
                    ' designer holds only the form itself and there is nothing to order.
                    If m_DesX.Container.Components.Count > 1 Then

                        Dim sFormName As String = ""
                        Try
                            sFormName = System.ComponentModel.TypeDescriptor.GetComponentName(m_DesX.RootComponent).Trim
                        Catch
                            ' A root whose name cannot be read still gets a session, with an empty
                            ' name passed to Init.
                            sFormName = ""
                        End Try

                        oTabOrder = New WelsaZo.CTabOrderDesigner
                        oTabOrder.Init(dteMain, oAppSettings_HKCU, sFormName)
                        ' The default passed for both settings is 1, which CBool turns into True,
                        ' so the filter and labels are on unless stored otherwise.
                        bOnlyWithTabStop = CBool(oAppSettings_HKCU.GetSetting(S_REG_TAB_ORDER_KEY, "OnlyTabStop", 1))
                        bLabels = CBool(oAppSettings_HKCU.GetSetting(S_REG_TAB_ORDER_KEY, "ShowLabels", 1))
                        LoadControls(bOnlyWithTabStop, bLabels)
                        ' Components can exist without any of them qualifying for the list, for
                        ' example when every one lacks TabIndex. In that case the session ends
                        ' here, before GetOption.
                        If m_bHasNoControls Then
                            MsgBox(S_NO_CONTROLS, MsgBoxStyle.Exclamation, "CodeSMART")
                            Exit Sub
                        End If
                        oTabOrder.GetOption()
                    Else
                        MsgBox(S_NO_CONTROLS, MsgBoxStyle.Exclamation, "CodeSMART")
                    End If

                End If
            Catch ex As Exception
                ' Errors from any step, including LoadControls, end up here. m_DesX may already be
                ' set by then, so further SetTabOrder calls do nothing until ShutDown.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CodeSMART")
                Exit Sub
            End Try
            If m_DesX Is Nothing Then
                MsgBox("A designer window must be active when using this tool.", MsgBoxStyle.Information, "CodeSMART")
            End If
        End If
    End Sub

    Public Sub ShutDown()
        If Not oTabOrder Is Nothing Then
            oTabOrder.Shutdown()
            oTabOrder = Nothing
        End If
        ' m_DesX is always cleared, so SetTabOrder can run again
        ' afterwards.
        m_DesX = Nothing

    End Sub
    '----------------------------------------
    '----------------------------------------
    Private Sub LoadControls(ByRef OnlyWithTabStop As Boolean, ByRef ShowLabels As Boolean)
        ' Adds one list entry per non-root component that has a readable, non-negative TabIndex.
        ' It then adds the selected component and calls FinishedAdding. The two ByRef flags are
        ' only read here.
        Dim sText As String = ""
        Dim iOrder As Short
        Dim oComponent2 As System.ComponentModel.IComponent
        Dim oCol As Control
        Dim bEditMode As Boolean
        Dim sControl As String = ""
        Dim sControlLower As String
        Dim oDesignerHelper As New DesignerHelper
        Dim lAddLeft As Integer
        Dim lAddTop As Integer

        If m_DesX Is Nothing OrElse m_DesX.Container.Components.Count = 0 Then Exit Sub

        Dim oComponent As System.ComponentModel.IComponent


        For Each oComponent In m_DesX.Container.Components

            ' Offsets restart at zero for each component, so parent positions never carry over
            ' from the previous one.
            lAddLeft = 0
            lAddTop = 0
            If Not m_DesX.RootComponent Is oComponent Then
                ' Components without a TabIndex property are never listed.
                If Not oDesignerHelper.HasProperty(oComponent, "TabIndex") Then Continue For
                ' keep full left top counts
                Try
                    ' Every enclosing container's Left/Top is added, and not the form's. For
                    ' example, a button at (10,5) inside a group box at (20,40) is listed at
                    ' (30,45).
                    oCol = CType(oComponent, Control).Parent
                    Try
                        sControl = System.ComponentModel.TypeDescriptor.GetClassName(oCol)
                    Catch
                        sControl = ""
                    End Try
                    ' Walks up the parents until a class name cannot be read, a plain Form is
                    ' reached, or the designer root is reached. If the component is not a Control,
                    ' the cast throws, the outer Catch swallows it, and both offsets stay 0.
                    Do While sControl.Length > 0
                        If sControl.ToLower.Equals("system.windows.forms.form") Then Exit Do
                        lAddLeft += (oCol).Left
                        lAddTop += (oCol).Top
                        ' When the root is not a Form, for example a user control, its own Left
                        ' and Top are added before the walk stops.
                        If oCol Is m_DesX.RootComponent Then Exit Do
                        oCol = oCol.Parent
                        Try
                            sControl = System.ComponentModel.TypeDescriptor.GetClassName(oCol)
                        Catch
                            sControl = ""
                        End Try
                    Loop

                Catch
                End Try

                ' Only a browsability result of exactly 1 lets the component through. Any other
                ' value skips it.
                If oDesignerHelper.IsPropertyBrowsable(oComponent, "TabIndex") = 1 Then
                    iOrder = -1
                    Try
                        iOrder = CType(oDesignerHelper.GetPropertyValue(oComponent, "TabIndex"), Short)
                    Catch ex As Exception
                        ' An unreadable TabIndex becomes -1, and the check below then drops the
                        ' component.
                        iOrder = -1
                    End Try
                    If iOrder > -1 Then
                        Try
                            ' Text is tried first, then Caption. If both are empty, or reading
                            ' either one fails, the entry shows "N/A".
                            sText = oDesignerHelper.GetPropertyValue(oComponent, "Text")
                            If sText.Length = 0 Then
                                sText = oDesignerHelper.GetPropertyValue(oComponent, "Caption")
                            End If
                            If sText.Length = 0 Then
                                sText = "N/A"
                            End If
                        Catch ex As Exception
                            sText = "N/A"
                        End Try
                        Try
                            sControl = System.ComponentModel.TypeDescriptor.GetClassName(oComponent)
                        Catch ex As Exception
                            sControl = ""
                        End Try
                        sControlLower = sControl.ToLower
                        Select Case sControlLower
                            ' Labels are listed only when ShowLabels is set. Group boxes are
                            ' always listed. Both get False and True as the first two arguments,
                            ' whatever their TabStop.
                            Case "system.windows.forms.label"
                                If ShowLabels Then
                                    oTabOrder.AddItemToList(False, True, oDesignerHelper.GetPropertyValue(oComponent, "Name"), sText, iOrder, lAddLeft + CType(oDesignerHelper.GetPropertyValue(oComponent, "Left"), Integer), lAddTop + CType(oDesignerHelper.GetPropertyValue(oComponent, "Top"), Integer))
                                End If
                            Case "system.windows.forms.groupbox"
                                oTabOrder.AddItemToList(False, True, oDesignerHelper.GetPropertyValue(oComponent, "Name"), sText, iOrder, lAddLeft + CType(oDesignerHelper.GetPropertyValue(oComponent, "Left"), Integer), lAddTop + CType(oDesignerHelper.GetPropertyValue(oComponent, "Top"), Integer))
                            Case Else
                                If oDesignerHelper.HasProperty(oComponent, "TabStop") Then
                                    If oDesignerHelper.IsPropertyBrowsable(oComponent, "TabStop") = 1 Then
                                        bEditMode = CType(oDesignerHelper.GetPropertyValue(oComponent, "TabStop"), Boolean)
                                        ' A control whose TabStop is True is always listed. With
                                        ' TabStop False it is listed only when the filter is off
                                        ' or it is one of the five container types. For example,
                                        ' under the filter a Panel with TabStop False is still
                                        ' listed, with False as its first argument.
                                        If bEditMode OrElse (Not OnlyWithTabStop OrElse (sControlLower.Equals("system.windows.forms.flowlayoutpanel") OrElse (sControlLower.Equals("system.windows.forms.panel") OrElse (sControlLower.Equals("system.windows.forms.splitcontainer") OrElse (sControlLower.Equals("system.windows.forms.tabcontrol") OrElse (sControlLower.Equals("system.windows.forms.tablelayoutpanel"))))))) Then
                                            oTabOrder.AddItemToList(bEditMode, False, oDesignerHelper.GetPropertyValue(oComponent, "Name"), sText, iOrder, lAddLeft + CType(oDesignerHelper.GetPropertyValue(oComponent, "Left"), Integer), lAddTop + CType(oDesignerHelper.GetPropertyValue(oComponent, "Top"), Integer))
                                        End If
                                    ElseIf Not OnlyWithTabStop Then
                                        oTabOrder.AddItemToList(False, True, oDesignerHelper.GetPropertyValue(oComponent, "Name"), sText, iOrder, lAddLeft + CType(oDesignerHelper.GetPropertyValue(oComponent, "Left"), Integer), lAddTop + CType(oDesignerHelper.GetPropertyValue(oComponent, "Top"), Integer))
                                    End If
                                Else
                                    ' No TabStop property at all: listed only when the filter is
                                    ' off.
                                    If Not OnlyWithTabStop Then
                                        oTabOrder.AddItemToList(False, True, oDesignerHelper.GetPropertyValue(oComponent, "Name"), sText, iOrder, lAddLeft + CType(oDesignerHelper.GetPropertyValue(oComponent, "Left"), Integer), lAddTop + CType(oDesignerHelper.GetPropertyValue(oComponent, "Top"), Integer))
                                    End If
                                End If
                        End Select
                    End If
                End If

            End If
        Next
            ' add selected control (if control selected)
            oComponent2 = DesignerHelper.GetSelectedComponent(m_DesX)
            ' The selected component is added once more with text "###" and position (0,0). Any
            ' failure, such as a missing TabIndex, leaves it out silently.
            If Not oComponent2 Is Nothing Then
                Try
                    oTabOrder.AddItemToList(False, False, oDesignerHelper.GetPropertyValue(oComponent2, "Name"), "###", CType(oDesignerHelper.GetPropertyValue(oComponent2, "TabIndex"), Short), 0, 0)
                Catch ex As Exception

                End Try
            End If
            ' HasNoControls is read only after FinishedAdding, so the flag reflects the completed
            ' list.
            oTabOrder.FinishedAdding()
            m_bHasNoControls = oTabOrder.HasNoControls

    End Sub
    '-------------------------------------
    '-------------------------------------
    Private Sub ApplyNewTabOrder()

        ' Reads list positions 1 through ListCount in turn and writes each name's new TabIndex and
        ' TabStop straight back to its component.
        Dim i As Short
        Dim sControlName As String = ""
        Dim iIndex As Short
        Dim bTabStop As Boolean

        For i = 1 To oTabOrder.ListCount
            sControlName = ""
            iIndex = 0
            oTabOrder.GetNewOrder(i, sControlName, iIndex, bTabStop)
            SetControlTabOrder(sControlName, iIndex, bTabStop)
        Next i

    End Sub
    '--------------------------------------------
    '--------------------------------------------
    Private Sub SetControlTabOrder(ByVal ControlName As String, ByVal Index As Short, ByVal TabStop As Boolean)
        Dim oControl As System.ComponentModel.IComponent


        ' A blank name or a missing host leaves the component unchanged.
        If m_DesX Is Nothing OrElse ControlName.Trim.Length = 0 Then Exit Sub

        oControl = Nothing
        Try
            ' A name not found, or a lookup that throws, skips that entry without raising an
            ' error.
            oControl = m_DesX.Container.Components.Item(ControlName)
        Catch
            oControl = Nothing
        End Try
        If oControl Is Nothing Then Exit Sub

        ' Both values are written through TypeDescriptor property descriptors. TabStop is written
        ' only when the component exposes that property.
        System.ComponentModel.TypeDescriptor.GetProperties(oControl).Item("TabIndex").SetValue(oControl, Index)
        If Not System.ComponentModel.TypeDescriptor.GetProperties(oControl).Item("TabStop") Is Nothing Then System.ComponentModel.TypeDescriptor.GetProperties(oControl).Item("TabStop").SetValue(oControl, TabStop)

    End Sub
    '---------------------------------------------
    '---------------------------------------------
    Private Sub oTabOrder_ReloadControls(ByRef OnlyWithTabStop As Boolean, ByRef ShowLabels As Boolean) Handles oTabOrder.ReloadControls

        ' Refills the list with the flags the tab-order object supplies, which may differ from the
        ' stored settings.
        LoadControls(OnlyWithTabStop, ShowLabels)

    End Sub

    Private Sub oTabOrder_SelectControl(ByRef Name As String) Handles oTabOrder.SelectControl

        If m_DesX Is Nothing Then Exit Sub

        Dim oComponent As System.ComponentModel.IComponent
        Dim oSelectionService As System.ComponentModel.Design.ISelectionService
        oComponent = Nothing
        Try
            ' The name is looked up in the container. If it is missing, nothing is selected.
            oComponent = m_DesX.Container.Components.Item(Name)
        Catch
            oComponent = Nothing
        End Try
        If oComponent Is Nothing Then Exit Sub

        Try
            ' The selection service is fetched by its type-name string. If it cannot be obtained
            ' or used, the exception is swallowed and the selection stays as it was.
            oSelectionService = DirectCast(m_DesX.GetService(System.Type.GetType("System.ComponentModel.Design.ISelectionService,System")), System.ComponentModel.Design.ISelectionService)
            oSelectionService.SetSelectedComponents(New Object() {oComponent}, System.ComponentModel.Design.SelectionTypes.Replace)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub oTabOrder_ApplyOrder() Handles oTabOrder.ApplyOrder

        ' Nothing is applied unless the active document can be made modifiable. Otherwise the
        ' standard source-control message is shown.
        If Not SyvoRix.CodeSMART10.Utility.IdeSupport.InsureDocumentIsModifiable(dteMain, dteMain.ActiveDocument) Then
            MsgBox(SyvoRix.CodeSMART10.Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
            Exit Sub
        End If

        ApplyNewTabOrder()

    End Sub

End Class
End Namespace

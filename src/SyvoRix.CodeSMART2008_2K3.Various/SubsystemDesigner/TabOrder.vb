' Lets the user review and change the tab order of controls on the active Windows Forms designer
' through a separate tab-order dialog object. SetTabOrder takes the designer host from the given
' window, creates the dialog, and fills it through LoadControls with components that have a
' TabIndex, positioned relative to the form and filtered by two stored options. The dialog drives
' the rest through events: ReloadControls refills the list, SelectControl selects a component in
' the designer, and ApplyOrder writes the dialog's order back through ApplyNewTabOrder and
' SetControlTabOrder. The designer host field also marks an open session and is cleared in
' ShutDown.
Imports System.ComponentModel
Imports System.ComponentModel.Design

Namespace SubsystemDesigner
Public Class TabOrder

    ''' <summary>
    ''' Its ReloadControls, SelectControl and ApplyOrder events are handled at the end of the class;
    ''' a new instance is created on each successful SetTabOrder.
    ''' </summary>
    Private WithEvents oTabOrder As RenvaRel.CTabOrderDesigner

    ''' <summary>
    ''' Settings key holding the OnlyTabStop and ShowLabels options; both default to 1, which CBool
    ''' turns into True.
    ''' </summary>
    Private Const S_REG_TAB_ORDER_KEY As String = "Designer Tools\TabDesigner"

    Private Const S_NO_CONTROLS As String = "The current designer doesn't contain any controls - cannot use this tool."

    ''' <summary>
    ''' While this is set, SetTabOrder returns at once; LoadControls, SetControlTabOrder and the
    ''' SelectControl handler do nothing without it.
    ''' </summary>
    Private m_DesX As IDesignerHost

    Private dteMain As EnvDTE.DTE
    Private oAppSettings_HKCU As SolvaRen.CAppSettings

    Private m_wndActiveWindow As EnvDTE.Window

    Private m_iTimes As Integer

    Public Sub New(ByVal DteObject As EnvDTE.DTE, _
                   ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, _
                   ByVal WindowObject As EnvDTE.Window, _
                   ByVal iTimes As Integer)

        dteMain = DteObject
        oAppSettings_HKCU = AppSettingsObject_HKCU
        m_wndActiveWindow = WindowObject
        m_iTimes = iTimes

    End Sub

    ''' <summary>
    ''' Any exception during setup shows its message and returns before the no-designer notice.
    ''' </summary>
    Public Sub SetTabOrder()
        '------------------------------------------------------------------------
        If Not (m_DesX Is Nothing) Then Exit Sub
        '----
        Try
            m_DesX = DesignerHelper.GetDesignerHost(m_wndActiveWindow)
            '----
            If Not (m_DesX Is Nothing) Then

                ' The container counts the root component itself, so more than one component means
                ' something besides the root is on the designer.
                If (m_DesX.Container.Components.Count > 1) Then
                    '----
                    Dim sRoot As String = ""
                    Try
                        ' The root's name is passed to the dialog's Init; a failed lookup falls
                        ' back to an empty name instead of stopping the tool.
                        sRoot = TypeDescriptor.GetComponentName(m_DesX.RootComponent).Trim
                    Catch ex As Exception
                        sRoot = ""
                    End Try
                    '----
                    oTabOrder = New RenvaRel.CTabOrderDesigner
                    '----
                    Call oTabOrder.Init(dteMain, oAppSettings_HKCU, sRoot)
                    '-----
                    With oAppSettings_HKCU
                        '----
                        Call LoadControls(CBool(.GetSetting(S_REG_TAB_ORDER_KEY, "OnlyTabStop", 1)), _
                                          CBool(.GetSetting(S_REG_TAB_ORDER_KEY, "ShowLabels", 1)))
                    End With
                    '----
                    Call oTabOrder.GetOption()
                    '----
                Else
                    MsgBox(S_NO_CONTROLS, 48, "CodeSMART")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CodeSMART")
            Exit Sub
        End Try
        '----
        If (m_DesX Is Nothing) Then
            ' Reached with m_DesX still Nothing only when the window gave no designer host.
            MsgBox("A designer window must be active when using this tool.", MsgBoxStyle.Information, "CodeSMART")
        End If
        '----
    End Sub

    ''' <summary>
    ''' Shuts the dialog down and drops both it and the host so a later SetTabOrder starts a new
    ''' session; does nothing when no dialog exists.
    ''' </summary>
    Public Sub ShutDown()

        If Not (oTabOrder Is Nothing) Then

            oTabOrder.Shutdown()
            oTabOrder = Nothing

            m_DesX = Nothing

        End If

    End Sub

#Region "LoadControls"
    ''' <summary>
    ''' Adds a row for each component with a browsable TabIndex that reads as a non-negative Short,
    ''' passing name, display text, tab index and form-relative position, then calls FinishedAdding.
    ''' ShowLabels decides whether labels appear. Group boxes are listed in every case.
    ''' OnlyWithTabStop leaves out other components whose TabStop is off, hidden or missing, except
    ''' panels and tab controls with a browsable TabStop. The method runs from SetTabOrder and again
    ''' on each ReloadControls event.
    ''' </summary>
    Private Sub LoadControls(ByRef OnlyWithTabStop As Boolean, _
                             ByRef ShowLabels As Boolean)

        Dim bTabStop As Boolean
        Dim bDisplayAtBottom As Boolean
        Dim ctlActual As Control
        Dim compX As IComponent
        Dim iTabIndex As Short
        Dim oDesignerHelper As New DesignerHelper
        '----
        Dim iPX As Integer
        Dim iPY As Integer
        '----
        Dim sText As String = ""
        Dim sClassName As String = ""
        Dim ctlParent As Control
        '----
        If (m_DesX Is Nothing) Then Exit Sub
        '----
        If (m_DesX.Container.Components.Count = 0) Then Exit Sub
        '----
        For Each compX In m_DesX.Container.Components

            ' Offsets are reset for each component because the parent walk below adds into them.
            iPX = 0
            iPY = 0
            '----
            If ((m_DesX.RootComponent Is compX) OrElse _
                (Not oDesignerHelper.HasProperty(compX, "TabIndex"))) Then

                '---Do nothing
            Else

                Try

                    ' Components that are not controls fail this cast, and the empty Catch leaves
                    ' their offsets at zero.
                    ctlActual = CType(compX, Control)
                    ' Positions are made form-relative using every enclosing container. A button
                    ' at Left 10 inside a panel at Left 100 lists at 110; a further enclosing
                    ' container adds its own offset, and a form parent adds nothing.
                    ctlParent = ctlActual.Parent
                    '----
                    Try
                        sClassName = TypeDescriptor.GetClassName(ctlParent)
                    Catch ex As Exception
                        sClassName = ""
                    End Try
                    '----
                    Do While ((sClassName.Length > 0) AndAlso _
                         Not (sClassName.ToLower.Equals("system.windows.forms.form")))
                        '----
                        'Parent of control must be a Panel, a GroupBox or a TabPage
                        iPX += ctlParent.Left
                        iPY += ctlParent.Top
                        '----
                        If (ctlParent Is m_DesX.RootComponent) Then Exit Do
                        ' The root test runs after the offset is added, so a root whose class is
                        ' not exactly Form adds its own Left and Top before the walk stops.
                        ctlParent = ctlParent.Parent
                        Try
                            sClassName = TypeDescriptor.GetClassName(ctlParent)
                        Catch ex As Exception
                            sClassName = ""
                        End Try
                    Loop

                Catch
                    '----
                End Try

                If (oDesignerHelper.IsPropertyBrowsable(compX, "TabIndex") = 1) Then

                    iTabIndex = -1
                    Try
                        ' A value that cannot become a Short leaves -1, so the component is
                        ' skipped; for example, a TabIndex of 40000 overflows CShort.
                        iTabIndex = CShort(oDesignerHelper.GetPropertyValue(compX, "TabIndex"))
                    Catch
                        iTabIndex = -1
                    End Try

                    If (iTabIndex > -1) Then
                        '----
                        Try

                            ' Display text falls back from Text to Caption to "N/A"; an exception
                            ' in the lookup, such as reading Length of a Nothing value, also gives
                            ' "N/A".
                            sText = oDesignerHelper.GetPropertyValue(compX, "Text")
                            If (sText.Length = 0) Then
                                '----
                                sText = oDesignerHelper.GetPropertyValue(compX, "Caption")
                                '----
                            End If
                            If (sText.Length = 0) Then
                                '----
                                sText = "N/A"
                                '----
                            End If

                        Catch ex As Exception
                            '----
                            sText = "N/A"
                            '----
                        End Try
                        '----
                        Try
                            ' The lower-cased class name picks the branch below; a failed lookup
                            ' gives an empty name, which falls to the general branch.
                            sClassName = TypeDescriptor.GetClassName(compX)
                        Catch ex As Exception
                            sClassName = ""
                        End Try
                        '----
                        If (sClassName.ToLower.Equals("system.windows.forms.label")) Then
                            '----
                            If (ShowLabels) Then
                                '----
                                Call oTabOrder.AddItemToList(False, _
                                                             True, _
                                                             oDesignerHelper.GetPropertyValue(compX, "Name"), _
                                                             sText, _
                                                             iTabIndex, _
                                                             iPX + CInt(oDesignerHelper.GetPropertyValue(compX, "Left")), _
                                                             iPY + CInt(oDesignerHelper.GetPropertyValue(compX, "Top")))
                            End If

                        ElseIf (sClassName.ToLower.Equals("system.windows.forms.groupbox")) Then
                            '----
                            Call oTabOrder.AddItemToList(False, _
                                                         True, _
                                                         oDesignerHelper.GetPropertyValue(compX, "Name"), _
                                                         sText, _
                                                         iTabIndex, _
                                                         iPX + CInt(oDesignerHelper.GetPropertyValue(compX, "Left")), _
                                                         iPY + CInt(oDesignerHelper.GetPropertyValue(compX, "Top")))
                            '----
                        Else

                            bDisplayAtBottom = False

                            ' A browsable TabStop is read and passed as the row's first flag; a
                            ' hidden or missing TabStop gives a row with the first flag False and
                            ' the second True, and only when OnlyWithTabStop is off.
                            If (oDesignerHelper.HasProperty(compX, "TabStop")) Then

                                If (oDesignerHelper.IsPropertyBrowsable(compX, "TabStop") = 1) Then

                                    ' With OnlyWithTabStop on, a text box whose TabStop is False
                                    ' is left out, while a panel or tab control with TabStop False
                                    ' is still listed.
                                    bTabStop = CBool(oDesignerHelper.GetPropertyValue(compX, "TabStop"))

                                    If ((bTabStop) OrElse _
                                        (Not OnlyWithTabStop) OrElse _
                                         (sClassName.ToLower.Equals("system.windows.forms.panel")) OrElse _
                                         (sClassName.ToLower.Equals("system.windows.forms.tabcontrol"))) Then
                                        '----
                                        'Add to list of controls----
                                        Call oTabOrder.AddItemToList(bTabStop, _
                                                                     False, _
                                                                     oDesignerHelper.GetPropertyValue(compX, "Name"), _
                                                                     sText, _
                                                                     iTabIndex, _
                                                                     iPX + CInt(oDesignerHelper.GetPropertyValue(compX, "Left")), _
                                                                     iPY + CInt(oDesignerHelper.GetPropertyValue(compX, "Top")))
                                        '----
                                    End If
                                    '----
                                ElseIf (Not OnlyWithTabStop) Then
                                    '----
                                    Call oTabOrder.AddItemToList(False, _
                                                                 True, _
                                                                 oDesignerHelper.GetPropertyValue(compX, "Name"), _
                                                                 sText, _
                                                                 iTabIndex, _
                                                                 iPX + CInt(oDesignerHelper.GetPropertyValue(compX, "Left")), _
                                                                 iPY + CInt(oDesignerHelper.GetPropertyValue(compX, "Top")))
                                    '----
                                End If
                            ElseIf (Not OnlyWithTabStop) Then
                                '----
                                Call oTabOrder.AddItemToList(False, _
                                                             True, _
                                                             oDesignerHelper.GetPropertyValue(compX, "Name"), _
                                                             sText, _
                                                             iTabIndex, _
                                                             iPX + CInt(oDesignerHelper.GetPropertyValue(compX, "Left")), _
                                                             iPY + CInt(oDesignerHelper.GetPropertyValue(compX, "Top")))
                                '----
                            End If
                        End If
                    End If
                End If

            End If

        Next compX
        '----
        Call oTabOrder.FinishedAdding()
        '----
    End Sub
#End Region

#Region "ApplyNewTabOrder"
    ''' <summary>
    ''' Asks the dialog for each entry by new position starting at 1 and applies its name, index and
    ''' TabStop flag. The For bound is evaluated once, so reusing iX for each entry's index does not
    ''' change the pass count: with ListCount 5 the loop runs five times.
    ''' </summary>
    Private Sub ApplyNewTabOrder()
        Dim sX As String = ""
        Dim iX As Short
        Dim bX As Boolean
        Dim iNewTabIndex As Short
        '----
        iX = oTabOrder.ListCount
        For iNewTabIndex = 1 To iX
            '----
            sX = ""
            ' Name and index are cleared before each request so values from the previous entry
            ' cannot carry over; an empty name is skipped by SetControlTabOrder.
            iX = 0
            Call oTabOrder.GetNewOrder(iNewTabIndex, sX, iX, bX)
            '----
            Call SetControlTabOrder(sX, iX, bX)
            '----
        Next iNewTabIndex
        '----
    End Sub

    ''' <summary>
    ''' Writes TabIndex, and TabStop where the component has one, through the component's property
    ''' descriptors. No host, a blank name or a name missing from the designer container leaves
    ''' everything unchanged.
    ''' </summary>
    Private Sub SetControlTabOrder(ByVal ControlName As String, ByVal Index As Short, ByVal TabStop As Boolean)
        '--------------------------------------------------------------------------------------
        Dim cX As IComponent = Nothing
        Dim pdX As PropertyDescriptor
        '----
        If (m_DesX Is Nothing) Then Exit Sub
        '----
        If (ControlName.Trim.Length = 0) Then Exit Sub
        '----
        Try
            cX = m_DesX.Container.Components(ControlName)
        Catch ex As Exception
            cX = Nothing
        End Try
        '----
        If Not (cX Is Nothing) Then
            '----
            pdX = TypeDescriptor.GetProperties(cX).Item("TabIndex")
            pdX.SetValue(cX, Index)
            '----
            pdX = TypeDescriptor.GetProperties(cX).Item("TabStop")
            ' TabStop is written for every item that has it, so the dialog's value replaces the control's.
            If Not pdX Is Nothing Then pdX.SetValue(cX, TabStop)
            '----
        End If
        '----
    End Sub
#End Region

#Region "oTabOrder"
    Private Sub oTabOrder_ReloadControls(ByRef OnlyWithTabStop As Boolean, _
                                         ByRef ShowLabels As Boolean) Handles oTabOrder.ReloadControls
        '----
        Call LoadControls(OnlyWithTabStop, ShowLabels)
        '----
    End Sub

    ''' <summary>
    ''' Replaces the designer selection with the named component; an unknown name, a missing
    ''' selection service or any error leaves the selection as it was.
    ''' </summary>
    Private Sub oTabOrder_SelectControl(ByRef Name As String) Handles oTabOrder.SelectControl
        '----
        If (m_DesX Is Nothing) Then Exit Sub
        '----
        Dim cX As IComponent = Nothing
        Dim ssX As System.ComponentModel.Design.ISelectionService
        '----
        Try
            cX = m_DesX.Container.Components(Name)
        Catch
            cX = Nothing
        End Try
        '----
        If Not (cX Is Nothing) Then
            '----

            Try
                ' The service type is resolved by its name qualified with the System assembly
                ' before the host is asked for it.
                ssX = CType(m_DesX.GetService(Type.GetType("System.ComponentModel.Design.ISelectionService,System")), ISelectionService)
                '----
                With ssX
                    .SetSelectedComponents(New Object() {cX}, System.ComponentModel.Design.SelectionTypes.Replace)
                End With
                '----
            Catch ex As Exception
                '----
            End Try
        End If
        '----
    End Sub

    ''' <summary>
    ''' The order is applied only once the active document is confirmed modifiable; otherwise the
    ''' standard message is shown and nothing changes. A positive m_iTimes adds a warning first but
    ''' does not stop the apply.
    ''' </summary>
    Private Sub oTabOrder_ApplyOrder() Handles oTabOrder.ApplyOrder
        '----------------------------------------------------------------------------------------
        If Not (SyvoRix.Utility.IdeSupport.InsureDocumentIsModifiable(dteMain, dteMain.ActiveDocument)) Then
            MsgBox((SyvoRix.CodeSMART2008_2K3.Globals.Utils.STANDARD_SCC_MESSAGE), (MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly), "CodeSMART")
            Exit Sub
        End If
        '----
        Dim suppGlbX As New SolvaRen.CSuppGlobal
        '----
        If (m_iTimes > 0) Then
            '----
            Call suppGlbX.ShowWarning("This feature is available two times per session in the evaluation version.")
            '----
        End If
        '----
        Call ApplyNewTabOrder()
        '----
    End Sub
#End Region

End Class
End Namespace

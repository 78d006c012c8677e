' Lets the user choose how class, method, property and variable nodes are labelled, and previews
' each choice by rewriting node texts in a fixed sample tree. InitOptions fills the four combo
' boxes and restores their indices from the per-user settings store under one section. SaveOptions
' writes the indices back under the same keys. Each combo's SelectedValueChanged handler rewrites
' only its own nodes. Hints reach listeners through the ShowHint event, either at once when a
' combo gains focus, or 500 ms after the mouse moves onto a different element, through a timer
' created on first use. Every handler finds its nodes by position, so all of them depend on the
' same child order in the tree.
Imports System.ComponentModel

''' <summary>
''' The public surface is InitOptions, SaveOptions and the ShowHint event; everything else reacts to
''' control events.
''' </summary>
Friend Class ctlPane_SolutionExplorer_View
    'Displays sample pictures in regard to the selection of the combo boxes
    Inherits System.Windows.Forms.UserControl

#Region " Designer stuff "

    ''' <summary>
    ''' Not built by the designer; SetDelayedHint creates it on first use, and WithEvents lets
    ''' oTmrDelayedHint_Elapsed handle it.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer

#End Region

#Region " Declarations "

    ''' <summary>
    ''' Section name shared by InitOptions and SaveOptions; the value names ViewClass, ViewFunction,
    ''' ViewProperty and ViewVariable must match in both methods or saved choices are not restored.
    ''' </summary>
    Private Const S_REG_KEY As String = "Solution Explorer"
    Private Const S_MSG As String = "Choose the appropriate string representation of the correspondent node type."

    ''' <summary>
    ''' Hint waiting for the timer; it stays Nothing until SetDelayedHint first runs, and an empty
    ''' string stands for the general default message.
    ''' </summary>
    Private sDelayedHint As String
    ''' <summary>
    ''' Per-combo hint texts, filled by SetHintVariables on Load; all four currently hold S_MSG.
    ''' </summary>
    Private sHintcmbClass As String
    Private sHintcmbFunction As String
    Private sHintcmbProperty As String
    Private sHintcmbVariable As String

    ''' <summary>
    ''' Last mouse position recorded by ShowDescription, used to ignore MouseMove events that report
    ''' no real movement.
    ''' </summary>
    Private m_iMouseX As Integer
    Private m_iMouseY As Integer

#End Region

#Region "Events"

    ''' <summary>
    ''' This is raised from Enter handlers and from the hint timer, both on the UI
    ''' thread.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)
#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Clears and refills each combo, then restores its index from the settings store, with
    ''' defaults 1, 2, 1 and 1. Clearing resets the index to -1, so each assignment fires that
    ''' combo's SelectedValueChanged handler. PrepareTreeView then reapplies all four choices and
    ''' expands the tree.
    ''' </summary>
    Public Sub InitOptions()

        'cmbClass
        With cmbClass
            .Items.Clear()
            .Items.Add("Name")
            .Items.Add("Name : BaseClass")
            .Items.Add("Name : BaseClass, ImplementedInterfaceList")

            ' The stored value must be a valid index for the list, 0 to 2 here; a value out of
            ' range makes the SelectedIndex assignment throw.
            .SelectedIndex = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ViewClass", 1)
        End With

        'cmbFunction
        With cmbFunction
            .Items.Clear()
            .Items.Add("Name")
            .Items.Add("Name (FullParameterTypes)")
            .Items.Add("Name (FullParameterTypes, only if necessary)")
            .Items.Add("Name (ShortParameterTypes)")
            .Items.Add("Name (ShortParameterTypes, only if necessary)")
            .SelectedIndex = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ViewFunction", 2)
        End With

        'cmbProperty
        With cmbProperty
            .Items.Clear()
            .Items.Add("Name")
            .Items.Add("Name (get/set)")
            .SelectedIndex = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ViewProperty", 1)
        End With

        'cmbVariable
        With cmbVariable
            .Items.Clear()
            .Items.Add("Name")
            .Items.Add("Name = InitExpression")
            .SelectedIndex = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ViewVariable", 1)
        End With

        PrepareTreeView()

    End Sub

    ''' <summary>
    ''' Walks the sample tree by position: Solution is the first root, Project its first child and
    ''' Class the project's first child. Under Class come Variable, Property and four method nodes,
    ''' in that order. With fewer nodes, Item throws or NextNode returns Nothing and the Text
    ''' assignment fails.
    ''' </summary>
    Private Sub PrepareTreeView()

        Dim intClassINdex As Integer
        Dim intFunctionIndex As Integer
        Dim intPropertyIndex As Integer
        Dim intVariableIndex As Integer

        Dim ndeClass As TreeNode
        Dim ndeFunction1 As TreeNode
        Dim ndeFunction2 As TreeNode
        Dim ndeFunction3 As TreeNode
        Dim ndeFunction4 As TreeNode
        Dim ndeProperty As TreeNode
        Dim ndeVariable As TreeNode

        Dim ndeSolution As TreeNode
        Dim ndeProject As TreeNode

        Dim sClass As String = "Class"
        Dim sFunction As String
        Dim sProperty As String

        Dim sVariable As String = "Variable"

        sFunction = "Method"
        sProperty = "Property"

        intClassINdex = cmbClass.SelectedIndex
        intFunctionIndex = cmbFunction.SelectedIndex
        intPropertyIndex = cmbProperty.SelectedIndex
        intVariableIndex = cmbVariable.SelectedIndex

        With tvwTreeView1
            .ExpandAll()

            ndeSolution = .Nodes.Item(0)
            ndeProject = ndeSolution.Nodes.Item(0)
            ndeClass = ndeProject.Nodes.Item(0)

            ' An index with no matching Case, such as -1 when nothing is selected, leaves the
            ' node's current text unchanged.
            Select Case intClassINdex
                Case 0 : ndeClass.Text = sClass
                Case 1 : ndeClass.Text = sClass & " : BaseClass"
                Case 2 : ndeClass.Text = sClass & " : BaseClass, IDisposable, IDesignerHost"
            End Select

            ndeVariable = ndeClass.Nodes.Item(0)
            Select Case intVariableIndex
                Case 0 : ndeVariable.Text = sVariable
                Case 1 : ndeVariable.Text = sVariable & " = Nothing"
            End Select

            ndeProperty = ndeVariable.NextNode
            Select Case intPropertyIndex
                Case 0 : ndeProperty.Text = sProperty
                Case 1 : ndeProperty.Text = sProperty & " (get/set)"
            End Select

            ndeFunction1 = ndeProperty.NextNode
            ndeFunction2 = ndeFunction1.NextNode
            ndeFunction3 = ndeFunction2.NextNode
            ndeFunction4 = ndeFunction3.NextNode

            ' The first two method nodes share the name Method1 to show an overload. The "only if
            ' necessary" choices 2 and 4 keep parameter lists only on those overloaded nodes, and
            ' Method2 and Method3 lose theirs. For example, index 4 gives Method1(Object,
            ' CustomType), Method1(CustomType), Method2 and Method3.
            Select Case intFunctionIndex
                Case 0
                    ndeFunction1.Text = sFunction & "1"
                    ndeFunction2.Text = sFunction & "1"
                    ndeFunction3.Text = sFunction & "2"
                    ndeFunction4.Text = sFunction & "3"
                Case 1
                    ndeFunction1.Text = sFunction & "1(System.Object, Class2.CustomType)"
                    ndeFunction2.Text = sFunction & "1(Class3.CustomType)"
                    ndeFunction3.Text = sFunction & "2(Integer, System.EventArgs)"
                    ndeFunction4.Text = sFunction & "3(Boolean, Char)"
                Case 2
                    ndeFunction1.Text = sFunction & "1(System.Object, Class2.CustomType)"
                    ndeFunction2.Text = sFunction & "1(Class3.CustomType)"
                    ndeFunction3.Text = sFunction & "2"
                    ndeFunction4.Text = sFunction & "3"
                Case 3
                    ndeFunction1.Text = sFunction & "1(Object, CustomType)"
                    ndeFunction2.Text = sFunction & "1(CustomType)"
                    ndeFunction3.Text = sFunction & "2(Integer, EventArgs)"
                    ndeFunction4.Text = sFunction & "3(Boolean, Char)"
                Case 4
                    ndeFunction1.Text = sFunction & "1(Object, CustomType)"
                    ndeFunction2.Text = sFunction & "1(CustomType)"
                    ndeFunction3.Text = sFunction & "2"
                    ndeFunction4.Text = sFunction & "3"

            End Select
        End With
    End Sub

    ''' <summary>
    ''' Writes the four current indices under the keys that InitOptions reads; a combo with nothing
    ''' selected would store -1.
    ''' </summary>
    Public Sub SaveOptions()

        With g_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "ViewClass", cmbClass.SelectedIndex)
            .SaveSetting(S_REG_KEY, "ViewFunction", cmbFunction.SelectedIndex)
            .SaveSetting(S_REG_KEY, "ViewProperty", cmbProperty.SelectedIndex)
            .SaveSetting(S_REG_KEY, "ViewVariable", cmbVariable.SelectedIndex)
        End With

    End Sub

#End Region

#Region "EventHandlers"

#Region "Entering the Regions"

    ''' <summary>
    ''' Gaining focus shows the combo's hint at once, without the timer delay.
    ''' </summary>
    Private Sub cmbClass_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbClass.Enter
        RaiseEvent ShowHint(sHintcmbClass)
    End Sub

    Private Sub cmbFunction_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbFunction.Enter
        RaiseEvent ShowHint(sHintcmbFunction)
    End Sub

    Private Sub cmbProperty_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbProperty.Enter
        RaiseEvent ShowHint(sHintcmbProperty)
    End Sub

    Private Sub cmbVariable_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmbVariable.Enter
        RaiseEvent ShowHint(sHintcmbVariable)
    End Sub

#End Region

#Region "Changing the Selection"

    ''' <summary>
    ''' Updates only the class node, using the same texts as PrepareTreeView; the two must stay in
    ''' step.
    ''' </summary>
    Private Sub cmbClass_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbClass.SelectedValueChanged

        Dim intIndex As Integer
        Dim ndeClass As TreeNode
        Dim ndeProject As TreeNode
        Dim ndeSolution As TreeNode

        Dim sClass As String = "Class"

        intIndex = cmbClass.SelectedIndex

        With tvwTreeView1

            ndeSolution = .Nodes.Item(0)
            ndeProject = ndeSolution.Nodes.Item(0)
            ndeClass = ndeProject.Nodes.Item(0)

            Select Case intIndex
                Case 0 : ndeClass.Text = sClass
                Case 1 : ndeClass.Text = sClass & " : BaseClass"
                Case 2 : ndeClass.Text = sClass & " : BaseClass, IDisposable, IDesignerHost"
            End Select
        End With

    End Sub

    Private Sub cmbFunction_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbFunction.SelectedValueChanged
        Dim intIndex As Integer
        Dim ndeClass As TreeNode
        Dim ndeFunction1 As TreeNode
        Dim ndeFunction2 As TreeNode
        Dim ndeFunction3 As TreeNode
        Dim ndeFunction4 As TreeNode
        Dim ndeProject As TreeNode
        Dim ndeSolution As TreeNode

        Dim sFunction As String

        sFunction = "Method"
        intIndex = cmbFunction.SelectedIndex

        With tvwTreeView1

            ndeSolution = .Nodes.Item(0)
            ndeProject = ndeSolution.Nodes.Item(0)
            ' Despite its name, ndeClass here holds the class node's third child, which is the
            ' first method node. Its next three siblings are the remaining method nodes, matching
            ' ndeFunction1 to ndeFunction4 in PrepareTreeView.
            ndeClass = ndeProject.Nodes.Item(0).Nodes.Item(2)

            ndeFunction1 = ndeClass.NextNode
            ndeFunction2 = ndeFunction1.NextNode
            ndeFunction3 = ndeFunction2.NextNode

            Select Case intIndex
                Case 0
                    ndeClass.Text = sFunction & "1"
                    ndeFunction1.Text = sFunction & "1"
                    ndeFunction2.Text = sFunction & "2"
                    ndeFunction3.Text = sFunction & "3"
                Case 1
                    ndeClass.Text = sFunction & "1(System.Object, Class2.CustomType)"
                    ndeFunction1.Text = sFunction & "1(Class3.CustomType)"
                    ndeFunction2.Text = sFunction & "2(Integer, System.EventArgs)"
                    ndeFunction3.Text = sFunction & "3(Boolean, Char)"
                Case 2
                    ndeClass.Text = sFunction & "1(System.Object, Class2.CustomType)"
                    ndeFunction1.Text = sFunction & "1(Class3.CustomType)"
                    ndeFunction2.Text = sFunction & "2"
                    ndeFunction3.Text = sFunction & "3"
                Case 3
                    ndeClass.Text = sFunction & "1(Object, CustomType)"
                    ndeFunction1.Text = sFunction & "1(CustomType)"
                    ndeFunction2.Text = sFunction & "2(Integer, EventArgs)"
                    ndeFunction3.Text = sFunction & "3(Boolean, Char)"
                Case 4
                    ndeClass.Text = sFunction & "1(Object, CustomType)"
                    ndeFunction1.Text = sFunction & "1(CustomType)"
                    ndeFunction2.Text = sFunction & "2"
                    ndeFunction3.Text = sFunction & "3"
            End Select

        End With

    End Sub

    Private Sub cmbProperty_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbProperty.SelectedValueChanged
        Dim ndeClass As TreeNode
        Dim ndeProperty As TreeNode
        Dim intIndex As Integer
        Dim ndeProject As TreeNode
        Dim ndeSolution As TreeNode

        Dim sProperty As String

        sProperty = "Property"
        intIndex = cmbProperty.SelectedIndex

        With tvwTreeView1
            ndeSolution = .Nodes.Item(0)
            ndeProject = ndeSolution.Nodes.Item(0)
            ndeClass = ndeProject.Nodes.Item(0)
            ' Property is the class node's second child; Variable, used in the next handler, is
            ' its first.
            ndeProperty = ndeClass.Nodes.Item(1)

            Select Case intIndex
                Case 0 : ndeProperty.Text = sProperty
                Case 1 : ndeProperty.Text = sProperty & " (get/set)"
            End Select
        End With

    End Sub

    Private Sub cmbVariable_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbVariable.SelectedValueChanged
        Dim sVariable As String = "Variable"
        Dim intIndex As Integer = cmbVariable.SelectedIndex

        Dim ndeProject As TreeNode
        Dim ndeSolution As TreeNode
        Dim ndeVariable As TreeNode

        With tvwTreeView1
            ndeSolution = .Nodes.Item(0)
            ndeProject = ndeSolution.Nodes.Item(0)
            ndeVariable = ndeProject.Nodes.Item(0).Nodes.Item(0)
            Select Case intIndex
                Case 0 : ndeVariable.Text = sVariable
                Case 1 : ndeVariable.Text = sVariable & " = Nothing"
            End Select
        End With

    End Sub

    'Disallows collapsing
    Private Sub tvwTreeView1_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvwTreeView1.BeforeCollapse
        ' Cancelling every collapse keeps all sample nodes visible after PrepareTreeView's
        ' ExpandAll.
        On Error Resume Next
        e.Cancel = True
    End Sub

#End Region

#Region "Managing Popup Hints"

    ''' <summary>
    ''' Without this call the per-combo hints stay Nothing; Me_Load calls it before queuing the
    ''' first hint.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintcmbClass = S_MSG
        sHintcmbFunction = S_MSG
        sHintcmbProperty = S_MSG
        sHintcmbVariable = S_MSG
    End Sub

#Region "Handling the MouseMove Event of the visible GUI Elements"
    ''' <summary>
    ''' Moving over a combo queues its hint. Moving over the pane background queues the empty hint
    ''' through ClearDescription.
    ''' </summary>
    Private Sub cmbClass_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbClass.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbClass)
    End Sub

    Private Sub cmbFunction_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbFunction.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbFunction)
    End Sub

    Private Sub cmbProperty_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbProperty.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbProperty)
    End Sub

    Private Sub cmbVariable_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbVariable.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbVariable)
    End Sub

    ''' <summary>
    ''' Queues the empty hint, which the timer turns into the general default message.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Exits when the pointer has not moved and the same hint is already pending. ShowDescription
    ''' is called first on every path, so it records the new position even when the hint is
    ''' unchanged. Only a change of hint restarts the 500 ms countdown. Moving within the same combo
    ''' leaves a running countdown alone, so continued motion does not postpone the hint.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        '******************************************************************************
        'Purpose: Sets a hint as soon as a specified time interval has elapsed.
        '******************************************************************************
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        ' VB's = treats Nothing and "" as equal, so the Is Nothing test is needed for the first
        ' call from Me_Load with an empty hint. Without it no timer would start and the default
        ' message would never appear.
        If Not (sHint = sDelayedHint) OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint

            ' Created once and reused afterwards; Me_Disposed releases it.
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500 '(ms)
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            With oTmrDelayedHint
                ' Stop followed by Start restarts the interval from zero, so only the latest hint
                ' fires, 500 ms after it was queued.
                .Stop()
                .Start()
            End With

        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' The timer's SynchronizingObject is the pane, so System.Timers.Timer raises Elapsed on the
        ' UI thread. ShowHint handlers called from here are on the UI thread.
        With oTmrDelayedHint
            ' System.Timers.Timer repeats by default (AutoReset is True), so stopping here makes
            ' each queued hint fire once.
            .Stop()

            ' sDelayedHint is always assigned before the timer starts, so it is not Nothing here;
            ' its length chooses between the specific hint and the general message.
            If (sDelayedHint.Length > 0) Then
                RaiseEvent ShowHint(sDelayedHint)
            Else
                RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
            End If

        End With
    End Sub

    ''' <summary>
    ''' Returns whether the pointer position is new. The pair (-1, -1) is a marker that always
    ''' returns True and records nothing. Otherwise, with (10, 5) stored, a call with (10, 5)
    ''' returns False, and a call with (11, 5) stores (11, 5) and returns True. The coordinates are
    ''' relative to the control that raised the event.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf m_iMouseX = X And m_iMouseY = Y Then
            ShowDescription = False
        Else
            m_iMouseX = X
            m_iMouseY = Y
            ShowDescription = True
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

#End Region

    ''' <summary>
    ''' Setting a WithEvents field to Nothing also detaches its Elapsed handler, so a disposed pane
    ''' raises no more hints.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills the hint texts first, then queues the empty hint, so the default message appears 500
    ''' ms after the pane loads.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

#End Region

#End Region

End Class

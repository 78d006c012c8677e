Option Explicit On

Imports System.Reflection

Namespace SubsystemDesigner
''' <summary>
''' Tracks the designer host of the active window. It hooks component change and selection events to
''' show the primary selection's location, size and name in the status bar, and moves or resizes
''' selected components through their property descriptors in response to arrow-key calls.
''' </summary>
Public Class FormDesignerHook
    Private WithEvents m_oSel As System.ComponentModel.Design.ISelectionService


    Private dteMain As EnvDTE.DTE
    Private addinMain As EnvDTE.AddIn
    Private oAppSettings_HKCU As SolvaRen.CAppSettings
    Private oAppSettings_HKLM As SolvaRen.CAppSettings
    Private oDbServer As Globals.DbServer
    Private oWorkspace As DAO.Workspace
    Private m_oDesignerHost As System.ComponentModel.Design.IDesignerHost
    Private m_oComponentEvents As System.ComponentModel.Design.IComponentChangeService

    Public Sub New(ByVal DteObject As EnvDTE.DTE, _
                   ByVal AddinObject As EnvDTE.AddIn, _
                   ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, _
                   ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, _
                   ByVal DbServerObject As Globals.DbServer, _
                   ByVal csWorkspace As DAO.Workspace)

        'note: mmm, i know, ugly.
        dteMain = DteObject
        addinMain = AddinObject
        oAppSettings_HKCU = AppSettingsObject_HKCU
        oAppSettings_HKLM = AppSettingsObject_HKLM
        oDbServer = DbServerObject
        oWorkspace = csWorkspace


    End Sub

    Public Sub NewWindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window)

        Dim oLastSelObj As Object
        Dim oDoc As EnvDTE.Document

        oLastSelObj = Nothing
        m_oDesignerHost = Nothing
        ' m_oSel is declared WithEvents, so assigning Nothing here detaches sel_SelectionChanged
        ' from the previous designer's selection service. Because both fields are cleared before
        ' any early exit, a window that is not a designer leaves the mover and sizer with nothing
        ' to act on.
        m_oSel = Nothing

        Try
            ' A GotFocus of Nothing, or one whose Document throws, is treated the same as a window
            ' with no document.
            oDoc = GotFocus.Document
        Catch ex As System.Exception
            oDoc = Nothing
        End Try

        'Don't bother further if this window is not a document
        If oDoc Is Nothing Then Exit Sub

        'Put in a try catch since if the last window was a code window this should fail
        Try
            oLastSelObj = GotFocus.Object
        Catch ex As System.Exception
            'Ignore
        End Try

        'Make sure that we're only doing this when the designer is active
        'When the Designer is active (as in working with controls) the selected object 
        'is always the DesignerHost object. Otherwise changing the values in the property grid 
        'will recursively fire this event. Also the object can either return Microsoft (pre-dotNet) 
        'or System (since dotNet) since they're actually the same thing.
        If Not oLastSelObj Is Nothing AndAlso _
           ((oLastSelObj.ToString().ToLower.Equals("microsoft.visualstudio.designer.host.designerhost")) Or _
            (oLastSelObj.ToString().ToLower.Equals("system.componentmodel.design.designerhost"))) Then

            Try
                ' The host is cast from dteMain.ActiveWindow, not from GotFocus.
                m_oDesignerHost = CType(dteMain.ActiveWindow.Object, System.ComponentModel.Design.IDesignerHost)

                'For various reasons here we rely on having a designer host
                If Not m_oDesignerHost Is Nothing Then
                    Try

                        'Hook event sink
                        If Not m_oComponentEvents Is Nothing Then
                            ' m_oComponentEvents is not cleared on activation, so the handler
                            ' stays on the last designer's change service until another designer
                            ' activates or Shutdown runs. Removing it first keeps the handler from
                            ' being attached twice if the same service comes back.
                            RemoveHandler m_oComponentEvents.ComponentChanged, AddressOf OnComponentChanged
                        End If

                        ' GetService can return Nothing. In that case no component change events
                        ' are received, but selection tracking below still works.
                        m_oComponentEvents = CType(m_oDesignerHost.GetService(GetType(System.ComponentModel.Design.IComponentChangeService)), System.ComponentModel.Design.IComponentChangeService)

                        If Not m_oComponentEvents Is Nothing Then
                            AddHandler m_oComponentEvents.ComponentChanged, AddressOf OnComponentChanged
                        End If

                        'Get the selection service
                        m_oSel = CType(m_oDesignerHost.GetService(GetType(System.ComponentModel.Design.ISelectionService)), System.ComponentModel.Design.ISelectionService)

                        'Update the statusbar coordinates
                        UpdateSelectedControlCoordinates()

                    Catch ex As Exception
                    End Try
                End If

            Catch ex As Exception
                'Failure here most likely because this is a class file window
            End Try

        End If

    End Sub

    '---------------------------------------------------------------------------
    '
    ' CODESMART methods: called from the CodeSmart.dll
    '
    '---------------------------------------------------------------------------

    Public Sub ShiftKeyPressedForDesigner(ByVal KeyCode As Short)

        ' GetSetting defaults to 1, so the feature stays on unless the setting exists and converts
        ' to False.
        If Not oAppSettings_HKCU.GetSetting("Designer Tools\Helpers", "EnableSizer", 1) Then Exit Sub

        ' Any key other than the four arrows is ignored.
        Select Case KeyCode
            Case System.Windows.Forms.Keys.Right 'size controls (width) to the right
                ' WhatToUpdate 1 changes width and 2 changes height. Increment is the signed pixel
                ' step.
                UpdateSelectedControlsSize(1, 1)
            Case System.Windows.Forms.Keys.Left ' size controls (width) to the left
                UpdateSelectedControlsSize(1, -1)
            Case System.Windows.Forms.Keys.Down ' size controls (height) down
                UpdateSelectedControlsSize(2, 1)
            Case System.Windows.Forms.Keys.Up ' size controls (height) up
                UpdateSelectedControlsSize(2, -1)
        End Select

    End Sub

    Public Sub CtrlKeyPressedForDesigner(ByVal KeyCode As Short)

        If Not oAppSettings_HKCU.GetSetting("Designer Tools\Helpers", "EnableMover", 1) Then Exit Sub

        Select Case KeyCode
            Case System.Windows.Forms.Keys.Right 'move controls to the right
                UpdateSelectedControlsPos(1, 1)
            Case System.Windows.Forms.Keys.Left ' move controls to the left
                UpdateSelectedControlsPos(1, -1)
            Case System.Windows.Forms.Keys.Down ' move controls down
                UpdateSelectedControlsPos(2, 1)
            Case System.Windows.Forms.Keys.Up ' move controls up
                UpdateSelectedControlsPos(2, -1)
        End Select

    End Sub

    Public Sub CtrlShiftKeyPressedForDesigner(ByVal KeyCode As Short)

        If Not oAppSettings_HKCU.GetSetting("Designer Tools\Helpers", "EnableFastMover", 1) Then Exit Sub

        Select Case KeyCode
            Case System.Windows.Forms.Keys.Right ' move controls to the right
                ' Ctrl+Shift moves in steps of 8. For example, X = 10 with Right becomes 18.
                UpdateSelectedControlsPos(1, 8)
            Case System.Windows.Forms.Keys.Left ' move controls to the left
                UpdateSelectedControlsPos(1, -8)
            Case System.Windows.Forms.Keys.Down ' move controls down
                UpdateSelectedControlsPos(2, 8)
            Case System.Windows.Forms.Keys.Up ' move controls up
                UpdateSelectedControlsPos(2, -8)
        End Select

    End Sub

    '---------------------------------------------------------------------------
    '
    ' Private plumbing
    '
    '---------------------------------------------------------------------------

    Public Sub Shutdown()

        ' Shutdown removes the handler before dropping the references. Clearing m_oSel also
        ' detaches the WithEvents selection handler.
        If Not m_oComponentEvents Is Nothing Then
            RemoveHandler m_oComponentEvents.ComponentChanged, AddressOf OnComponentChanged
        End If

        m_oComponentEvents = Nothing
        m_oDesignerHost = Nothing
        m_oSel = Nothing

    End Sub

    ''' <summary>
    ''' Fires for any member change on any component, not only Location or Size, and always
    ''' refreshes the primary selection's display. Changes with no Member are skipped.
    ''' </summary>
    Private Sub OnComponentChanged(ByVal sender As Object, ByVal e As System.ComponentModel.Design.ComponentChangedEventArgs)

        If e Is Nothing Then Exit Sub
        If e.Member Is Nothing Then Exit Sub

        UpdateSelectedControlCoordinates()

    End Sub

    ' SelectionChanged event was "wired" to this procedure through the Handles clause.
    Private Sub sel_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oSel.SelectionChanged

        UpdateSelectedControlCoordinates()

    End Sub

    ''' <summary>
    ''' Returns the primary selection, or Nothing. Nothing is returned when the feature is off,
    ''' nothing is selected, an exit happens before the end, or an exception is swallowed. If
    ''' Location or Size is not browsable, the component is still returned but the status bar stays
    ''' empty.
    ''' </summary>
    Private Function UpdateSelectedControlCoordinates() As System.ComponentModel.IComponent

        Dim oAttributes As System.ComponentModel.AttributeCollection
        Dim bIsBrowsable As Boolean
        Dim oLastSelObject As System.ComponentModel.IComponent
        Dim oPropLocation As Point
        Dim oPropSize As Size
        Dim c As System.ComponentModel.PropertyDescriptorCollection
        Dim oLastSelectedComponentName As String

        oLastSelectedComponentName = ""
        UpdateSelectedControlCoordinates = Nothing

        'Reset the status-bar
        dteMain.StatusBar.Clear()

        'Is the feature enabled?
        If oAppSettings_HKCU.GetSetting("Designer Tools\Helpers", "EnableCoordinates", 1) Then

            If Not m_oSel Is Nothing Then

                'Control
                oLastSelObject = Nothing

                Try

                    If m_oSel.SelectionCount > 0 Then

                        'Handle multi-selects
                        oLastSelObject = CType(m_oSel.PrimarySelection, System.ComponentModel.IComponent)

                        'Display the coordinates of one of the controls in the current selection
                        If Not oLastSelObject Is Nothing Then

                            'Reset
                            c = Nothing

                            'Get the properties of the control
                            c = System.ComponentModel.TypeDescriptor.GetProperties(oLastSelObject)

                            'Does this control have properties
                            If c Is Nothing Then Exit Function

                            'Get the attributes for each property
                            oAttributes = c.Item("Location").Attributes

                            'Check properties--is it browsable
                            If oAttributes Is Nothing Then Exit Function

                            'Is this property visible?
                            'If we can read browsable attribute then check if it is browsable
                            'return must be true because MS uses synchronized singletons for
                            'attributes like Yes/No/Default 
                            bIsBrowsable = oAttributes(GetType(System.ComponentModel.BrowsableAttribute)).Equals(System.ComponentModel.BrowsableAttribute.Yes)

                            If bIsBrowsable Then
                                oAttributes = Nothing
                                oAttributes = c.Item("Size").Attributes

                                If oAttributes Is Nothing Then Exit Function

                                'Is this property visible?
                                'If we can read browsable attribute then check if it is browsable
                                'return must be true because MS uses synchronized singletons for
                                'attributes like Yes/No/Default 
                                bIsBrowsable = oAttributes(GetType(System.ComponentModel.BrowsableAttribute)).Equals(System.ComponentModel.BrowsableAttribute.Yes)

                                If bIsBrowsable Then

                                    oPropLocation = CType(c.Item("Location").GetValue(oLastSelObject), Point)
                                    oPropSize = CType(c.Item("Size").GetValue(oLastSelObject), Size)
                                    ' A missing Name property throws here, before SetXYWidthHeight
                                    ' runs, so such a component shows neither coordinates nor
                                    ' name.
                                    oLastSelectedComponentName = CStr(c.Item("Name").GetValue(oLastSelObject))

                                    'Method is usually called twice whenever the current control container (form/usercontrol) loses focus
                                    dteMain.StatusBar.SetXYWidthHeight(oPropLocation.X, oPropLocation.Y, oPropSize.Width, oPropSize.Height)

                                    If dteMain.StatusBar.Text <> oLastSelectedComponentName Then
                                        dteMain.StatusBar.Text = oLastSelectedComponentName
                                    End If
                                End If
                            End If
                        End If
                    End If

                    'Set the return value
                    UpdateSelectedControlCoordinates = oLastSelObject

                Catch ex As System.Exception
                    '...just ignore this one...
                End Try

            End If

        End If

    End Function

    ''' <summary>
    ''' Every exception is swallowed, so a failed resize is silent.
    ''' </summary>
    Private Sub UpdateSelectedControlsSize(ByVal WhatToUpdate As Integer, ByVal Increment As Integer)

        If Not oAppSettings_HKCU.GetSetting("Designer Tools\Helpers", "EnableSizer", 1) Then Exit Sub

        If m_oSel Is Nothing Then Exit Sub
        If m_oSel.SelectionCount = 0 Then Exit Sub

        Dim oAttributes As System.ComponentModel.AttributeCollection
        Dim oCtrl As System.ComponentModel.IComponent
        Dim oProp As Size
        Dim p As System.ComponentModel.PropertyDescriptorCollection

        'Make sure that we have a a valid Collection class of property references.
        Try
            ' This pre-pass throws away its results. Its only job is to abandon the whole
            ' operation, before anything changes, if GetProperties fails for any selected
            ' component.
            For Each oCtrl In m_oSel.GetSelectedComponents()
                p = System.ComponentModel.TypeDescriptor.GetProperties(oCtrl)
            Next
        Catch ex As System.Exception
            Exit Sub
        End Try

        Try

            ' Each component is handled on its own from here on. A failure on one skips only that
            ' one, and the others still move or resize.
            For Each oCtrl In m_oSel.GetSelectedComponents()

                'Reset
                p = Nothing

                Try
                    'Get the properties of the control
                    p = System.ComponentModel.TypeDescriptor.GetProperties(oCtrl)
                Catch ex As System.Exception
                    p = Nothing
                End Try

                'Does this control have properties
                If Not p Is Nothing Then

                    'Reset
                    oAttributes = Nothing

                    'Get the attributes for each property
                    Try
                        oAttributes = p.Item("Size").Attributes
                    Catch ex As System.Exception
                        oAttributes = Nothing
                    End Try

                    'Check properties--is it browsable
                    If Not oAttributes Is Nothing Then

                        'Is this property visible?
                        'If we can read browsable attribute then check if it is browsable
                        'return must be true because MS uses synchronized singletons for
                        'attributes like Yes/No/Default 
                        If oAttributes(GetType(System.ComponentModel.BrowsableAttribute)).Equals(System.ComponentModel.BrowsableAttribute.Yes) Then

                            Try

                                ' Size is a structure, so oProp is a copy. The change takes effect
                                ' only through SetValue.
                                oProp = CType(p.Item("Size").GetValue(oCtrl), Size)

                                If WhatToUpdate = 1 Then

                                    ' Size Horizontal
                                    If oProp.Width + Increment >= 0 Then
                                        oProp.Width = oProp.Width + Increment
                                        ' The new size is set through the property descriptor
                                        ' rather than on the control directly, so the designer's
                                        ' component change notification fires. That also refreshes
                                        ' the status bar through OnComponentChanged.
                                        p.Item("Size").SetValue(oCtrl, oProp)
                                    End If

                                ElseIf WhatToUpdate = 2 Then

                                    ' Size Vertical
                                    If oProp.Height + Increment >= 0 Then
                                        oProp.Height = oProp.Height + Increment
                                        p.Item("Size").SetValue(oCtrl, oProp)
                                    End If

                                End If

                            Catch ex As System.Exception
                                'Ignore
                            End Try

                        End If

                    End If

                End If

            Next

        Catch ex As System.Exception
            'Ignore
        End Try


    End Sub

    Private Sub UpdateSelectedControlsPos(ByVal WhatToUpdate As Integer, ByVal Increment As Integer)

        If Not oAppSettings_HKCU.GetSetting("Designer Tools\Helpers", "EnableMover", 1) Then Exit Sub

        If m_oSel Is Nothing Then Exit Sub
        If m_oSel.SelectionCount = 0 Then Exit Sub

        Dim oAttributes As System.ComponentModel.AttributeCollection
        Dim oCtrl As System.ComponentModel.IComponent
        Dim oProp As Point
        Dim p As System.ComponentModel.PropertyDescriptorCollection

        'Make sure that we have a a valid Collection class of property references.
        Try
            For Each oCtrl In m_oSel.GetSelectedComponents()
                p = System.ComponentModel.TypeDescriptor.GetProperties(oCtrl)
            Next
        Catch ex As System.Exception
            Exit Sub
        End Try

        Try

            For Each oCtrl In m_oSel.GetSelectedComponents()

                'Reset
                p = Nothing

                Try
                    'Get the properties of the control
                    p = System.ComponentModel.TypeDescriptor.GetProperties(oCtrl)
                Catch ex As System.Exception
                    p = Nothing
                End Try

                'Does this control have properties
                If Not p Is Nothing Then

                    'Reset
                    oAttributes = Nothing

                    'Get the attributes for each property
                    Try
                        oAttributes = p.Item("Location").Attributes
                    Catch ex As System.Exception
                        oAttributes = Nothing
                    End Try

                    'Check properties--is it browsable
                    If Not oAttributes Is Nothing Then

                        'Is this property visible?
                        'If we can read browsable attribute then check if it is browsable
                        'return must be true because MS uses synchronized singletons for
                        'attributes like Yes/No/Default 
                        If oAttributes(GetType(System.ComponentModel.BrowsableAttribute)).Equals(System.ComponentModel.BrowsableAttribute.Yes) Then

                            Try

                                oProp = CType(p.Item("Location").GetValue(oCtrl), Point)

                                ' WhatToUpdate values other than 1 and 2 change nothing.
                                If WhatToUpdate = 1 Then

                                    ' Horizontal movement direction
                                    oProp.X = oProp.X + Increment
                                    ' Location has no bounds check, so controls can move to
                                    ' negative coordinates. For example, X = 3 with
                                    ' Ctrl+Shift+Left gives 3 + -8 = -5.
                                    p.Item("Location").SetValue(oCtrl, oProp)

                                ElseIf WhatToUpdate = 2 Then

                                    ' Vertical movement direction
                                    oProp.Y = oProp.Y + Increment
                                    p.Item("Location").SetValue(oCtrl, oProp)

                                End If

                            Catch ex As System.Exception
                                'Ignore
                            End Try

                        End If

                    End If

                End If

            Next

        Catch ex As System.Exception
            'Ignore
        End Try

    End Sub

End Class
End Namespace

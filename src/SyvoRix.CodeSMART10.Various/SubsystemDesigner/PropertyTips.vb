Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports EnvDTE
Imports EnvDTE80

Namespace SubsystemDesigner

''' <summary>
''' Property Tips of the Windows Forms designer: while a designer window is active, the component that
''' gets selected there has the properties chosen in the Control Panel (PropertyTips\Properties, each
''' on or off under its own name) shown in the tip window of the property tips component, once the
''' mouse has rested for the Delay (ms) within Neighbourhood pixels. The component hides the window
''' again after its CloseInterval. The connector creates one, hands it every window activation and
''' closing, and calls SetData after the Control Panel's OK.
''' </summary>
Public Class PropertyTips

    Private Const S_REG_KEY As String = "PropertyTips"
    Private Const S_DEFAULT_PROPERTIES As String = "(Type);Name;Text;TabStop;TabIndex;Location.X;Location.Y;Size.Width;Size.Height"

    Private m_dteMain As DTE2
    Private m_addinMain As AddIn
    Private m_oAppSettings_HKCU As DraraRen.CAppSettings
    Private m_oAppSettings_HKLM As DraraRen.CAppSettings

    Private WithEvents m_oTips As SoldeLia.CPropertyTips = Nothing
    Private m_oSelectionService As ISelectionService = Nothing

    Private m_bEnabled As Boolean
    Private m_iDelay As Integer
    Private m_iNeighbourhood As Integer
    Private m_aProperties As New List(Of String)

    Private m_oComponent As Object = Nothing
    Private m_ptMouse As System.Drawing.Point

    Public Sub New(ByVal DteObject As DTE2, ByVal AddinObject As AddIn, _
                   ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings, ByVal AppSettingsObject_HKLM As DraraRen.CAppSettings)
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        SetData()
    End Sub

    ''' <summary>
    ''' Reads the settings again: whether the tips are on, the delay, the neighbourhood and the
    ''' properties that are shown.
    ''' </summary>
    Public Sub SetData()
        With m_oAppSettings_HKCU
            m_bEnabled = CInt(.GetSetting(S_REG_KEY, "Enabled", 1)) <> 0
            m_iDelay = CInt(.GetSetting(S_REG_KEY, "Delay", 250))
            m_iNeighbourhood = CInt(.GetSetting(S_REG_KEY, "Neighbourhood", 10))
            m_aProperties.Clear()
            For Each sProperty As String In CStr(.GetSetting(S_REG_KEY, "Properties", S_DEFAULT_PROPERTIES)).Split(";"c)
                If sProperty.Length > 0 AndAlso CInt(.GetSetting(S_REG_KEY, sProperty, 1)) <> 0 Then
                    m_aProperties.Add(sProperty)
                End If
            Next
        End With
        If Not m_bEnabled Then Clear()
        If m_oTips IsNot Nothing Then m_oTips.SetTimerInterval(m_iDelay)
    End Sub

    ''' <summary>
    ''' Follows the selection of the designer in GotFocus; any other window ends it.
    ''' </summary>
    Public Sub NewWindowActivated(ByVal GotFocus As Window)
        Clear()
        If Not m_bEnabled OrElse GotFocus Is Nothing Then Exit Sub

        Dim oHost As IDesignerHost = Nothing
        Try
            oHost = DesignerHelper.GetDesignerHost(GotFocus)
        Catch
        End Try
        If oHost Is Nothing Then Exit Sub

        m_oSelectionService = CType(oHost.GetService(GetType(ISelectionService)), ISelectionService)
        If m_oSelectionService Is Nothing Then Exit Sub
        AddHandler m_oSelectionService.SelectionChanged, AddressOf SelectionChanged

        If m_oTips Is Nothing Then
            m_oTips = New SoldeLia.CPropertyTips
            m_oTips.Init(m_oAppSettings_HKCU, m_dteMain, m_dteMain.MainWindow.HWnd)
            m_oTips.SetTimerInterval(m_iDelay)
        End If
    End Sub

    ''' <summary>
    ''' Hides the tip window and stops following the designer's selection.
    ''' </summary>
    Public Sub Clear()
        If m_oSelectionService IsNot Nothing Then
            RemoveHandler m_oSelectionService.SelectionChanged, AddressOf SelectionChanged
            m_oSelectionService = Nothing
        End If
        m_oComponent = Nothing
        If m_oTips IsNot Nothing Then
            m_oTips.StopTimer()
            m_oTips.HideTipWindow()
        End If
    End Sub

    Public Sub Shutdown()
        Clear()
        If m_oTips IsNot Nothing Then
            m_oTips.Shutdown()
            m_oTips = Nothing
        End If
    End Sub

    Private Sub SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        If m_oTips Is Nothing Then Exit Sub
        m_oTips.StopTimer()
        m_oTips.HideTipWindow()
        m_oComponent = m_oSelectionService.PrimarySelection
        If m_oComponent Is Nothing Then Exit Sub
        m_ptMouse = System.Windows.Forms.Control.MousePosition
        m_oTips.StartTimer()
    End Sub

    ''' <summary>
    ''' The delay is over: the tips show when the mouse is still near where it was at the selection.
    ''' </summary>
    Private Sub m_oTips_OnTimer() Handles m_oTips.OnTimer
        m_oTips.StopTimer()
        If m_oComponent Is Nothing Then Exit Sub
        Dim ptNow As System.Drawing.Point = System.Windows.Forms.Control.MousePosition
        If Math.Abs(ptNow.X - m_ptMouse.X) > m_iNeighbourhood OrElse Math.Abs(ptNow.Y - m_ptMouse.Y) > m_iNeighbourhood Then Exit Sub

        m_oTips.RemoveItems()
        For Each sProperty As String In m_aProperties
            Dim sValue As String = GetPropertyText(m_oComponent, sProperty)
            If sValue IsNot Nothing Then m_oTips.AddItem(sProperty, sValue)
        Next
        m_oTips.ShowTipWindow(ptNow.X, ptNow.Y)
    End Sub

    Private Sub m_oTips_CloseOnTimer() Handles m_oTips.CloseOnTimer
        m_oTips.HideTipWindow()
    End Sub

    ''' <summary>
    ''' The text of one property of the component: "(Type)" is its class name, "Location.X" the X of
    ''' its Location; Nothing where the component has no such property.
    ''' </summary>
    Private Shared Function GetPropertyText(ByVal Component As Object, ByVal PropertyPath As String) As String
        If PropertyPath = "(Type)" Then Return TypeDescriptor.GetClassName(Component)
        Dim oValue As Object = Component
        For Each sName As String In PropertyPath.Split("."c)
            If oValue Is Nothing Then Return Nothing
            Dim pdX As PropertyDescriptor = TypeDescriptor.GetProperties(oValue)(sName)
            If pdX Is Nothing Then Return Nothing
            oValue = pdX.GetValue(oValue)
        Next
        Return Convert.ToString(oValue)
    End Function

End Class

End Namespace

#Region "Imports directives"

Imports System.Windows.Forms
Imports System.Drawing
Imports EnvDTE

Imports CyvaTor

#End Region

''' <summary>
''' Saves and restores one form's bounds under the subkey KeyName\FormName, using the settings
''' store passed in. A form with a blank Name is never saved or restored.
''' </summary>
Public Class FormRestore
    Private m_bCenteredByDefault As Boolean = True
    Private m_bNeverStartMinimized As Boolean = True
    Private m_sKeyName As String = "NET Window settings"
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oDteMain As DTE

    ''' <summary>
    ''' Both flags are reset to True here, so callers change them only through the properties
    ''' after construction.
    ''' </summary>
    Public Sub New(ByVal oAppSettingsObject As CAppSettings, ByVal oDteMain As EnvDTE.DTE)

        'Set weak reference of CAppSettings object
        'passed by param and DTE member
        m_oAppSettings_HKCU = oAppSettingsObject
        m_oDteMain = oDteMain

        m_bNeverStartMinimized = True
        m_bCenteredByDefault = True
    End Sub
#Region "Class Properties"

    ''' <summary>
    ''' When this is Nothing, GetPosition and SavePosition return at once and touch nothing.
    ''' </summary>
    Public Property AppSettings() As CyvaTor.CAppSettings
        Get
            Return m_oAppSettings_HKCU
        End Get
        Set(ByVal Value As CyvaTor.CAppSettings)
            m_oAppSettings_HKCU = Value
        End Set
    End Property

    ''' <summary>
    ''' Only used when no stored position is applied. When False, the form is not centered and
    ''' ends up at X and Y of 0.
    ''' </summary>
    Public Property CenteredByDefault() As Boolean
        Get
            Return m_bCenteredByDefault
        End Get
        Set(ByVal Value As Boolean)
            m_bCenteredByDefault = Value
        End Set
    End Property

    ''' <summary>
    ''' The subkey is built from this on every call, so changing it hides all positions saved
    ''' under the old name.
    ''' </summary>
    Public Property KeyName() As String
        Get
            Return m_sKeyName
        End Get
        Set(ByVal Value As String)
            m_sKeyName = Value
        End Set
    End Property
    ''' <summary>
    ''' Only replaces a stored Minimized state; a stored Maximized state is always restored as
    ''' is.
    ''' </summary>
    Public Property NeverStartMinimized() As Boolean
        Get
            Return m_bNeverStartMinimized
        End Get
        Set(ByVal Value As Boolean)
            m_bNeverStartMinimized = Value
        End Set
    End Property
#End Region
#Region "Class Functions"
    ''' <summary>
    ''' Any failure while reading or converting a stored value is swallowed by the outer Catch,
    ''' so the form keeps whatever bounds it had when the failure happened.
    ''' </summary>
    Public Sub GetPosition(ByVal FormObject As System.Windows.Forms.Form)

        Dim rect As Rectangle

        Dim nMonitorCount As Integer
        Dim nMultiMonitor As Integer

        Dim wState As FormWindowState
        Dim sName As String = ""
        Dim sSubKey As String = ""

        ' is an AppSettings object instanced?
        If m_oAppSettings_HKCU Is Nothing Then Exit Sub

        ' get the form object name
        Try
            ' A Nothing form throws here and is caught; the name stays empty and the method
            ' returns.
            sName = FormObject.Name.Trim()
        Catch
        End Try

        ' if the form's name was retrieved
        If sName.Length = 0 Then Exit Sub

        ' set the key name
        sSubKey = m_sKeyName & "\" & sName

        Try

            ' the stored top position
            Dim vTop As Long

            ' the stored left position
            Dim vLeft As Long

            ' the VirtualScreenLeft system metric
            Dim vScreenLeft As Long

            ' the VirtualScreenTop system metric
            Dim vScreenTop As Long

            Dim vScreenWidth As Long
            Dim vScreenHeight As Long
            Dim vObjSysMetrics As CSysMetrics
            Dim vObjMultiMons As CMultiMonitors
            Dim vObjMon As CMultiMonitor
            Dim vWindowHandle, vOffsetX, vOffsetY As Integer

            With m_oAppSettings_HKCU

                ' grab the stored form name
                sName = ""
                ' A non-empty stored Name means SavePosition has already run for this form.
                ' When it is empty, the stored values are skipped and the form is centered
                ' instead.
                sName = CStr(.GetSetting(sSubKey, "Name", "")).Trim()

                ' get the system metrics object
                vObjSysMetrics = New CSysMetrics

                ' get the number of monitors
                Try
                    ' If this fails, the count stays 0 and the single-monitor path is used.
                    ' With more than one monitor, nMultiMonitor becomes 1, so AlwaysCenter defaults
                    ' to true until it is stored.
                    nMonitorCount = vObjSysMetrics.GetMetric(ESysMetric.SM_CMONITORS)
                Catch
                End Try

                ' if there is more than one monitor (e.g. multi monitor support)
                If nMonitorCount > 1 Then nMultiMonitor = 1 Else nMultiMonitor = 0

                ' get the left of the virtual screen
                Try
                    vScreenLeft = vObjSysMetrics.GetMetric(ESysMetric.SM_XVIRTUALSCREEN)
                Catch
                    vScreenLeft = 0
                End Try

                ' get the top of the virtual screen
                Try
                    vScreenTop = vObjSysMetrics.GetMetric(ESysMetric.SM_YVIRTUALSCREEN)
                Catch
                    vScreenTop = 0
                End Try

                ' get the height of the virtual screen
                Try
                    vScreenHeight = vObjSysMetrics.GetMetric(ESysMetric.SM_CYVIRTUALSCREEN)
                Catch
                    ' Falls back to the primary screen size; the left and top fall back to 0.
                    vScreenHeight = vObjSysMetrics.GetMetric(ESysMetric.SM_CYSCREEN)
                End Try

                ' get the width of the virtual screen
                Try
                    vScreenWidth = vObjSysMetrics.GetMetric(ESysMetric.SM_CXVIRTUALSCREEN)
                Catch
                    vScreenWidth = vObjSysMetrics.GetMetric(ESysMetric.SM_CXSCREEN)
                End Try

                ' get our setting from the registry
                vLeft = CLng(.GetSetting(sSubKey, "Left", FormObject.Left))
                ' Stored values default to the form's current bounds, so a first run tests the
                ' form itself. Example: virtual left -1920 and width 3840 give a right edge of
                ' 1920; a stored Left of 1500 and Width of 800 reach 2300, which is past the
                ' edge. AlwaysCenter=1 is then written under the shared "Settings" key, so
                ' every form is centered from then on, not just this one.
                vTop = CLng(.GetSetting(sSubKey, "Top", FormObject.Top))

                ' if the form position is off the screen
                ' or the right|bottom edge is beyond the virtual screen
                If ((vScreenLeft > vLeft) Or _
                     (vScreenTop > vTop) Or _
                     (vScreenWidth + vScreenLeft < CLng(.GetSetting(sSubKey, "Width", FormObject.Width)) + vLeft) Or _
                     (vScreenHeight + vScreenTop < CLng(.GetSetting(sSubKey, "Height", FormObject.Height)) + vTop) _
                     ) Then

                    ' then force the form to be reentered on the screen
                    .SaveSetting("Settings", "AlwaysCenter", 1)

                End If

                ' if an existing form name was retrieved and if the forms are not always centered
                If sName.Length > 0 And Not CBool(.GetSetting("Settings", "AlwaysCenter", nMultiMonitor)) Then

                    ' default the rectangle to the setting
                    rect.X = CInt(.GetSetting(sSubKey, "Left", FormObject.Left))
                    rect.Y = CInt(.GetSetting(sSubKey, "Top", FormObject.Top))

                    ' set the width/height based on the forms border style
                    Select Case FormObject.FormBorderStyle
                        Case FormBorderStyle.Sizable, FormBorderStyle.SizableToolWindow
                            ' Only resizable forms take the stored size. Fixed-border forms
                            ' keep their designed size even if a different one was stored.
                            rect.Width = CInt(.GetSetting(sSubKey, "Width", FormObject.Width))
                            rect.Height = CInt(.GetSetting(sSubKey, "Height", FormObject.Height))
                        Case Else
                            rect.Width = FormObject.Width
                            rect.Height = FormObject.Height
                    End Select

                    ' grab the forms window state
                    wState = CType(.GetSetting(sSubKey, "WindowState", CInt(FormObject.WindowState)), FormWindowState)

                    ' if the form was minimized and we don't want it to start out that way
                    If wState = FormWindowState.Minimized AndAlso m_bNeverStartMinimized = True Then
                        wState = FormWindowState.Normal
                    End If

                    ' set the position of the window
                    FormObject.SuspendLayout()
                    ' Bounds are set before WindowState so the stored rectangle is already in
                    ' place when the state changes.
                    FormObject.Bounds = rect
                    FormObject.WindowState = wState
                    FormObject.ResumeLayout(True)
                Else

                    ' set the form's width and height
                    Select Case FormObject.FormBorderStyle
                        Case FormBorderStyle.Sizable, FormBorderStyle.SizableToolWindow
                            rect.Width = CInt(.GetSetting(sSubKey, "Width", FormObject.Width))
                            rect.Height = CInt(.GetSetting(sSubKey, "Height", FormObject.Height))
                        Case Else
                            rect.Width = FormObject.Width
                            rect.Height = FormObject.Height
                    End Select

                    ' if the form is centered by default
                    If m_bCenteredByDefault Then

                        ' center the form based on how many monitors are in place
                        If nMonitorCount > 1 Then

                            ' if the form is to be centered based on containing the mouse cursor
                            If CBool(.GetSetting("Settings", "ContainingMouseCursor", 0)) Then

                                ' get the multi monitor object
                                vObjMultiMons = New CMultiMonitors

                                ' get the monitor that contains the mouse cursor
                                vObjMon = vObjMultiMons.MonitorForPoint(Cursor.Position.X, Cursor.Position.Y)

                                ' center tha form based on the found screen
                                rect.X = CInt(vObjMon.Left + ((vObjMon.Width - rect.Width) / 2))
                                ' Example: monitor Left 1920, Width 1920 and form width 800
                                ' give X = 1920 + 560 = 2480.
                                rect.Y = CInt(vObjMon.Top + ((vObjMon.Height - rect.Height) / 2))
                            Else

                                ' otherwise, center based on which screen the main window is on
                                Try

                                    ' get the window handle of the IDE main window
                                    vWindowHandle = m_oDteMain.MainWindow.HWnd

                                    ' get the multi monitor object
                                    vObjMultiMons = New CMultiMonitors

                                    ' get the monitor that contains the main window
                                    vObjMon = vObjMultiMons.get_MonitorForWindow(vWindowHandle)

                                    ' center the form based on the found screen
                                    rect.X = CInt(vObjMon.Left + ((vObjMon.Width - rect.Width) / 2))
                                    ' If the handle or monitor lookup fails, X and Y stay 0,
                                    ' so the form is placed at the top-left with its chosen
                                    ' size.
                                    rect.Y = CInt(vObjMon.Top + ((vObjMon.Height - rect.Height) / 2))
                                Catch

                                End Try

                            End If
                        Else

                            ' get the metrics in the regular method
                            vOffsetY = vObjSysMetrics.GetMetric(ESysMetric.SM_CYMAXIMIZED)
                            ' Centers relative to 0,0 on the maximized size, not the virtual
                            ' screen. Example: a width of 1936 and a form width of 800 give X
                            ' = 568.
                            vOffsetX = vObjSysMetrics.GetMetric(ESysMetric.SM_CXMAXIMIZED)

                            ' center the form based on the screens metrics
                            rect.X = CInt(((vOffsetX - rect.Width) / 2))
                            rect.Y = CInt(((vOffsetY - rect.Height) / 2))
                        End If
                    End If

                    ' set the position of the window
                    FormObject.SuspendLayout()
                    ' WindowState is not changed on this path, so the form opens in its
                    ' designed state.
                    FormObject.Bounds = rect
                    FormObject.ResumeLayout(True)
                End If

            End With

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Writes six values under KeyName\FormName. A failure part way through is swallowed and
    ''' may leave only some values written.
    ''' </summary>
    Public Sub SavePosition(ByVal FormObject As System.Windows.Forms.Form)

        Dim rect As Rectangle
        Dim wState As FormWindowState
        Dim sName As String = ""
        Dim sSubKey As String = ""

        ' is an AppSettings object instanced?
        If m_oAppSettings_HKCU Is Nothing Then Exit Sub

        ' get the form object name
        Try
            sName = FormObject.Name.Trim()
        Catch
        End Try

        ' if the form's name was retrieved
        If sName.Length = 0 Then Exit Sub

        ' set the key name
        sSubKey = m_sKeyName & "\" & sName

        ' make sure we don't write the data to the registry
        ' unless we have something worthwhile...
        Try

            ' set the position rectangle & window state
            rect.Location = FormObject.Location
            ' For a maximized or minimized form the restore bounds are stored instead of the
            ' current bounds. They are checked against the screen on the next restore.
            rect.Size = FormObject.Size
            If FormObject.WindowState <> FormWindowState.Normal Then rect = FormObject.RestoreBounds
            wState = FormObject.WindowState

            ' save our setting to the registry
            With m_oAppSettings_HKCU
                ' GetPosition reads this value back to tell whether stored bounds exist.
                .SaveSetting(sSubKey, "Name", sName)
                .SaveSetting(sSubKey, "Left", rect.X)
                .SaveSetting(sSubKey, "Top", rect.Y)
                .SaveSetting(sSubKey, "Width", rect.Width)
                .SaveSetting(sSubKey, "Height", rect.Height)
                .SaveSetting(sSubKey, "WindowState", CInt(wState))
            End With

        Catch
        End Try
    End Sub
#End Region
End Class

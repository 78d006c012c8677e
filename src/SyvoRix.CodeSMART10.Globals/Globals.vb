' Saves and restores each form's position, size and window state in settings keys named after the
' form, and also holds a small exception type, a plugin record and a table of keyboard shortcuts.
' SavePosition writes Name, Left, Top, Width, Height and WindowState under KeyName\FormName, and
' GetPosition reads those same values back. GetPosition applies the saved bounds only when a saved
' Name exists and the shared Settings\AlwaysCenter value is false; otherwise it centers the form.
' KeyboardShortcuts must have LoadShortcuts called before GetShortcutString, or every entry is
' zero and each lookup returns an empty string.
Option Strict Off
Option Explicit On

Imports EnvDTE
Imports EnvDTE80
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports DraraRen
Imports DraraRen.AxTypes

Public Class FormRestore
    ''' <summary>
    ''' The constructor sets both flags to True again, so these initial values only matter if the
    ''' constructor changes.
    ''' </summary>
    Dim m_bCenteredByDefault As Boolean = True
    Dim m_bNeverStartMinimized As Boolean = True
    ''' <summary>
    ''' Root of every per-form key; changing it between SavePosition and GetPosition makes earlier
    ''' saved positions unreachable.
    ''' </summary>
    Dim m_sKeyName As String = "NET Window settings"
    Dim m_oAppSettings_HKCU As CAppSettings
    Dim m_oDteMain As DTE2
    Sub New(ByVal oAppSettingsObject As CAppSettings, ByVal oDteMain As DTE2)
        m_oAppSettings_HKCU = oAppSettingsObject
        m_oDteMain = oDteMain

        m_bNeverStartMinimized = True
        m_bCenteredByDefault = True
    End Sub

    Public Property AppSettings() As CAppSettings
        Get
            Return m_oAppSettings_HKCU
        End Get
        Set(ByVal value As CAppSettings)
            m_oAppSettings_HKCU = value
        End Set
    End Property

    Public Property CenteredByDefault() As Boolean
        Get
            Return m_bCenteredByDefault
        End Get
        Set(ByVal value As Boolean)
            m_bCenteredByDefault = value
        End Set
    End Property

    Public Property KeyName() As String
        Get
            Return m_sKeyName
        End Get
        Set(ByVal value As String)
            m_sKeyName = value
        End Set
    End Property

    Public Property NeverStartMinimized() As Boolean
        Get
            Return m_bNeverStartMinimized
        End Get
        Set(ByVal value As Boolean)
            m_bNeverStartMinimized = value
        End Set
    End Property

    ''' <summary>
    ''' Restores a form from settings, or centers it when nothing usable is saved; it changes the
    ''' form only at the end of either branch.
    ''' </summary>
    Public Sub GetPosition(ByVal FormObject As Form)
        Dim sFormName As String = ""
        Dim sKeyPath As String = ""
        Dim r As New Rectangle
        Dim wles As FormWindowState
        Dim AppSet As CAppSettings
        Dim nCenter As Integer
        Dim ScreenX, ScreenY, ScreenWidth, ScreenHeight As Long
        Dim MonitorCount As Integer

        If Not (m_oAppSettings_HKCU Is Nothing) Then
            Try
                ' A Nothing form or a failing Name read leaves sFormName empty, so the method
                ' exits below without touching anything.
                sFormName = FormObject.Name.Trim()

            Catch
            End Try

            If sFormName.Length = 0 Then
                ' no name: do nothing
                Exit Sub
            End If


            ' LOADING CORRECT POSITION-settings
            sKeyPath = m_sKeyName & "\" & sFormName
            ' Any exception from here on, including both screen-size reads failing, silently
            ' abandons the restore and leaves the form as it was.
            Try
                AppSet = m_oAppSettings_HKCU
                sFormName = ""
                ' sFormName is reused: it now holds the saved Name value, and an empty result
                ' means no position was ever saved for this form.
                sFormName = CStr(AppSet.GetSetting(sKeyPath, "Name", "")).Trim()

                'Check interruption because AlwaysStartCentered is set
                Dim Metrics As New CSysMetrics
                Try
                    ' If the metric read fails, MonitorCount stays 0 and the setup is treated as a
                    ' single monitor.
                    MonitorCount = Metrics.GetMetric(SM_CMONITORS)
                Catch
                End Try


                ' nCenter is only the fallback for a missing AlwaysCenter value: with several
                ' monitors, centering is on by default.
                If MonitorCount > 1 Then
                    nCenter = 1
                Else
                    nCenter = 0
                End If


                Try
                    ' The virtual-screen origin is the left and top edge of the whole desktop,
                    ' which is used in the off-screen test below.
                    ScreenX = Metrics.GetMetric(SM_XVIRTUALSCREEN)
                Catch
                    ScreenX = 0
                End Try
                Try
                    ScreenY = Metrics.GetMetric(SM_YVIRTUALSCREEN)
                Catch
                    ScreenY = 0
                End Try
                Try
                    ScreenHeight = Metrics.GetMetric(SM_CYVIRTUALSCREEN)
                Catch
                    ' If this fallback also throws, the outer Catch ends the method.
                    ScreenHeight = Metrics.GetMetric(SM_CYSCREEN)
                End Try
                Try
                    ScreenWidth = Metrics.GetMetric(SM_CXVIRTUALSCREEN)
                Catch
                    ScreenWidth = Metrics.GetMetric(SM_CXSCREEN)
                End Try

                Dim nLeft As Long = AppSet.GetSetting(sKeyPath, "Left", FormObject.Left)
                Dim nTop As Long = AppSet.GetSetting(sKeyPath, "Top", FormObject.Top)
                ' Tests whether the saved rectangle extends past any edge of the desktop. Example:
                ' ScreenX 0, ScreenWidth 1920, saved Left 1800 and Width 300 gives 2100 > 1920, so
                ' the test is true.
                If ScreenX > nLeft Or ScreenY > nTop Or _
                   ScreenX + ScreenWidth < CLng(AppSet.GetSetting(sKeyPath, "Width", FormObject.Width)) + nLeft Or _
                   ScreenY + ScreenHeight < CLng(AppSet.GetSetting(sKeyPath, "Height", FormObject.Height)) + nTop Then
                    ' AlwaysCenter lives under the shared "Settings" key rather than the form's
                    ' key, and this class never clears it, so one off-screen form makes every
                    ' later call center its form.
                    AppSet.SaveSetting("Settings", "AlwaysCenter", 1)
                End If

                If sFormName.Length > 0 And Not CBool(AppSet.GetSetting("Settings", "AlwaysCenter", nCenter)) Then
                    ' don't use m_oAppSettings_HKCU.Read ( URM_HOME, FormObject, KeyPath )
                    r.X = AppSet.GetSetting(sKeyPath, "Left", FormObject.Left)
                    r.Y = AppSet.GetSetting(sKeyPath, "Top", FormObject.Top)
                    ' Only sizable borders take the saved size; any other style keeps the form's
                    ' current size.
                    Select Case FormObject.FormBorderStyle
                        Case System.Windows.Forms.FormBorderStyle.Sizable, System.Windows.Forms.FormBorderStyle.SizableToolWindow
                            r.Width = AppSet.GetSetting(sKeyPath, "Width", FormObject.Width)
                            r.Height = AppSet.GetSetting(sKeyPath, "Height", FormObject.Height)
                        Case Else
                            ' no changes is all I need from the user
                            r.Width = FormObject.Width
                            r.Height = FormObject.Height
                    End Select
                    wles = CType(AppSet.GetSetting(sKeyPath, "WindowState", CInt(FormObject.WindowState)), FormWindowState)
                    If wles = FormWindowState.Minimized Then
                        ' A saved Minimized state becomes Normal while NeverStartMinimized is set.
                        If m_bNeverStartMinimized Then wles = FormWindowState.Normal
                    End If
                    FormObject.SuspendLayout()
                    ' Bounds are applied before WindowState, which matches SavePosition storing
                    ' normal-state bounds for maximized forms. SuspendLayout and ResumeLayout keep
                    ' layout from running between the two assignments.
                    FormObject.Bounds = r
                    FormObject.WindowState = wles
                    FormObject.ResumeLayout(True)

                Else
                    Select Case FormObject.FormBorderStyle
                        Case System.Windows.Forms.FormBorderStyle.Sizable, System.Windows.Forms.FormBorderStyle.SizableToolWindow
                            r.Width = AppSet.GetSetting(sKeyPath, "Width", FormObject.Width)
                            r.Height = AppSet.GetSetting(sKeyPath, "Height", FormObject.Height)
                        Case Else
                            ' no changes is all I need from the user
                            r.Width = FormObject.Width
                            r.Height = FormObject.Height
                    End Select

                    ' With CenteredByDefault off, r keeps X and Y at 0, so the form is placed at
                    ' the screen origin with the size chosen above.
                    If m_bCenteredByDefault Then
                        If MonitorCount > 1 Then
                            rem Issue on Multimonitor-solution: centers on monitor with CC on it (when using one big screen, else the one with mouse on it).

                            If AppSet.GetSetting("Settings", "ContainingMouseCursor", 0) Then 'CC becomes too large for a single display
                                Dim mon As New CMultiMonitorsClass
                                Dim moncont As CMultiMonitor = mon.MonitorForPoint(Cursor.Position.X, Cursor.Position.Y)
                                ' Example: monitor Left 1920, Width 1920 and form width 800 gives
                                ' X = 1920 + 560 = 2480.
                                r.X = moncont.Left + (moncont.Width - r.Width) / 2
                                r.Y = moncont.Top + (moncont.Height - r.Height) / 2
                            Else
                                ' If the main window or monitor lookup throws, r keeps X and Y at
                                ' 0.
                                Try
                                    Dim hWnd As Integer = m_oDteMain.MainWindow.HWnd
                                    Dim mon As New CMultiMonitorsClass
                                    Dim moncont As CMultiMonitor = mon.get_MonitorForWindow(hWnd)
                                    r.X = moncont.Left + (moncont.Width - r.Width) / 2
                                    r.Y = moncont.Top + (moncont.Height - r.Height) / 2
                                Catch
                                End Try

                            End If

                        Else
                            'DEFAULT center
                            Dim nMaxHeight As Integer = Metrics.GetMetric(SM_CYMAXIMIZED)
                            Dim nMaxWidth As Integer = Metrics.GetMetric(SM_CXMAXIMIZED)
                            ' This centers within the maximized-window size and ignores the screen
                            ' origin. Example: nMaxWidth 1000 and width 600 gives X = 200.
                            r.X = (nMaxWidth - r.Width) / 2
                            r.Y = (nMaxHeight - r.Height) / 2
                        End If
                    End If
                    FormObject.SuspendLayout()
                    FormObject.Bounds = r
                    FormObject.ResumeLayout(True)

                End If

                AppSet = Nothing

            Catch
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Location and Size are whatever the form reports in its current state, except that a maximized
    ''' or minimized form stores its normal-state bounds.
    ''' </summary>
    Public Sub SavePosition(ByVal FormObject As Form)
        Dim formname As String = ""
        Dim KeyPath As String = ""
        Dim r As Rectangle

        If Not (m_oAppSettings_HKCU Is Nothing) Then

            Try
                formname = FormObject.Name.Trim()

            Catch
            End Try

            If formname.Length = 0 Then
                ' no name: do nothing
                Exit Sub
            End If

            ' This must build the same path as GetPosition, or saved values are never found.
            KeyPath = m_sKeyName & "\" & formname

            Try
                ' get the bounds
                r.Location = FormObject.Location
                r.Size = FormObject.Size
                ' WindowState is still read from the form and stored separately, so GetPosition
                ' can reapply it after setting the normal bounds.
                If FormObject.WindowState <> FormWindowState.Normal Then r = FormObject.RestoreBounds
                Dim wsState As FormWindowState = FormObject.WindowState
                With m_oAppSettings_HKCU
                    ' don't use m_oAppSettings_HKCU.Write ( URM_HOME, FormObject, KeyPath )
                    .SaveSetting(KeyPath, "Name", formname)
                    .SaveSetting(KeyPath, "Left", r.X)
                    .SaveSetting(KeyPath, "Top", r.Y)
                    .SaveSetting(KeyPath, "Width", r.Width)
                    .SaveSetting(KeyPath, "Height", r.Height)
                    .SaveSetting(KeyPath, "WindowState", CInt(wsState))
                End With
            Catch

            End Try
        End If
    End Sub
End Class

''' <summary>
''' Carries a fixed "Language not supported" message, with or without an inner exception.
''' </summary>
Public Class LanguageNotSupportedException
    Inherits Exception

    Public Sub New()
        MyBase.New("Language not supported")
    End Sub
    Public Sub New(ByVal e As Exception)
        MyBase.New("Language not supported", e)
    End Sub

End Class

Public Class PluginInfo
    Public PluginName As String = ""
    Public PluginFileName As String = ""
    Public MustLoad As Boolean
    Public Loaded As Boolean
    ''' <summary>
    ''' New entries start as wanted but not yet loaded; nothing in this class changes those flags.
    ''' </summary>
    Sub New(ByVal Name As String, ByVal FileName As String)
        PluginName = Name
        PluginFileName = FileName
        MustLoad = True
        Loaded = False
    End Sub
End Class

Public Class KeyboardShortcuts
    ''' <summary>
    ''' GetShortcutString treats this value as the key code it shows as "Space".
    ''' </summary>
    Const I_Shortcuts = 32
    ''' <summary>
    ''' Modifier bits are read from the high part of a stored value, after dividing it by 256.
    ''' </summary>
    Const KB_SHIFT_MASK = 1
    Const KB_CTRL_MASK = 2
    Const KB_ALT_MASK = 4
    ''' <summary>
    ''' Each member's value is also its index into m_Shortcuts, so indices 0 through 12 are never
    ''' filled.
    ''' </summary>
    Enum CommandsWithShortcuts
        CopyBuffer0 = 13
        CopyBuffer1 = 14
        CopyBuffer2 = 15
        CopyBuffer3 = 16
        CopyBuffer4 = 17
        CopyBuffer5 = 18
        CopyBuffer6 = 19
        CopyBuffer7 = 20
        CopyBuffer8 = 21
        CopyBuffer9 = 22
        PasteBuffer0 = 23
        PasteBuffer1 = 24
        PasteBuffer2 = 25
        PasteBuffer3 = 26
        PasteBuffer4 = 27
        PasteBuffer5 = 28
        PasteBuffer6 = 29
        PasteBuffer7 = 30
        PasteBuffer8 = 31
        PasteBuffer9 = 32
    End Enum

    ''' <summary>
    ''' Holds indices 0 through 32. Each value is the modifier bits times 256 plus a key code, and 0
    ''' means no shortcut.
    ''' </summary>
    Dim m_Shortcuts(32) As Integer
    Dim m_oAppSettings_HKCU As CAppSettings

    Sub New(ByVal oAppSettings_HKCU As CAppSettings)
        m_oAppSettings_HKCU = oAppSettings_HKCU
    End Sub

    ''' <summary>
    ''' Reads entries S13 through S32 into the matching indices, using a stored default when a value
    ''' is missing.
    ''' </summary>
    Public Sub LoadShortcuts()
        With m_oAppSettings_HKCU
            m_Shortcuts(13) = .GetSetting("Keyboard Shortcuts", "S13", 816)
            m_Shortcuts(14) = .GetSetting("Keyboard Shortcuts", "S14", 817)
            m_Shortcuts(15) = .GetSetting("Keyboard Shortcuts", "S15", 818)
            m_Shortcuts(16) = .GetSetting("Keyboard Shortcuts", "S16", 819)
            m_Shortcuts(17) = .GetSetting("Keyboard Shortcuts", "S17", 820)
            m_Shortcuts(18) = .GetSetting("Keyboard Shortcuts", "S18", 821)
            m_Shortcuts(19) = .GetSetting("Keyboard Shortcuts", "S19", 822)
            m_Shortcuts(20) = .GetSetting("Keyboard Shortcuts", "S20", 823)
            m_Shortcuts(21) = .GetSetting("Keyboard Shortcuts", "S21", 824)
            m_Shortcuts(22) = .GetSetting("Keyboard Shortcuts", "S22", 825)
            m_Shortcuts(23) = .GetSetting("Keyboard Shortcuts", "S23", 560)
            m_Shortcuts(24) = .GetSetting("Keyboard Shortcuts", "S24", 561)
            m_Shortcuts(25) = .GetSetting("Keyboard Shortcuts", "S25", 562)
            m_Shortcuts(26) = .GetSetting("Keyboard Shortcuts", "S26", 563)
            m_Shortcuts(27) = .GetSetting("Keyboard Shortcuts", "S27", 564)
            m_Shortcuts(28) = .GetSetting("Keyboard Shortcuts", "S28", 565)
            m_Shortcuts(29) = .GetSetting("Keyboard Shortcuts", "S29", 566)
            m_Shortcuts(30) = .GetSetting("Keyboard Shortcuts", "S30", 567)
            m_Shortcuts(31) = .GetSetting("Keyboard Shortcuts", "S31", 568)
            m_Shortcuts(32) = .GetSetting("Keyboard Shortcuts", "S32", 569)
        End With
    End Sub

    ''' <summary>
    ''' Turns a stored value into text such as "Ctrl+Shift+A", or returns "" for an empty or
    ''' unrecognised entry.
    ''' </summary>
    Public Function GetShortcutString(ByVal Command As CommandsWithShortcuts) As String
        Dim LocalValue As Integer
        Dim ReturnValue As String = ""
        Dim Key As Integer
        Try
            ' An out-of-range command is caught, LocalValue stays 0, and the result is "".
            LocalValue = m_Shortcuts(Command)
        Catch

        End Try
        If LocalValue > 0 Then
            'Getting key
            Key = LocalValue Mod 256
            'Getting modifiers
            LocalValue = LocalValue \ 256
            ' Modifiers are always written in the order Ctrl, Shift, Alt, whatever their bit
            ' order. Example: 833 = 3*256 + 65 gives "Ctrl+Shift+A".
            If (LocalValue And KB_CTRL_MASK) = KB_CTRL_MASK Then
                ReturnValue = "Ctrl+"
            End If
            If (LocalValue And KB_SHIFT_MASK) = KB_SHIFT_MASK Then
                ReturnValue = ReturnValue & "Shift+"
            End If
            If ((LocalValue And KB_ALT_MASK) = KB_ALT_MASK) Then
                ReturnValue = ReturnValue & "Alt+"
            End If
            If Key = I_Shortcuts Then
                ReturnValue = ReturnValue & "Space"
            ElseIf (Key >= 48) And (Key <= 57) Then
                ' Key codes 48 to 57 become the digits 0 to 9.
                ReturnValue = ReturnValue & CStr(Key - 48).Trim
            ElseIf (Key >= 65) And (Key <= 90) Then
                ReturnValue = ReturnValue & Chr(Key)
            ElseIf (Key >= 112) And (Key <= 123) Then
                ' Key codes 112 to 123 become F1 to F12.
                ReturnValue = ReturnValue & "F" & CStr(Key - 111).Trim
            Else
                ' An unrecognised key clears the entry in memory, so later calls return "" at
                ' once; the stored setting is left unchanged.
                m_Shortcuts(Command) = 0
                Return ""
            End If
        End If

        Return ReturnValue
    End Function

End Class

' Saves a Windows Forms form's bounds and window state under a key for that form, and later puts
' the form back or centers it when no usable position is stored. SavePosition writes Name, Left,
' Top, Width, Height and WindowState under KeyName\form name. GetPosition reads the same values
' and checks them against the virtual screen. It then either applies them or centers the form on a
' monitor chosen by the mouse cursor or the IDE main window. Both methods use the settings object
' from the constructor, do nothing if it is Nothing or the form's name is blank, and swallow every
' exception inside.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports SolvaRen


Public Class FormRestore

    Private m_bCenteredByDefault As Boolean = True
    Private m_bNeverStartMinimized As Boolean = True
    ''' <summary>
    ''' Prefix of every per-form key; a form named frmMain stores its values under "NET Window
    ''' settings\frmMain".
    ''' </summary>
    Private m_sKeyName As String = "NET Window settings"

    Private m_oAppSettings_HKCU As SolvaRen.CAppSettings
    ''' <summary>
    ''' Used only when centering on a multi-monitor system, to find the monitor that holds the IDE
    ''' main window.
    ''' </summary>
    Private m_oDteMain As EnvDTE.DTE

Public Sub New(oAppSettingsObject As SolvaRen.CAppSettings, oDteMain As EnvDTE.DTE)
    m_oAppSettings_HKCU = oAppSettingsObject
    m_oDteMain = oDteMain

    m_bNeverStartMinimized = True
    m_bCenteredByDefault = True
  End Sub

Public Property AppSettings() As SolvaRen.CAppSettings
    Get
        Return m_oAppSettings_HKCU
    End Get

    Set(ByVal Value As SolvaRen.CAppSettings)
        m_oAppSettings_HKCU = Value
    End Set
End Property

Public Property CenteredByDefault() As Boolean
    Get
        Return m_bCenteredByDefault
    End Get

    Set(ByVal Value As Boolean)
        m_bCenteredByDefault = Value
    End Set
End Property

Public Property KeyName() As String
    Get
        Return m_sKeyName
    End Get

    Set(ByVal Value As String)
        m_sKeyName = Value
    End Set
End Property

Public Property NeverStartMinimized() As Boolean
    Get
        Return m_bNeverStartMinimized
    End Get

    Set(ByVal Value As Boolean)
        m_bNeverStartMinimized = Value
    End Set
End Property

Public Sub GetPosition(FormObject As System.Windows.Forms.Form)

    Dim rectRestore As Rectangle

	Dim sName As String = ""
	Dim sTempKey As String = ""

    ' With no settings store or a blank form name there is no key to read, so the form keeps its
    ' designer position.
    If m_oAppSettings_HKCU Is Nothing Then
      Exit Sub
    End If

    Try
      sName = FormObject.Name().Trim()
    Catch ex As Exception
    End Try

    If sName.Length = 0 Then Exit Sub
    sTempKey = m_sKeyName & "\" & sName

    Try
      Dim iScreenCount As Integer
      Dim iMultiMonitor As Integer
      Dim oScreen As CSysMetrics
      Dim iVirtualLeft, iVirtualTop, iVirtualWidth, iVirtualHeight As Long
      Dim wsState As FormWindowState

      ' sName now holds the stored Name value, not the form name; it stays empty until
      ' SavePosition has run for this form, which sends the form to the centering branch.
      sName = CStr(m_oAppSettings_HKCU.GetSetting(sTempKey, "Name", "")).Trim()
      oScreen = New CSysMetrics

      Try
        ' If the metric call throws, iScreenCount stays 0 and the system is treated as
        ' single-monitor.
        iScreenCount = oScreen.GetMetric(ESysMetric.SM_CMONITORS)
      Catch
      End Try
      If iScreenCount > 1 Then
        iMultiMonitor = 1
      Else
        iMultiMonitor = 0
      End If

      ' The virtual-screen bounds span all monitors; if they cannot be read, the origin falls back
      ' to 0,0 and the size to the primary screen's.
      Try
        iVirtualLeft = oScreen.GetMetric(ESysMetric.SM_XVIRTUALSCREEN)
      Catch
        iVirtualLeft = 0&
      End Try
      Try
        iVirtualTop = oScreen.GetMetric(ESysMetric.SM_YVIRTUALSCREEN)
      Catch
        iVirtualTop = 0&
      End Try
      Try
        iVirtualHeight = oScreen.GetMetric(ESysMetric.SM_CYVIRTUALSCREEN)
      Catch
        iVirtualHeight = oScreen.GetMetric(ESysMetric.SM_CYSCREEN)
      End Try
      Try
        iVirtualWidth = oScreen.GetMetric(ESysMetric.SM_CXVIRTUALSCREEN)
      Catch
        iVirtualWidth = oScreen.GetMetric(ESysMetric.SM_CXSCREEN)
      End Try

      With m_oAppSettings_HKCU
        Dim iRestoreLeft As Long = CLng(.GetSetting(sTempKey, "Left", FormObject.Left))
        Dim iRestoreTop As Long = CLng(.GetSetting(sTempKey, "Top", FormObject.Top))
        ' A saved rectangle that sticks out of the virtual screen sets the shared AlwaysCenter
        ' flag, which affects every form and later call, since nothing in this class clears it.
        ' Example: virtual left 0 and width 1920, with saved left 1500 and width 600, gives 1920 <
        ' 2100, so the flag is set.
        If ((iVirtualLeft > iRestoreLeft) Or (iVirtualTop > iRestoreTop) Or _
            (iVirtualWidth + iVirtualLeft) < CLng(.GetSetting(sTempKey, "Width", FormObject.Width)) + iRestoreLeft Or _
            (iVirtualHeight + iVirtualTop) < CLng(.GetSetting(sTempKey, "Height", FormObject.Height)) + iRestoreTop) Then
          .SaveSetting("Settings", "AlwaysCenter", 1)
        End If
        ' AlwaysCenter defaults to iMultiMonitor, so with two or more monitors and no stored flag
        ' the form is centered rather than restored.
        If sName.Length > 0 And Not CBool(.GetSetting("Settings", "AlwaysCenter", iMultiMonitor)) Then

          rectRestore.X = .GetSetting(sTempKey, "Left", FormObject.Left)
          rectRestore.Y = .GetSetting(sTempKey, "Top", FormObject.Top)
          ' Only tool windows get their saved size back; other border styles keep their current
          ' size and only move.
          Select Case FormObject.FormBorderStyle
            Case FormBorderStyle.FixedToolWindow, FormBorderStyle.SizableToolWindow
              rectRestore.Width = .GetSetting(sTempKey, "Width", FormObject.Width)
              rectRestore.Height = .GetSetting(sTempKey, "Height", FormObject.Height)
            Case Else
              rectRestore.Width = FormObject.Width
              rectRestore.Height = FormObject.Height
          End Select
          wsState = .GetSetting(sTempKey, "WindowState", CInt(FormObject.WindowState))

          If wsState = FormWindowState.Minimized AndAlso m_bNeverStartMinimized Then
            wsState = FormWindowState.Normal
          End If

          FormObject.SuspendLayout()
          ' Bounds is set before WindowState, so for a saved Maximized state the rectangle becomes
          ' the form's normal bounds.
          FormObject.Bounds = rectRestore
          FormObject.WindowState = wsState
          FormObject.ResumeLayout(True)
        Else
          Select Case FormObject.FormBorderStyle
            Case FormBorderStyle.FixedToolWindow, FormBorderStyle.SizableToolWindow
              rectRestore.Width = .GetSetting(sTempKey, "Width", FormObject.Width)
              rectRestore.Height = .GetSetting(sTempKey, "Height", FormObject.Height)
            Case Else
              rectRestore.Width = FormObject.Width
              rectRestore.Height = FormObject.Height
          End Select
          ' With CenteredByDefault off, X and Y keep their initial 0, so the form lands at the
          ' top-left corner at the size chosen above.
          If (m_bCenteredByDefault) Then

            If iScreenCount > 1 Then
              ' ContainingMouseCursor picks the monitor under the cursor; otherwise the monitor
              ' showing the IDE main window is used.
              If CBool(.GetSetting("Settings", "ContainingMouseCursor", 0)) Then
                Dim cMultiMonitors As CMultiMonitors
                Dim oMonitor As CMultiMonitor

                cMultiMonitors = New CMultiMonitors
                oMonitor = cMultiMonitors.MonitorForPoint(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y)
                ' Centers within the monitor. For a monitor at left 1920 and width 1280, a form
                ' 800 wide gives X = 1920 + 240 = 2160. The / operator yields a Double, which is
                ' rounded on assignment.
                rectRestore.X = oMonitor.Left + (oMonitor.Width - rectRestore.Width) / 2&
                rectRestore.Y = oMonitor.Top + (oMonitor.Height - rectRestore.Height) / 2&
              Else
                ' If the main window or its monitor cannot be resolved, the error is swallowed and
                ' X and Y stay 0.
                Try
                  Dim iMainWindowHandle As Integer
                  Dim cMultiMonitors As CMultiMonitors
                  Dim oMonitor As CMultiMonitor

                  iMainWindowHandle = m_oDteMain.MainWindow.HWnd

                  cMultiMonitors = New CMultiMonitors
                  oMonitor = cMultiMonitors.get_MonitorForWindow(iMainWindowHandle)
                  rectRestore.X = oMonitor.Left + (oMonitor.Width - rectRestore.Width) / 2&
                  rectRestore.Y = oMonitor.Top + (oMonitor.Height - rectRestore.Height) / 2&
                Catch
                End Try
              End If
            Else
              Dim iScreenHeight, iScreenWidth As Integer

              ' On a single monitor the form is centered within the maximized-window size,
              ' measured from 0,0 rather than from the work area's origin.
              iScreenHeight = oScreen.GetMetric(ESysMetric.SM_CYMAXIMIZED)
              iScreenWidth = oScreen.GetMetric(ESysMetric.SM_CXMAXIMIZED)
              rectRestore.X = (iScreenWidth - rectRestore.Width) / 2&
              rectRestore.Y = (iScreenHeight - rectRestore.Height) / 2&
            End If
          End If
          FormObject.SuspendLayout()
          FormObject.Bounds = rectRestore
          FormObject.ResumeLayout(True)
        End If
      End With
    Catch ex As Exception
    End Try

End Sub

''' <summary>
''' Stores Location and Size as they are in the current window state, except that a minimized or
''' maximized form stores its normal-state bounds.
''' The state itself is stored as its integer value.
''' </summary>
Public Sub SavePosition(FormObject As System.Windows.Forms.Form)

  Dim rectForm As Rectangle
  Dim wsState As FormWindowState

  Dim sName As String = ""
  Dim sTempKey As String = ""

    If m_oAppSettings_HKCU Is Nothing Then
      Exit Sub
    End If

    Try
      sName = FormObject.Name().Trim()
    Catch ex As Exception
    End Try

    If sName.Length = 0 Then Exit Sub
    sTempKey = m_sKeyName & "\" & sName

    ' A failure part-way through leaves the values already written in place and the later ones
    ' unchanged.
    Try
      rectForm.Location = FormObject.Location
      rectForm.Size = FormObject.Size
      wsState = FormObject.WindowState
      If wsState <> FormWindowState.Normal Then
        rectForm = FormObject.RestoreBounds
      End If

      With m_oAppSettings_HKCU
        ' Name is written so that GetPosition can tell a saved position from none.
        .SaveSetting(sTempKey, "Name", sName)
        .SaveSetting(sTempKey, "Left", rectForm.X)
        .SaveSetting(sTempKey, "Top", rectForm.Y)
        .SaveSetting(sTempKey, "Width", rectForm.Width)
        .SaveSetting(sTempKey, "Height", rectForm.Height)
        .SaveSetting(sTempKey, "WindowState", CInt(wsState))
      End With
    Catch ex As Exception
    End Try

  End Sub

End Class

' Lets the user view and edit the Code View Assistant settings stored under the "CVA" section of
' the settings object passed in, with a sub-dialog for the two colors. The constructor loads the
' stored values into the controls and keeps a copy of them. OK writes every value back and
' compares it with that copy to set SettingsChanged, which the caller reads after GetOption
' returns. A hint label explains each control, either at once on focus or through a 500 ms timer
' driven by mouse movement. Closing the form by any route saves the last tab and the window
' position.
Imports Microsoft.VisualStudio.CommandBars
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class FCVAOptions
    Dim m_oDteMain As EnvDTE.DTE
    Dim m_oAddIn As EnvDTE.AddIn
    Dim m_oAppSettings_HKCU As CyvaTor.CAppSettings
    Dim m_dteMain As EnvDTE.DTE
    Dim m_oFormRestore As Globals.FormRestore
    Dim m_oSupport As CyvaTor.CSuppGlobal


    Dim m_bOK As Boolean        'flag signaling if Ok was selected
    Dim m_bSettingsChanged As Boolean = False 'signals wheter anything has changed
    ''' <summary>
    ''' m_bEnable, m_bEOL, m_bShowBar, m_iRight and m_bBranchLines keep the values loaded in
    ''' InitOptions, so btnOK_Click can tell whether the user changed anything.
    ''' </summary>
    Dim m_bEnable As Boolean    'flag if provider has to be enabled
    Dim m_bEOL As Boolean       'signals  if EOL statement comments should be shown
    Dim m_bShowBar As Boolean
    Dim m_iRight As Integer
    Dim m_bBranchLines As Boolean
    ''' <summary>
    ''' These two defaults are the fallbacks given to GetSetting for the color keys.
    ''' </summary>
    Dim EOLDEFCOLOR As UInteger = &HD7D7D7
    Dim HSPOTDEFCOLOR As UInteger = &HBEBEFF

    Dim m_iEOLColor As Integer = EOLDEFCOLOR
    Dim m_iHSpotColor As Integer = HSPOTDEFCOLOR
    ''' <summary>
    ''' Set only when the colors dialog is confirmed; it joins the change test in btnOK_Click
    ''' because colors have no control to compare against.
    ''' </summary>
    Dim m_bColorChanged As Boolean = False
    ''' <summary>
    ''' Every setting this dialog reads or writes goes under this section name.
    ''' </summary>
    Const S_REG_KEY As String = "CVA"

    Public ReadOnly Property SettingsChanged() As Boolean
        Get
            Return m_bSettingsChanged
        End Get
    End Property
    '
    Public Sub New(ByVal DteMainObj As EnvDTE.DTE, ByVal AddInObj As EnvDTE.AddIn, ByVal AppSettingsObj As CyvaTor.CAppSettings, ByVal dteMain As EnvDTE.DTE)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        m_oDteMain = DteMainObj
        m_oAddIn = AddInObj
        m_oAppSettings_HKCU = AppSettingsObj
        m_dteMain = dteMain

        ' Must run after InitializeComponent, because it writes straight into the designer's
        ' controls.
        InitOptions()

        m_oSupport = New CyvaTor.CSuppGlobal
        m_oSupport.InitHtmlHelp()

    End Sub
    'loads regkeys
    Private Sub InitOptions()
        With m_oAppSettings_HKCU
            chkEnable.Checked = .GetSetting(S_REG_KEY, "Enabled", 1)
            m_bEnable = chkEnable.Checked
            chkEOL.Checked = .GetSetting(S_REG_KEY, "ShowEolDetails", 1)
            m_bEOL = chkEOL.Checked
            chkShowBar.Checked = .GetSetting(S_REG_KEY, "ShowRHS", 1)
            m_bShowBar = chkShowBar.Checked
            txtRight.Text = .GetSetting(S_REG_KEY, "RHSCharPos", 80)
            m_iRight = txtRight.Text
            ' The column box is usable only while the bar option is on; chkShowBar_Click keeps
            ' this in step afterwards.
            txtRight.Enabled = chkShowBar.Checked
            chkBranchLines.Checked = .GetSetting(S_REG_KEY, "ShowBranchLines", 1)
            m_bBranchLines = chkBranchLines.Checked

            m_iEOLColor = .GetSetting(S_REG_KEY, "EOLColor", CInt(EOLDEFCOLOR))
            m_iHSpotColor = .GetSetting(S_REG_KEY, "HotSpotColor", CInt(HSPOTDEFCOLOR))
            'must be the nasty way...
            If .GetSetting(S_REG_KEY, "LastTab", 1) = 0 Then
                TabControl1.SelectedIndex = 0
            Else
                TabControl1.SelectedIndex = 1
            End If
        End With


    End Sub

    ''' <summary>
    ''' Shows the form modally and returns True only if OK was clicked; Cancel or closing the window
    ''' leaves m_bOK False.
    ''' </summary>
    Public Function GetOption() As Boolean
        Me.ShowDialog()
        Return m_bOK
    End Function

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            m_oSupport.htmlhelp.ShowTopic("htm\CodeViewAssistant_Overview.htm")
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_bOK = False
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        m_bOK = True
        With m_oAppSettings_HKCU
            ' Checkboxes are stored as 1 or 0, matching the defaults read in InitOptions.
            .SaveSetting(S_REG_KEY, "Enabled", IIf(chkEnable.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowEolDetails", IIf(chkEOL.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowRHS", IIf(chkShowBar.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "RHSCharPos", CInt(txtRight.Text))
            .SaveSetting(S_REG_KEY, "ShowBranchLines", IIf(chkBranchLines.Checked, 1, 0))
            'save colors
            .SaveSetting(S_REG_KEY, "EOLColor", m_iEOLColor)
            .SaveSetting(S_REG_KEY, "HotSpotColor", m_iHSpotColor)
        End With
        'compare to see if we need to inform CsFile 
        If m_bEnable <> chkEnable.Checked Or m_bEOL <> chkEOL.Checked Or m_bShowBar <> chkShowBar.Checked Or _
                m_iRight <> CInt(txtRight.Text) Or m_bBranchLines <> chkBranchLines.Checked Or m_bColorChanged Then
            m_bSettingsChanged = True
        End If
        Me.Close()
    End Sub

    Private Sub FCVAOptions_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs for OK, Cancel and the window's close box alike, so the tab and position are saved
        ' even when the settings are not.
        m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "LastTab", TabControl1.SelectedIndex)
        m_oFormRestore.SavePosition(Me)
        m_oFormRestore = Nothing
        ' The timer exists only after the first delayed hint, so it may still be Nothing here.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub chkEOL_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEOL.Enter
        lblHint.Text = sHintchkEOL
    End Sub

    Private Sub chkShowBar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowBar.Click
        If chkShowBar.Checked Then
            txtRight.Enabled = True
        Else
            txtRight.Enabled = False
        End If
    End Sub

    Private Sub chkShowBar_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowBar.Enter
        lblHint.Text = sHintchkShowBar
    End Sub

    Private Sub btnColors_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnColors.Enter
        lblHint.Text = sHintbtnColors
    End Sub

    Private Sub txtRight_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRight.Enter
        lblHint.Text = sHinttxtRight
        txtRight.SelectAll()
    End Sub

    Private Sub chkBranchLines_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBranchLines.Enter
        lblHint.Text = sHintchkBranchLines
    End Sub

    ''' <summary>
    ''' Clamps the column to 20..400 when focus leaves: "120" stays 120, while "15", "500" or "abc"
    ''' all become 80. The Finally rewrites the box so it always shows the value that was used.
    ''' </summary>
    Private Sub txtRight_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRight.Leave
        Dim iMax As Integer
        Try
            iMax = txtRight.Text
            If iMax < 20 Or iMax > 400 Then
                iMax = 80
            End If
        Catch
            iMax = 80
        Finally
            txtRight.Text = iMax.ToString()
        End Try
    End Sub
#Region " Hints and other informations "
    ''' <summary>
    ''' WithEvents binds oTmrDelayedHint_Elapsed; the timer is created in SetDelayedHint and
    ''' disposed in FormClosing.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer
    Dim sDelayedHint As String
    Dim sHintchkEOL As String
    Dim sHintchkShowBar As String
    Dim sHinttxtRight As String
    Dim sHintchkBranchLines As String
    Dim sHintchkEnable As String
    Dim sHintbtnColors As String
    Dim sHintbtnOK As String
    Dim sHintbtnCancel As String
    Dim sHintbtnHelp As String


    ''' <summary>
    ''' Called from Me_Load; until then every hint string is Nothing.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintchkEOL = "Check this option in order to have end-of-line descriptive information displayed."
        sHintchkShowBar = "Check this to display a vertical line in the code editor window, which can be used to visualize a virtual maximum line length."
        sHinttxtRight = "Enter here the code editor column at which the right hand indicator should be shown."
        sHintchkBranchLines = "Check this to display branch lines for members."
        sHintchkEnable = "Check to enable Code View Assistant."
        sHintbtnColors = "Click to change the current colors."
        sHintbtnOK = "Click to apply changes (this dialog will close)."
        sHintbtnCancel = "Click to cancel changes and close this dialog."
        sHintbtnHelp = "Click to view this subsystem's online documentation."
    End Sub

    Private Sub chkEOL_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEOL.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEOL)
    End Sub

    Private Sub chkShowBar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkShowBar.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkShowBar)
    End Sub

    Private Sub txtRight_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtRight.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtRight)
    End Sub

    Private Sub chkBranchLines_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkBranchLines.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkBranchLines)

    End Sub

    Private Sub chkEnable_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnable.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnable)
    End Sub

    Private Sub btnCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnCancel)
    End Sub

    Private Sub btnHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnHelp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnHelp)
    End Sub

    Private Sub btnOK_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnOK)
    End Sub

    Private Sub btnColors_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnColors.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnColors)
    End Sub

    ''' <summary>
    ''' Passes no hint, so a pause over the form itself leads the timer to show the general prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Restarts the 500 ms countdown only when the target hint text differs from the pending one.
    ''' Moving within one control does not delay it, while moving to another control within 500 ms
    ''' replaces the pending text before it shows. Repeated events at the same point are dropped by
    ''' ShowDescription.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        If Not ShowDescription(X, Y) Then Exit Sub
        If sHint <> sDelayedHint Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer
                ' With the form as SynchronizingObject, Elapsed is raised on the UI thread, so the
                ' handler can set lblHint directly.
                oTmrDelayedHint.SynchronizingObject = Me
                oTmrDelayedHint.Interval = 500
            End If
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' One-shot: the timer is stopped at once and is started again only by SetDelayedHint.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
    End Sub

    ''' <summary>
    ''' The Static variables keep the last pointer position across calls. A second call with the
    ''' same point, e.g. (10,5) twice, returns False. (-1,-1) always returns True and leaves the
    ''' stored point unchanged.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static X_old As Integer
        Static Y_old As Integer

        If X = -1 And Y = -1 Then
            Return True
        ElseIf X_old = X And Y_old = Y Then
            Return False
        Else
            X_old = X
            Y_old = Y
            Return True
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub
#End Region
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        SetHintVariables()
        ClearDescription(-1, -1)

        ' FormRestore is created here rather than in the constructor and is released again in
        ' FormClosing after it saves the position.
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_oDteMain)
        m_oFormRestore.GetPosition(Me)
    End Sub

    Private Sub btnColors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColors.Click
        Dim m_FColors As New FColors
        ' Passes the current colors, including any changed earlier in this session, so reopening
        ' the dialog starts from the last choice.
        m_FColors.Init(m_iEOLColor, m_iHSpotColor, m_oAppSettings_HKCU, m_dteMain)
        m_FColors.ShowDialog()
        ' Colors are adopted only if the sub-dialog was confirmed; they reach the settings only if
        ' this dialog's OK is then clicked.
        If m_FColors.bOK Then
            m_iEOLColor = m_FColors.EolColor
            m_iHSpotColor = m_FColors.HSpotColor
            m_bColorChanged = True  'will be saved and also trigger a refresh of documents
        End If
        ' Shutdown is called whether or not the colors were accepted.
        m_FColors.Shutdown()
        m_FColors = Nothing
    End Sub

End Class

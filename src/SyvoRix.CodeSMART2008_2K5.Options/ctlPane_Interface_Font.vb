' Backs an options pane where two pairs of radio buttons choose between the Tahoma default and a
' custom font for the Explorer and Results tool windows. InitOptions loads both choices from the
' user settings store, and SaveOptions writes them back as 1 or 0. Focusing a button raises
' ShowHint at once with its help text. Mouse moves go through SetDelayedHint, which restarts a
' half-second timer when the hovered hint changes; when it elapses, ShowHint carries that hint or
' a generic prompt.
Imports System.Timers
Imports CyvaTor.GlobalTypes.modGeneral
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility.modFileUtils
Imports SyvoRix.CodeSMART2008_2K5.Utility.modGUIUtils

Public Class ctlPane_Interface_Font

    ' abstract

    '''''
    ' Implements the interface for the Interface font options 
    '''''

    Public Event ShowHint(ByVal HintMsg As String)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Events
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Const S_REG_KEY As String = "Settings\Fonts"


    '----- font options
    Private _bExplorer As Boolean
    ''' <summary>
    ''' These hold the values last read by InitOptions; SaveOptions reads the radio buttons instead,
    ''' so these fields are never written to the store.
    ''' </summary>
    Private _bResults As Boolean


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Public interface: Common tab (stolen from frmOptions.vb)
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub InitOptions()

        '----- Explorer font
        _bExplorer = True
        ' True is the fallback, so a failed read leaves the custom font selected.
        Try
            ' A missing value reads as 1; the stored number is converted to Boolean, so any
            ' nonzero value means custom and 0 means default.
            _bExplorer = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Explorer", 1)
        Catch
        End Try

        radExplorerDefault.Checked = Not _bExplorer
        radExplorerCustom.Checked = _bExplorer


        '----- Results font
        _bResults = False
        Try
            ' A missing value reads as 0, the Tahoma default. If the read throws, the False set
            ' above is kept.
            _bResults = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Results", 0)
        Catch
        End Try

        radResultDefault.Checked = Not _bResults
        radResultCustom.Checked = _bResults

    End Sub

    ''' <summary>
    ''' Only the Custom buttons are consulted; each choice is written as 1 or 0, the numbers
    ''' InitOptions converts back.
    ''' </summary>
    Public Sub SaveOptions()

        '----- Explorer font
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Explorer", IIf(radExplorerCustom.Checked, 1, 0))


        '----- Results font
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Results", IIf(radResultCustom.Checked, 1, 0))

    End Sub








    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Hints stuff
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    '----- Tooltips/Delayed hint
    Private WithEvents oTmrDelayedHint As Timers.Timer
    ''' <summary>
    ''' Holds the hint waiting for the timer; it is Nothing until the first SetDelayedHint call, and
    ''' an empty string selects the generic prompt.
    ''' </summary>
    Private sDelayedHint As String


#Region " Declarations "
    '------ Hints
    Private sHintradExplorer As String
    Private sHintradResults As String
#End Region


    '''''
    ' Initializes hint variables
    '''''
    Private Sub SetHintVariables()

        sHintradExplorer = "Use these options to specify whether or not CodeSMART should apply the system " & _
                        "'icon' font style to its Explorer toolwindows, instead of the 'Tahoma' default font."

        sHintradResults = "Use these options to specify whether or not CodeSMART should apply the Visual Studio 'Find Results' " & _
                    "toolwindow font style to its Results toolwindows, instead of the 'Tahoma' default font."

    End Sub


    ''' <summary>
    ''' Moves over the pane background pass no hint, so the pending hint becomes empty and the
    ''' generic prompt follows after the delay.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

        SetDelayedHint(X, Y)

    End Sub

    ''' <summary>
    ''' The timer restarts only when the hint text changes: leaving the Explorer buttons for the
    ''' background sets sDelayedHint to "" and restarts it, while further background moves at new
    ''' coordinates leave the countdown running.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer

                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start resets the countdown, so the hint appears 500 ms after the last
            ' change.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub

    ''' <summary>
    ''' With the pane as SynchronizingObject, System.Timers.Timer raises Elapsed on the UI thread,
    ''' so ShowHint handlers run there too.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        ' Timers.Timer repeats by default; stopping here makes each start fire once.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

    ''' <summary>
    ''' Returns False only when the point equals the previous one; (-1, -1) always returns True and
    ''' is not stored. Example: (10, 5), (10, 5), (10, 6) gives True, False, True. The statics start
    ''' at 0, so a first call with (0, 0) returns False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        Static nLastX As Integer
        Static nLastY As Integer

        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf nLastX = X And nLastY = Y Then
            ShowDescription = False
        Else
            nLastX = X
            nLastY = Y
            ShowDescription = True
        End If

    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ClearDescription(e.X, e.Y)

    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error Resume Next

        '----- Init our key variables
        SetHintVariables()

        ' (-1, -1) passes ShowDescription, and with sDelayedHint still Nothing the timer is
        ' created and started, so the generic prompt appears half a second after loading.
        ClearDescription(-1, -1)

    End Sub

    ''' <summary>
    ''' Stopping and releasing the timer keeps Elapsed from firing into the disposed pane.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Keyboard focus shows the hint immediately, bypassing the delay and leaving sDelayedHint
    ''' unchanged.
    ''' </summary>
    Private Sub radExplorer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radExplorerDefault.Enter, _
                                                                                       radExplorerCustom.Enter

        RaiseEvent ShowHint(sHintradExplorer)

    End Sub

    Private Sub radExplorer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radExplorerDefault.MouseMove, _
                                                                                                                     radExplorerCustom.MouseMove

        SetDelayedHint(e.X, e.Y, sHintradExplorer)

    End Sub

    Private Sub radResult_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radResultDefault.Enter, _
                                                                                          radResultCustom.Enter

        RaiseEvent ShowHint(sHintradResults)

    End Sub

    Private Sub radResult_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radResultDefault.MouseMove, _
                                                                                                                    radResultCustom.MouseMove

        SetDelayedHint(e.X, e.Y, sHintradResults)

    End Sub


End Class

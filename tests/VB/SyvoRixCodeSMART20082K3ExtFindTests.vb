Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K3.ExtFind
Imports Xunit
Imports StandInIde = VisualStudioStandIn.StandInIde

''' <summary>
''' Part 052 (SyvoRix.CodeSMART2008_2K3.ExtFind): extended find and replace of the VS 2003 edition, through the find
''' component (RenviMex.CExtFindClass) and the window handler (GalbeVex2K3.CWindowHandlerClass) that the COM
''' stand-ins create, on the stand-in IDE over two source files.
''' </summary>
Public Class SyvoRixCodeSMART20082K3ExtFindTests
    Implements IDisposable

    Private ReadOnly m_sFolder As String = IdeFolder("Order.vb", "Public Class Order" & vbCrLf & "    Public Total As Decimal" & vbCrLf & "End Class" & vbCrLf, "Invoice.vb", "Public Class Invoice" & vbCrLf & "    Function Sum() As Decimal" & vbCrLf & "    End Function" & vbCrLf & "End Class" & vbCrLf)
    Private ReadOnly m_oIde As StandInIde
    Private ReadOnly m_oExtFind As ExtendedFind
    ''' <summary>
    ''' Polls every 50 ms from the UI message loop, which keeps running while the modal Find and
    ''' Replace dialog is open, so the tick handler can fill in and press that dialog.
    ''' </summary>
    Private ReadOnly m_oTimer As New Timer With {.Interval = 50}

    ''' <summary>
    ''' The face copier engine is initialised with the IDE and add-in before ExtendedFind is built
    ''' over the same pair.
    ''' </summary>
    Public Sub New()
        ComStandIns.ComStandIns.Register()
        m_oIde = StandInIde.Open(m_sFolder)
        Dim oAddIn As EnvDTE.AddIn = m_oIde.AddAddIn("AxtCs2008_2K3.Connect", Nothing)
        SyvoRix.CodeSMART2008_2K3.Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Init(m_oIde.Dte, oAddIn, New DefaultSettings())
        m_oExtFind = New ExtendedFind(m_oIde.Dte, oAddIn, New DefaultSettings(), New DefaultSettings(), Nothing)
    End Sub

    ''' <summary>
    ''' The timer goes first so that no tick runs against forms after the find component has shut
    ''' down, and the folder goes last.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_oTimer.Dispose()
        m_oExtFind.Shutdown()
        Directory.Delete(m_sFolder, True)
    End Sub

    ''' <summary>The add-in's settings, none stored: each setting is its default.</summary>
    Private NotInheritable Class DefaultSettings
        Implements SolvaRen.CAppSettings

        Public Property RootKey As SolvaRen.ESettingsRoot Implements SolvaRen._CAppSettings.RootKey
        Public Property MainBranch As String Implements SolvaRen._CAppSettings.MainBranch
        Public Property CompanyName As String Implements SolvaRen._CAppSettings.CompanyName
        Public Property AppName As String Implements SolvaRen._CAppSettings.AppName
        Public ReadOnly Property LastApiError As Integer Implements SolvaRen._CAppSettings.LastApiError

        Public Sub Init(ByRef CompanyName As String, ByRef AppName As String) Implements SolvaRen._CAppSettings.Init
        End Sub

        ''' <summary>
        ''' Hands back whatever default the caller passed, so every setting reads as its default.
        ''' SaveSetting below discards its value, so nothing read later changes.
        ''' </summary>
        Public Function GetSetting(ByRef Section As String, ByRef Key As String, Optional ByRef [Default] As Object = Nothing) As Object Implements SolvaRen._CAppSettings.GetSetting
            Return [Default]
        End Function

        Public Sub SaveSetting(ByRef Section As String, ByRef Key As String, ByRef Setting As Object) Implements SolvaRen._CAppSettings.SaveSetting
        End Sub
    End Class

    ''' <summary>
    ''' Controls.Find with True searches all nested children. Single throws when no control or more
    ''' than one has the name, so a renamed or duplicated control fails the test at once.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal oParent As Control, ByVal sName As String) As T
        Return CType(oParent.Controls.Find(sName, True).Single(), T)
    End Function

    <Fact>
    Public Sub FindAndReplaceTwoCommandListsTheMatchesOfBothFilesInPaneTwo()
        ' The tick stops the timer before acting, so the dialog is filled only once even if it
        ' stays open across later ticks.
        AddHandler m_oTimer.Tick, Sub()
                                      Dim oForm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal AndAlso f.Text = "Find and Replace")
                                      If oForm Is Nothing Then Return
                                      m_oTimer.Stop()
                                      Find(Of TextBox)(oForm, "txtFind").Text = "Decimal"
                                      ' Index 2 is whatever third scope the combo lists. The test
                                      ' relies on it covering both files.
                                      Find(Of ComboBox)(oForm, "cboScope").SelectedIndex = 2
                                      Find(Of Button)(oForm, "btnFind").PerformClick()
                                      If oForm.Visible Then oForm.Close()
                                  End Sub
        ' The tool windows are created first so that the command has a results pane to fill.
        m_oExtFind.CreateWindows()
        m_oTimer.Start()

        ' HandleCommand stays inside the modal dialog until the tick handler clicks Find and
        ' closes it. It returns True when the command name is one the component handles.
        Assert.True(m_oExtFind.HandleCommand("FindAndReplace2", 2))

        ' When several tool windows share the caption prefix, the last one made is taken, and its
        ' Object is the WinForms control that hosts the results.
        Dim oPane = CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith("Find & Replace 2")).Object, Control)
        ' Each row is reduced to file name and line, taken from the first two subitems, for
        ' example "Order.vb:2".
        Dim aRows = Find(Of ListView)(oPane, "lvwResults").Items.Cast(Of ListViewItem)().Select(Function(i) Path.GetFileName(i.SubItems(0).Text) & ":" & i.SubItems(1).Text).ToArray()
        Assert.Equal({"Invoice.vb:2", "Order.vb:2"}, aRows)
    End Sub
End Class

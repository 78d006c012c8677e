Imports System.IO
Imports VisualStudioStandIn
Imports Xunit

''' <summary>
''' Part 019 (SyvoRix.CodeSMART2008_2K3.XMLAnalyzer): the "Code Commenting Analyzer" commands hand the work to the
''' XML analyzer component of the VS 2003 edition (the COM class SolreLin.CXMLAnalyzerClass), which the COM stand-ins
''' create; its result pane is a tool window listing the active XML document's elements.
''' </summary>
Public Class SyvoRixCodeSMART20082K3XMLAnalyzTests
    Implements IDisposable

    Private Const S_ORDER As String = "<order id=""7"">" & vbCrLf & "  <line sku=""A1"" qty=""2""/>" & vbCrLf & "  <note>fast</note>" & vbCrLf & "</order>" & vbCrLf

    ''' <summary>Closes each message box that a command shows, keeping its title.</summary>
    Private ReadOnly m_tmrBoxes As New Timer With {.Interval = 50}
    ''' <summary>
    ''' Titles of the modal forms the timer closed. The test expects this list to be empty, so any
    ''' box that a command shows makes it fail.
    ''' </summary>
    Private ReadOnly m_asShown As New List(Of String)

    Public Sub New()
        ComStandIns.ComStandIns.Register()
        AddHandler m_tmrBoxes.Tick, Sub()
                                        ' FirstOrDefault takes one visible modal form per tick, so
                                        ' a second box waits for the next 50 ms tick.
                                        Dim frm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.Modal)
                                        If frm Is Nothing Then Return
                                        m_asShown.Add(frm.Text)
                                        frm.Close()
                                    End Sub
        m_tmrBoxes.Start()
    End Sub

    ''' <summary>The add-in's settings (HKCU), over a dictionary.</summary>
    Private NotInheritable Class DictionarySettings
        Implements SolvaRen.CAppSettings

        ''' <summary>
        ''' Each key joins section and key with a backslash, so section "A" and key "B" are stored
        ''' under "A\B".
        ''' </summary>
        Private ReadOnly m_dValues As New Dictionary(Of String, Object)

        Public Property RootKey As SolvaRen.ESettingsRoot Implements SolvaRen._CAppSettings.RootKey
        Public Property MainBranch As String Implements SolvaRen._CAppSettings.MainBranch
        Public Property CompanyName As String Implements SolvaRen._CAppSettings.CompanyName
        Public Property AppName As String Implements SolvaRen._CAppSettings.AppName
        Public ReadOnly Property LastApiError As Integer Implements SolvaRen._CAppSettings.LastApiError

        ''' <summary>
        ''' Init does nothing, so the properties keep whatever values were assigned to them.
        ''' </summary>
        Public Sub Init(ByRef CompanyName As String, ByRef AppName As String) Implements SolvaRen._CAppSettings.Init
        End Sub

        Public Function GetSetting(ByRef Section As String, ByRef Key As String, Optional ByRef [Default] As Object = Nothing) As Object Implements SolvaRen._CAppSettings.GetSetting
            ' A key that was never saved gives back the Default passed in, or Nothing when none is
            ' passed.
            Return If(m_dValues.ContainsKey(Section & "\" & Key), m_dValues(Section & "\" & Key), [Default])
        End Function

        Public Sub SaveSetting(ByRef Section As String, ByRef Key As String, ByRef Setting As Object) Implements SolvaRen._CAppSettings.SaveSetting
            ' Saving the same key again overwrites the value instead of failing.
            m_dValues(Section & "\" & Key) = Setting
        End Sub
    End Class

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer is stopped before it is disposed, so it no longer closes forms once the test
        ' ends.
        m_tmrBoxes.Stop()
        m_tmrBoxes.Dispose()
    End Sub

    <Fact>
    Public Sub CodeCommentingAnalyzerListsTheElementsOfTheXmlDocumentAndBrowsesToOne()
        Dim oIde As StandInIde = StandInIde.Open(Path.Combine(IdeFolder("Order.xml", S_ORDER), "Order.xml"))
        ' As the add-in's OnConnection does before any pane is made.
        SyvoRix.CodeSMART2008_2K3.Globals.CbrButtonInitializer.CommandbarFaceCopierEngine_Init(CType(oIde.Dte, EnvDTE.DTE), Nothing, New DictionarySettings())
        ' Only the DTE is passed; the other six arguments are Nothing.
        Dim oAnalyzer As New SyvoRix.CodeSMART2008_2K3.XMLAnalyzer.XmlAnalyzer(CType(oIde.Dte, EnvDTE.DTE), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Assert.True(oAnalyzer.HandleCommand("CodeCommentingAnalyzer"))
        Assert.Empty(m_asShown)
        ' Find with True also searches nested controls, so the list is found wherever it sits in
        ' the tool window's control.
        Dim lvwRows As ListView = CType(CType(oAnalyzer.Window.Object, Control).Controls.Find("lvwResults", True)(0), ListView)
        ' Each row is reduced to its sub-item texts joined by "|". The rows' count, order and
        ' texts must all match.
        Assert.Equal({"1|2|/order|id=7", "2|4|/order/line|sku=A1; qty=2", "3|4|/order/note|"},
                     lvwRows.Items.Cast(Of ListViewItem)().Select(Function(r) String.Join("|", r.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))).ToArray())

        lvwRows.Items(2).Selected = True
        Assert.True(oAnalyzer.HandleCommand("ResultPane_BrowseInCode"))
        Assert.Equal(3, CType(oIde.Dte.ActiveDocument.Selection, EnvDTE.TextSelection).CurrentLine)
    End Sub

End Class

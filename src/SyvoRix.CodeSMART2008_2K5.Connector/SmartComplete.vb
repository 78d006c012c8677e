' The 2K5 edition's SmartComplete list (SyvoRix.CodeSMART2008_2K5.SmartComplete), which no part holds: only the
' members that the keyboard hook calls. While a Visual Basic word is typed, a list shows the statements that begin
' with it (control statements, other keywords and statements, as the options ask); Enter (which the hook sends for
' Tab) or a double click puts the chosen one in the word's place, Escape closes the list. No store of user defined
' statements is known, so those add none.
Namespace Global.SyvoRix.CodeSMART2008_2K5.SmartComplete

    Public Class SmartComplete

        Private Shared ReadOnly S_CONTROL_STATEMENTS As String() = {"Do", "Do Until", "Do While", "Else", "ElseIf", "End If", "End Select", "End Try", "End Using", "End While", "End With", "Exit Do", "Exit For", "Exit Function", "Exit Sub", "For", "For Each", "If", "Loop", "Loop Until", "Loop While", "Next", "Return", "Select Case", "Case", "Case Else", "Catch", "Continue", "Finally", "GoTo", "SyncLock", "Throw", "Try", "Using", "While", "With"}
        Private Shared ReadOnly S_STANDARD_STATEMENTS As String() = {"AddHandler", "Class", "Const", "Dim", "End Class", "End Enum", "End Function", "End Module", "End Property", "End Structure", "End Sub", "Enum", "Event", "Friend", "Function", "Imports", "Inherits", "Implements", "Module", "MustOverride", "Namespace", "Overridable", "Overrides", "Private", "Property", "Protected", "Public", "RaiseEvent", "ReadOnly", "RemoveHandler", "Shared", "Structure", "Sub"}

        Private ReadOnly m_aStatements As New List(Of String)
        Private WithEvents m_lstList As System.Windows.Forms.ListBox
        Private m_frmList As System.Windows.Forms.Form
        Private m_tdDocument As EnvDTE.TextDocument

        Public Sub New(ByVal DteObject As EnvDTE.DTE, ByVal DbServerObject As SyvoRix.CodeSMART2008_2K5.Globals.DbServer, ByVal CodeEngine As CyvaTor.CCodeEngine, ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AddControlStatements As Boolean, ByVal AddStandardStatements As Boolean, ByVal AddUserDefinedStatements As Boolean)
            RebuildOnSettingsChanged(AddControlStatements, AddStandardStatements, AddUserDefinedStatements)
        End Sub

        Public Sub RebuildOnSettingsChanged(ByVal AddControlStatements As Boolean, ByVal AddStandardStatements As Boolean, ByVal AddUserDefinedStatements As Boolean)
            m_aStatements.Clear()
            If AddControlStatements Then m_aStatements.AddRange(S_CONTROL_STATEMENTS)
            If AddStandardStatements Then m_aStatements.AddRange(S_STANDARD_STATEMENTS)
            m_aStatements.Sort(StringComparer.OrdinalIgnoreCase)
        End Sub

        ''' <summary>Whether the list is shown (the hook then lets the next letters refine it).</summary>
        Public Function IsActive() As Boolean
            Return m_frmList IsNot Nothing AndAlso m_frmList.Visible
        End Function

        Public ReadOnly Property CertainCompletorVisible As Boolean
            Get
                Return IsActive()
            End Get
        End Property

        ''' <summary>
        ''' The key of TypedChar is down: the word is the one before the caret and that letter. Shows the statements
        ''' that begin with it, the first one chosen, or hides the list when none does.
        ''' </summary>
        Public Sub ShowSC(ByVal TextDocument As EnvDTE.TextDocument, ByVal TypedChar As String, ByVal LastWord As String)
            m_tdDocument = TextDocument
            Dim sWord As String = WordBeforeCaret() & TypedChar
            Dim aMatches As String() = m_aStatements.FindAll(Function(s) s.StartsWith(sWord, StringComparison.OrdinalIgnoreCase)).ToArray()
            If aMatches.Length = 0 Then
                HideSC()
                Return
            End If
            If m_frmList Is Nothing Then
                m_lstList = New System.Windows.Forms.ListBox With {.Name = "lstSmartComplete", .Dock = System.Windows.Forms.DockStyle.Fill}
                m_frmList = New System.Windows.Forms.Form With {.Name = "SmartComplete", .Text = "SmartComplete", .FormBorderStyle = System.Windows.Forms.FormBorderStyle.None, .ShowInTaskbar = False, .TopMost = True}
                m_frmList.Controls.Add(m_lstList)
            End If
            m_lstList.Items.Clear()
            m_lstList.Items.AddRange(aMatches)
            m_lstList.SelectedIndex = 0
            m_frmList.Show()
        End Sub

        Public Sub HideSC()
            If m_frmList IsNot Nothing Then m_frmList.Hide()
        End Sub

        Private Function WordBeforeCaret() As String
            Dim epCaret As EnvDTE.EditPoint = m_tdDocument.Selection.ActivePoint.CreateEditPoint()
            Dim sLine As String = epCaret.GetLines(epCaret.Line, epCaret.Line + 1).Substring(0, epCaret.LineCharOffset - 1)
            Return System.Text.RegularExpressions.Regex.Match(sLine, "\w*$").Value
        End Function

        ''' <summary>Puts the chosen statement in the place of the word before the caret.</summary>
        Private Sub Complete()
            Dim sStatement As String = CStr(m_lstList.SelectedItem)
            HideSC()
            If sStatement Is Nothing Then Return
            Dim epEnd As EnvDTE.EditPoint = m_tdDocument.Selection.ActivePoint.CreateEditPoint()
            Dim epStart As EnvDTE.EditPoint = epEnd.CreateEditPoint()
            epStart.CharLeft(WordBeforeCaret().Length)
            epStart.Delete(epEnd)
            epStart.Insert(sStatement)
            m_tdDocument.Selection.MoveToPoint(epStart)
        End Sub

        Private Sub m_lstList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_lstList.KeyDown
            If e.KeyCode = System.Windows.Forms.Keys.Enter Then
                Complete()
            ElseIf e.KeyCode = System.Windows.Forms.Keys.Escape Then
                HideSC()
            End If
        End Sub

        Private Sub m_lstList_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles m_lstList.DoubleClick
            Complete()
        End Sub

    End Class

End Namespace

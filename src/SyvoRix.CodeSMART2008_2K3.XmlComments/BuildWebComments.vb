' Shows a dialog where the user picks an output folder and either every Visual Basic project of
' the open solution or a selection of them, then writes linked HTML pages that describe their code
' elements and doc comments. LoadFormHelper fills the project list and shows the dialog. If
' btnOK_Click confirmed, it calls GenerateSolutionWebPage, which writes the solution page and
' calls GenerateProjectWebPage for each chosen project. Each project folder gets a frameset page,
' a navigation frame CWP0.HTM built by walking the code model, a project page CWP2.HTM, and one
' CWPn.HTM per type, function, property, accessor or variable, numbered from the shared counter
' m_UniqueID. Pages are created by relative name in the current directory, and Console output is
' re-pointed at each writer, so every caller sets Console back to its own writer after a nested
' page is written.
Option Strict Off
Option Explicit On
Imports EnvDTE
Imports SyvoRix.CodeSMART2008_2K3.Globals

''' <summary>
''' Dialog and generator share one class: the event handlers collect the scope and the folder, and
''' the private writers produce the pages only after ShowDialog has returned in LoadFormHelper.
''' </summary>
Public Class BuildWebComments

#Region "Variables"

    ''' <summary>
    ''' Environment automation object: source of the solution, its projects and their code models,
    ''' and the target of the View.URL command that opens the finished report.
    ''' </summary>
    Private m_dteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    ''' <summary>
    ''' Per-user settings store: it keeps the last output folder under "XML
    ''' Comments"/"LastOutputPath" and is handed to FormRestore for the dialog's size and position.
    ''' </summary>
    Private m_oAppSettings_HKCU As SolvaRen.CAppSettings
    Private m_oAppSettings_HKLM As SolvaRen.CAppSettings
    ''' <summary>
    ''' Counter behind the CWPn.HTM names inside one project folder. It is reset to 2 for each
    ''' project because CWP0 and CWP2 are fixed pages, and it is incremented before each use, so the
    ''' first generated member page is CWP3.HTM.
    ''' </summary>
    Private m_UniqueID As Integer = 2
    ''' <summary>
    ''' Count of collapsible headers written so far in the current navigation frame. It yields the
    ''' "ELn" id that a header's script call and its child DIV share, and a value above zero means
    ''' an earlier child DIV is still open.
    ''' </summary>
    Private m_UniqueNSNodes As Integer = 0
    ''' <summary>
    ''' Solution name, set in GenerateSolutionWebPage and read again by GenerateProjectInFrame1 to
    ''' link each navigation frame back to "../Solution_&lt;name&gt;.HTM".
    ''' </summary>
    Dim sName As String = ""
    Dim projList As Integer()
    Dim lineEnd As Integer
    Dim addLine As Integer
    ''' <summary>
    ''' {0} is the page title and {1} the prefix that leads back to the report root where
    ''' CommentReport.css is extracted: "" for the solution page and "../" for pages inside a
    ''' project folder. HEAD stays open so a script line can be added before TAGHEAD.
    ''' </summary>
    Private Const HTMLHEADER As String = _
        "<HTML>" & vbCrLf & "<HEAD>" & vbCrLf & _
        "<META http-equiv=""Content-Type"" content=""text/html; charset=UTF-8"">" & vbCrLf & _
        "<TITLE>{0}</TITLE>" & vbCrLf & _
        "<LINK REL=STYLESHEET HREF=""{1}CommentReport.css"" TYPE=""text/css"">" & vbCrLf
    ''' <summary>
    ''' Closing tags are written by hand after the templates below, so each writer must pair every
    ''' opening it emits with one of these.
    ''' </summary>
    Private Const TAGHTML As String = "</HTML>" & vbCrLf
    Private Const TAGBODY As String = "</BODY>" & vbCrLf
    Private Const TAGHEAD As String = "</HEAD>" & vbCrLf
    Private Const TAGTABLE As String = "</TABLE>" & vbCrLf
    Private Const TAGDIV As String = "</DIV>" & vbCrLf
    Private Const TAGSPAN As String = "</SPAN>" & vbCrLf
    Private Const TAGBOLD As String = "</B>"
    Private Const TAGTR As String = "</TR>"
    Private Const TAGTD As String = "</TD>" & vbCrLf
    Private Const TAGH1 As String = "</H1>"
    Private Const TAGLIST As String = "</UL>" & vbCrLf
    Private Const TAGBR As String = "<BR>"
    Private Const VALIGN_TOP As String = " valign='top'"
    ' table related
    Private Const DARK_CORNER = "darkcorner.jpg"
    ''' <summary>
    ''' Colours are stored without "#": the solution table passes DARK_BKGRD as is, while member
    ''' pages put "#" in front of LITE_BKGRD and "../" in front of LITE_CORNER, because they live
    ''' one folder below the images.
    ''' </summary>
    Private Const DARK_BKGRD = "336666"
    Private Const LITE_CORNER = "graycorner.jpg"
    Private Const LITE_BKGRD = "cccc66"
    Private Const DARK_LABEL As String = "TableDarkLabel"
    Private Const LITE_LABEL As String = "TableLightLabel"
    Private Const DARK_DESC As String = "TableDarkDesc"
    Private Const LITE_DESC As String = "TableLightDesc"
    ''' <summary>
    ''' Fills the attribute slot {1} of TABLEHEADERCOL for a table's first column.
    ''' </summary>
    Private Const WIDTH_DEFAULT As String = "WIDTH=206"
    Private Const PLUS_JPG As String = "plus.jpg"
    Private Const FILE_ERROR As String = "CodeCommentReportError.htm"
    Private Const INDENT As String = "&nbsp;"
    Private Const LINKNOTARGET As String = "<A HREF=""{0}"">{1}</A>"
    ''' <summary>
    ''' CNTFRAME is the right-hand frame declared by FRAMESET, so these links replace only the
    ''' content pane; LINKTARGETTOP instead loads the page over the whole window.
    ''' </summary>
    Private Const LINKTARGET As String = "<A HREF=""{0}"" TARGET=""CNTFRAME"">{1}</A>"
    Private Const LINKTARGETTOP As String = "<A HREF=""{0}"" TARGET=""_top"">{1}</A>"
    Private Const LISTLINK As String = "<LI><A HREF=""{0}"">{1}</A></LI>"
    Private Const LISTTITLE As String = "<LI><H4>{0}</H4></LI>" & vbCrLf
    ' frameset releated constant
    Private Const FRAMESETSTART As String = "<FRAMESET COLS=""30%,*"">" & vbCrLf
    Private Const FRAMESETEND As String = "</FRAMESET>" & vbCrLf
    Private Const FRAME As String = "<FRAME NAME=""{0}"" SRC=""{1}"">"
    ' navigation releated
    Private Const PARENTLINKHEAD As String = "<DIV align=right>"
    ''' <summary>
    ''' Completes the SPAN that GENERALEVENT opens: {0} is the page loaded into the parent window,
    ''' {1} a horizontal offset and {2} the visible label; TAGSPAN closes it.
    ''' </summary>
    Private Const ONCLICKEX As String = "onClick=""parent.location='{0}'"" style=""position:relative; left:{1}; color='#003366';"">" & vbCrLf & "{2}" & vbCrLf
    ''' <summary>
    ''' {0} is a page shown in the parent's CNTFRAME and {1} the link text; the navigation frame
    ''' writes one of these for each type, right after the type's page has been generated.
    ''' </summary>
    Private Const NAMESPACELINK As String = "<DIV" & vbCrLf & _
        "onselectstart=""event.returnValue=false;""" & vbCrLf & _
        " onmouseover=""this.style.color='#003399'; this.style.cursor='default'; this.style.cursor='hand'; this.style.textDecoration='underline'""" & vbCrLf & _
        " onmouseout=""this.style.color='#003399'; this.style.textDecoration='none'""" & vbCrLf & _
        " onClick=""parent.CNTFRAME.location='{0}'"">" & vbCrLf & _
        "{1}" & vbCrLf & "</DIV>" & vbCrLf
    ' for folding and unfolding of the namespace tree
    Private Const NAMESPACEHDR As String = "<DIV CLASS=""Namespace"">" & vbCrLf & _
        "<IMG name=""sysTimerIcon"" src=""{0}"" onClick=""gvResolveX2({1}, sysTimerIcon, '{2}')"" style=""display:none;"">" & vbCrLf & _
        "<SPAN" & vbCrLf & _
        "onselectstart=""event.returnValue=false;""" & vbCrLf & _
        "onmouseover=""this.style.color='#003399'; this.style.cursor='default'; this.style.cursor='hand'; this.style.textDecoration='underline'""" & vbCrLf & _
        "onmouseout=""this.style.color='#003399'; this.style.textDecoration='none'""" & vbCrLf & _
        "onClick=""gvResolveX2({3}, sysTimerIcon, '{4}')"" style=""position:relative; left:4;"">" & vbCrLf & _
        "{5}" & vbCrLf & "</SPAN>" & vbCrLf & _
        "</DIV>" & vbCrLf & _
        "<DIV CLASS=""NamespaceChild"" id=""{6}"" style=""display:block; position:relative; left:34px;"">" & vbCrLf
    ' begins a table row with a link to show in an hyperlinked addin command
    Private Const TABLELINK1 As String = _
        "<TR height=20>" & vbCrLf & _
        "<TD width=20>&nbsp;</TD>" & vbCrLf
    ''' <summary>
    ''' Opens a cell with the given CSS class; the caller writes the content and TAGTD, or the next
    ''' cell follows.
    ''' </summary>
    Private Const TABLELINKCOL As String = "<TD CLASS=""{0}"" valign='top'>"
    ' ends the table row for a link
    Private Const TABLELINK2 As String = "<TD width=20>&nbsp;</TD>" & vbCrLf & "</TR>"
    ' used to show header information in the table
    Private Const TABLEHEADER1 As String = _
        "<TABLE CLASS=""InfoTable"" cellpadding=0 cellspacing=0>" & vbCrLf & _
        "<TR height=20>" & vbCrLf & _
        "<TD width=20>&nbsp;</TD>" & vbCrLf & _
        "<TD valign=top align=left width=9 bgcolor=""{0}""><IMG SRC=""{1}"" align=top></TD>" & vbCrLf
    ''' <summary>
    ''' {0} CSS class, {1} extra attributes such as VALIGN_TOP or a width, {2} cell content.
    ''' </summary>
    Private Const TABLEHEADERCOL As String = "<TD CLASS=""{0}"" {1}>{2}</TD>" & vbCrLf
    ''' <summary>
    ''' Ends a row begun by TABLEHEADER1 or TABLELINK1 with a trailing spacer cell.
    ''' </summary>
    Private Const TABLEHEADER2 As String = "<TD width=20>&nbsp;</TD>" & vbCrLf & "</TR>" & vbCrLf
    ' declares the beginning of a remark header
    Private Const SPANREMARKHDR As String = "<SPAN CLASS=""RemarkHdrX"">{0} </SPAN>{1}"
    ''' <summary>
    ''' {0} label text; used for the "Remarks:" and "Other overloads:" headings, followed by a
    ''' DIVREMARK block that TAGDIV closes.
    ''' </summary>
    Private Const DIVREMARKHDR As String = "<DIV CLASS=""RemarkHdr"">{0}</DIV>" & vbCrLf
    ' declares the beginning of a remark
    Private Const DIVREMARK As String = "<DIV CLASS=""Remarks"">" & vbCrLf
    Private Const DIVNAMESPACE As String = "<DIV CLASS=""Namespace""" & vbCrLf
    Private Const DIVLNKBUTTON As String = "<DIV CLASS=""linkbuttons"">" & vbCrLf
    Private Const DESCRIPTION As String = "<DIV CLASS=""PageHeading"">{0} {1}</DIV>" & vbCrLf & _
        "<DIV CLASS=""Description"">" & vbCrLf & _
        "{2}" & vbCrLf & "</DIV>" & vbCrLf
    ' frameset releated constant
    Private Const FRAMESET As String = "<FRAMESET ROWS=""45, *"" BORDER=0>" & vbCrLf & "<FRAME SRC=""{0}Banner.htm"">" & vbCrLf & _
        "<FRAMESET COLS=""190,*"" BORDER=0>" & vbCrLf & _
        "<FRAME NAME=""BARFRAME"" SRC=""{1}"">" & vbCrLf & _
        "<FRAME NAME=""CNTFRAME"" SRC=""{2}"">" & vbCrLf & _
        "</FRAMESET>" & vbCrLf
    ''' <summary>
    ''' Opens a clickable SPAN whose remaining attributes come from ONCLICKEX.
    ''' </summary>
    Private Const GENERALEVENT As String = "<SPAN onselectstart=""event.returnValue=false;""" & vbCrLf & _
    "onmouseover=""this.style.color='#003366'; this.style.cursor='default'; this.style.cursor='hand'; this.style.textDecoration='underline'""" & vbCrLf & _
    "onmouseout=""this.style.color='#003366'; this.style.textDecoration='none'""" & vbCrLf
    Private Const SPANSEPARATOR As String = "<SPAN style=""position:relative; left:{0}; color='#003399';"">|</SPAN>" & vbCrLf
    ''' <summary>
    ''' {0} is the prefix to the report root where vt.js is extracted.
    ''' </summary>
    Private Const SCRIPTSTRING As String = "<SCRIPT language=""JavaScript"" src=""{0}VT.js""></SCRIPT>" & vbCrLf
    ''' <summary>
    ''' Two decorative images placed absolutely; both slots take the prefix to the report root.
    ''' </summary>
    Private Const GRAYBAR As String = "<IMG src=""{0}GradLeft.jpg"" width=7 height=378 alt="""" border=""0"" style=""position:absolute; left:10; top:18; z-Index:2"">" & vbCrLf & _
    "<IMG src=""{1}GradTop.jpg"" width=352 height=7 alt="""" border=""0"" align=""top"" style=""position:absolute; left:10; top:18; z-index:1"">" & vbCrLf
    ''' <summary>
    ''' Opens BODY with titletile.jpg as the background; {0} is the root prefix and {1} extra
    ''' attributes, ONLOADEX in the navigation frame and "" elsewhere.
    ''' </summary>
    Private Const DIVBAR As String = "<BODY topmargin=0 rightmargin=0 leftmargin=0 style=""background-image: url({0}titletile.jpg); background-repeat:repeat-x; background-position: 0 0;"" {1}>" & vbCrLf
    Private Const ONLOADEX As String = "onload=""InitElements()"""
    ''' <summary>
    ''' {0} background colour, {1} heading text. Banner.jpg has no prefix, so the image is found
    ''' only from the report root, which is where the solution page is written.
    ''' </summary>
    Private Const BANNER As String = "<TABLE CELLPADDING=""0"" CELLSPACING=""0"" width=""100%""><TR><TD BGCOLOR=""{0}""><IMG SRC=""Banner.jpg""></TD></TR><TR><TD><FONT face=""Tahoma, Arial, Helvetica"" size=2 ><H2><FONT color=""White"" style=""position:absolute; left:90px; top:12px;"">{1}</FONT></H2></FONT></TD></TR></TABLE>" & vbCrLf
    Private Const S_SUPPORTED_PROJECTS As String = "Visual Basic"
    ''' <summary>
    ''' Prefix that marks a doc-comment line. GenerateProjectInFrame1 sets it from the project
    ''' language, and the line scanner and both parsers test for it or strip it.
    ''' </summary>
    Private S_XMLCommentStart As String = "'''"
    ''' <summary>
    ''' True when the whole solution was chosen; every listed project is then generated and the list
    ''' selection is ignored.
    ''' </summary>
    Private m_bAllProjects As Boolean
    ''' <summary>
    ''' Ensures a project's navigation frame gets at most one "Globals" header; it is reset for each
    ''' project.
    ''' </summary>
    Private m_bGlobalsAdded As Boolean
    ' project language type
    Private m_sCurrProjLanguage As String
    'Form and frame position setting
    Private m_oFormRestore As SyvoRix.CodeSMART2008_2K3.Globals.FormRestore
    ''' <summary>
    ''' Initial folder taken from the saved setting; the text box is the value actually used.
    ''' </summary>
    Private m_sInitialPath As String = ""
    ''' <summary>
    ''' Set by the OK and Cancel handlers and read by LoadFormHelper after ShowDialog to decide
    ''' whether to generate.
    ''' </summary>
    Private m_bOK As Boolean
    ''' <summary>
    ''' Output folder without a trailing backslash; every path is built by appending "\" and a name.
    ''' </summary>
    Private m_sPath As String = ""
    ''' <summary>
    ''' Status-bar helper, present only while LoadFormHelper runs; every generator step reports
    ''' progress through it.
    ''' </summary>
    Private m_oStatus As SolvaRen.CEnvStatusBar

#End Region 'Variables

#Region "Class Members"
    ''' <summary>
    ''' Designer constructor: it leaves the environment and settings fields unset, so LoadFormHelper
    ''' needs the other constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Keeps the environment, add-in and settings objects for LoadFormHelper and the generators.
    ''' </summary>
    Sub New( _
        ByVal DteObject As EnvDTE.DTE, ByVal AddinObject As EnvDTE.AddIn, _
        ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, _
        ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM

    End Sub

    ''' <summary>
    ''' Entry point. It picks the starting folder, fills ProjectsListBox, shows the dialog modally
    ''' and, after it closes, generates only if m_bOK was set. With no Visual Basic project it shows
    ''' a message and returns before creating the status bar or showing the dialog, so generation
    ''' always runs with m_oStatus set.
    ''' </summary>
    Public Sub LoadFormHelper()
        Dim oSlx As EnvDTE.Solution
        ' default directory to open
        Dim sRelToPath As String = ""
        Dim sFullName As String
        Dim fname As String


        Try

            ' A failure while reading the setting is swallowed and leaves sRelToPath empty, which
            ' selects the solution's folder below.
            oSlx = m_dteMain.Solution
            ' Get initial path setting from the registry
            sRelToPath = CStr(m_oAppSettings_HKCU.GetSetting("XML Comments", "LastOutputPath", ""))

        Catch ex As Exception

        End Try

        ' A path remembered from the last run wins. Otherwise the box starts on the solution's
        ' folder (the directory of its file, e.g. "C:\Src\App" for "C:\Src\App\App.sln"), which
        ' also becomes the process's current directory.
        If sRelToPath.Length > 0 Then
            m_sInitialPath = sRelToPath
            Me.SaveTextBox.Text = m_sInitialPath
        Else
            sFullName = System.IO.Path.GetDirectoryName(oSlx.FullName)
            System.IO.Directory.SetCurrentDirectory(sFullName)

            Me.SaveTextBox.Text = System.IO.Directory.GetCurrentDirectory()

        End If

        Dim properties As String
        properties = ""

        Dim prjX As EnvDTE.Project
        ' Each top-level project goes through the recursive helper, which adds only Visual Basic
        ' code projects and looks inside projects that merely hold others.
        For Each prjX In m_dteMain.Solution.Projects
            LoadFormHelper_AddProjectToList(prjX)
        Next
        ' An empty list ends the tool here, since neither scope would produce anything.
        If Me.ProjectsListBox.Items.Count = 0 Then
            MsgBox( _
                "The current solution does not contain any Visual Basic projects. Cannot use this tool.", _
                MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "CodeSMART")
            Exit Sub
        End If
        m_oStatus = New SolvaRen.CEnvStatusBarClass

        m_oStatus.Init(m_dteMain, 0, "")
        ' The list starts disabled; BuildProjectRadioButton_CheckedChanged enables it and
        ' BuildSolutionRadioButton_CheckedChanged disables it again.
        Me.ProjectsListBox.Enabled = False


        ' Set form size and position from the registry
        m_oFormRestore = New Globals.FormRestore(m_oAppSettings_HKCU, m_dteMain)
        ' The stored position is applied before ShowDialog so the form opens where it was last
        ' closed; OnClosing saves it again.
        m_oFormRestore.GetPosition(Me)

        ' Blocks until btnOK_Click or btnCancel_Click closes the form; m_bOK then holds the
        ' choice.
        Me.ShowDialog()

        If m_bOK Then
            Try
                ' Errors from generation are reported in a message and not passed on, so the
                ' status bar below is cleared either way.
                GenerateSolutionWebPage()
            Catch ex As Exception
                Utils.ExceptionMessage( _
                    "Exception while creating the web comment pages.", ex)
            End Try
        End If

        m_oStatus.Clear()
        m_oStatus = Nothing
    End Sub

    ''' <summary>
    ''' A project of the Kind tested here is not checked for a language; its ProjectItems are
    ''' searched instead. Any other project is added when its code model reports Visual Basic; if
    ''' reading CodeModel or its language throws, the language stays "" and the project is skipped.
    ''' </summary>
    Private Sub LoadFormHelper_AddProjectToList(ByVal prjX As EnvDTE.Project)
        If prjX Is Nothing Then Exit Sub
        If prjX.Kind.Equals("{7D353B21-6E36-11D2-B35A-0000F81F0C06}") Then
            LoadFormHelper_AddProjectToList(prjX.ProjectItems)
        Else
            Dim language As String = ""
            Try
                language = prjX.CodeModel.Language
            Catch ex As Exception
                language = ""
            End Try
            Select Case language
                Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB
                    ' Wrapped so the list box shows the project name through MyProject.ToString
                    ' while keeping the project object for GenerateSolutionWebPage.
                    Dim prj As New MyProject(prjX)
                    ProjectsListBox.Items.Add(prj)
                Case Else
                    ' not supported
            End Select
        End If

    End Sub

    'Recursively lists Visual Basic projects from the solution
    Private Sub LoadFormHelper_AddProjectToList(ByVal piXs As EnvDTE.ProjectItems)
        ' Walks one ProjectItems collection depth-first, feeding nested projects back to the
        ' Project overload.
        Dim piX As EnvDTE.ProjectItem
        Dim pisXs As EnvDTE.ProjectItems
        ' Automation collections are 1-based, hence 1 To Count; an item that cannot be fetched
        ' becomes Nothing and is skipped.
        If piXs Is Nothing Then Exit Sub

        Dim i As Integer
        For i = 1 To piXs.Count
            Try
                piX = piXs.Item(i)
            Catch ex As Exception
                piX = Nothing
            End Try


            If Not (piX Is Nothing) Then
                ' Items of this Kind carry a nested project in SubProject, which the Project
                ' overload handles; errors are ignored so one unreadable entry does not stop the
                ' walk.
                If piX.Kind = "{EA6618E8-6E24-4528-94BE-6889FE16485C}" Then

                    Try
                        LoadFormHelper_AddProjectToList(piX.SubProject)
                    Catch ex As Exception
                    End Try
                ElseIf piX.Collection Is piXs Then

                    pisXs = Nothing
                    ' Only items belonging to this very collection are descended into, and only
                    ' when they have children of their own.
                    pisXs = piX.ProjectItems
                    If Not (pisXs Is Nothing) Then

                        If pisXs.Count > 0 Then
                            LoadFormHelper_AddProjectToList(pisXs)
                        End If

                    End If
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Reads the scope and folder, drops one trailing backslash so the "\" joins below do not
    ''' double it ("C:\Out\" becomes "C:\Out"), saves the folder for the next run and asks before
    ''' overwriting an existing solution page. The form closes in every case.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Dim sHtmlFilePath As String
            Dim sFileName As String
            Me.m_bAllProjects = Me.BuildSolutionRadioButton.Checked
            m_sPath = SaveTextBox.Text
            If m_sPath.EndsWith("\") Then
                m_sPath = m_sPath.Substring(0, m_sPath.Length - 1)
            End If
            ' save output path
            m_oAppSettings_HKCU.SaveSetting("XML Comments", "LastOutputPath", m_sPath)


            sFileName = CStr(m_dteMain.Solution.Properties.Item("Name").Value)
            ' Built the same way as in GenerateSolutionWebPage, so the check looks at the exact
            ' file that would be overwritten.
            sHtmlFilePath = m_sPath & "\Solution_" & sFileName & ".HTM"
            ' Set before the overwrite question and reset only if the user cancels; an exception
            ' raised before this line leaves m_bOK as it was.
            m_bOK = True
            If System.IO.File.Exists(sHtmlFilePath) Then
                If MsgBox( _
                    "Solution page " & sHtmlFilePath & " already exists. Click OK to overwrite it and all subprojects, or CANCEL to abort.", _
                    MsgBoxStyle.OkCancel, "CodeSMART") = MsgBoxResult.Cancel Then
                    m_bOK = False
                End If
            End If
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while building the report.", ex)

        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel clears m_bOK, so LoadFormHelper skips generation after the dialog returns.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_bOK = False
        Me.Close()
    End Sub

    Private Sub AddCmtButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Not implemented yet")
        Me.Close()
    End Sub

    ''' <summary>
    ''' Whole-solution mode: the list is disabled and its first item deselected; On Error Resume
    ''' Next ignores failures from the list calls.
    ''' </summary>
    Private Sub BuildSolutionRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildSolutionRadioButton.CheckedChanged
        On Error Resume Next
        Me.ProjectsListBox.Enabled = False
        If Me.ProjectsListBox.Items.Count > 0 Then
            Me.ProjectsListBox.SetSelected(0, False)
        End If
    End Sub
    ''' <summary>
    ''' Per-project mode: the list is enabled, the first item preselected so something is chosen,
    ''' and extended multi-selection allowed.
    ''' </summary>
    Private Sub BuildProjectRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildProjectRadioButton.CheckedChanged
        On Error Resume Next
        Me.ProjectsListBox.Enabled = True
        If Me.ProjectsListBox.Items.Count > 0 Then
            Me.ProjectsListBox.SetSelected(0, True)
            Me.ProjectsListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        End If
    End Sub

    ''' <summary>
    ''' Saves the dialog position; failures are ignored so closing always goes on, and the restore
    ''' object is released either way.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            m_oFormRestore.SavePosition(Me)
        Catch ex As Exception
        End Try
        m_oFormRestore = Nothing

        Try
            MyBase.OnClosing(e)
        Catch ex As Exception
        End Try
    End Sub
    ' copies CommentReport.css & graphic needed from resource to given directory
    Private Sub ExtractResourceFiles(ByVal cPath As String)
        ' Each file already present in the folder is left as is, so a rerun into the same folder
        ' keeps its stylesheet and images. Resource names are the assembly name, ".", and the file
        ' name in lowercase, and must match the embedded names exactly.
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Call ExtractImageFromResource(asm, cPath, "banner.jpg")
        Call ExtractImageFromResource(asm, cPath, DARK_CORNER)
        Call ExtractImageFromResource(asm, cPath, "gradleft.jpg")
        Call ExtractImageFromResource(asm, cPath, "gradtop.jpg")
        Call ExtractImageFromResource(asm, cPath, LITE_CORNER)
        Call ExtractImageFromResource(asm, cPath, "minus.jpg")
        Call ExtractImageFromResource(asm, cPath, PLUS_JPG)
        Call ExtractImageFromResource(asm, cPath, "titletile.jpg")

        Call ExtractFileFromResource(asm, cPath, "banner.htm")
        Call ExtractFileFromResource(asm, cPath, "commentreport.css")
        Call ExtractFileFromResource(asm, cPath, "vt.js")
    End Sub
    ''' <summary>
    ''' Decodes the embedded image and saves it under the same name. If the resource is missing, the
    ''' stream is Nothing and Image.FromStream throws; the Finally releases whatever was opened and
    ''' the exception goes to the caller.
    ''' </summary>
    Private Sub ExtractImageFromResource(ByVal asm As System.Reflection.Assembly, ByVal cPath As String, ByVal name As String)
        Dim img As Image
        Dim bmspath As String = cPath & "\" & name
        If Not System.IO.File.Exists(bmspath) Then
            Dim resStream As System.IO.Stream = asm.GetManifestResourceStream(asm.GetName.Name & "." & name)
            img = Nothing
            Try
                img = Image.FromStream(resStream)
                img.Save(cPath & "\" & name)
            Finally
                If Not img Is Nothing Then img.Dispose()
                If Not resStream Is Nothing Then resStream.Close()
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Copies an embedded text file by reading it whole and writing it through a StreamWriter into
    ''' a newly created file; both the reader and the writer are closed in Finally blocks.
    ''' </summary>
    Private Sub ExtractFileFromResource(ByVal asm As System.Reflection.Assembly, ByVal cPath As String, ByVal name As String)
        Dim txtpath As String = cPath & "\" & name
        If Not System.IO.File.Exists(txtpath) Then
            Dim txtStream As New System.IO.StreamReader(asm.GetManifestResourceStream(asm.GetName.Name & "." & name))
            Try
                Dim txtFile As New System.IO.FileStream(cPath & "\" & name, IO.FileMode.Create)
                Dim txtWriter As New System.IO.StreamWriter(txtFile)
                Try
                    Console.SetOut(txtWriter)
                    txtWriter.Write(txtStream.ReadToEnd)
                Finally
                    txtWriter.Close()
                End Try
            Finally
                txtStream.Close()
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Creates the output folder if needed, giving up with a message if that fails, makes it the
    ''' current directory, extracts the resources, then writes Solution_&lt;name&gt;.HTM: banner,
    ''' description and a table with one row per generated project linking to
    ''' &lt;project&gt;/&lt;project&gt;.HTM. Each project's pages are written before its row, and
    ''' the finished page is opened in the environment.
    ''' </summary>
    Private Sub GenerateSolutionWebPage()
        Dim sHtmlFilePath As String
        Dim prjInStream As System.IO.FileStream
        Dim sw1 As System.IO.StreamWriter
        Dim i As Integer
        Dim prj2 As MyProject
        Dim proj As EnvDTE.Project
        Dim currProjPath As String

        m_oStatus.SetText("Creating report directory...")
        If Not System.IO.Directory.Exists(m_sPath) Then
            Try
                System.IO.Directory.CreateDirectory(m_sPath)
            Catch ex As Exception
                MsgBox("Unable to create directory " & m_sPath & vbCrLf & _
                    "The operation is aborted.", _
                    MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, _
                    "CodeSMART")
                Exit Sub
            End Try
        End If

        ' Project pages switch directory themselves using an absolute project path, so each
        ' project starts from a known folder whatever the previous one left as current.
        System.IO.Directory.SetCurrentDirectory(m_sPath)

        ' Kept so the Finally can restore the host's writer after the pages have redirected
        ' Console.
        Dim pages_tw As System.IO.TextWriter = Console.Out
        Try
        sName = CStr(m_dteMain.Solution.Properties.Item("Name").Value)
        sHtmlFilePath = m_sPath & "\Solution_" & sName & ".HTM"

        m_oStatus.SetText("Extracting resources...")
        ExtractResourceFiles(m_sPath)

        prjInStream = New System.IO.FileStream(sHtmlFilePath, IO.FileMode.Create)
        sw1 = New System.IO.StreamWriter(prjInStream)
        Console.SetOut(sw1)

        WriteHeader(sw1, sName)
        ' main window prjection of solution
        sw1.Write(DESCRIPTION, sName, "Solution", " ")

        ' Header row of the project table: corner image, then the "Project" and "Description"
        ' label cells, closed by TABLELINK2.
        sw1.Write(TABLEHEADER1, DARK_BKGRD, DARK_CORNER)
        sw1.Write(TABLEHEADERCOL, DARK_LABEL, WIDTH_DEFAULT, "Project")
        sw1.Write(TABLEHEADERCOL, DARK_LABEL, "", "Description")
        sw1.Write(TABLELINK2)

        'List project
        For i = 0 To Me.ProjectsListBox.Items.Count - 1
            ' proj is reset each pass, so an unselected item leaves it Nothing and produces
            ' neither pages nor a row.
            proj = Nothing
            If Me.m_bAllProjects OrElse Me.ProjectsListBox.GetSelected(i) Then


                prj2 = CType(ProjectsListBox.Items(i), MyProject)
                proj = prj2.m_prjX
            End If
            If Not (proj Is Nothing) Then
                ' ensure directory for this project exists
                currProjPath = m_sPath & "\" & proj.Name
                ' One folder per project, named after it: with m_sPath "C:\Out" and project "App"
                ' the pages go to "C:\Out\App" and the row links to "App/App.HTM".
                If Not System.IO.Directory.Exists(currProjPath) Then
                    System.IO.Directory.CreateDirectory(currProjPath)
                End If

                ' Numbering and namespace ids are per folder, so they restart for each project;
                ' both must be reset before GenerateProjectWebPage writes the navigation frame.
                m_UniqueID = 2 ' reinitialize file ID
                m_UniqueNSNodes = 0 ' variable to keep track of the number of expandable namespaces
                m_bGlobalsAdded = False
                GenerateProjectWebPage(currProjPath, proj.Name, proj)
                ' The project pages re-pointed Console at their own writers, so it is pointed back
                ' at the solution page.
                Console.SetOut(sw1)

                ' column with project name & link
                sw1.Write(TABLELINK1)
                ' Row layout: spacer cell, empty cell, a cell with a link that replaces the whole
                ' window, another empty cell, then TABLEHEADER2 ends the row.
                sw1.Write(TABLELINKCOL, DARK_DESC)
                sw1.Write("&nbsp;</TD>" & vbCrLf)
                sw1.Write(TABLELINKCOL, DARK_DESC) ' namespace header, start description screen
                sw1.Write(LINKTARGETTOP, proj.Name & "/" & proj.Name & ".HTM", proj.Name)
                sw1.Write(TAGTD)
                sw1.Write(TABLELINKCOL, DARK_DESC)
                sw1.Write("&nbsp;</TD>" & vbCrLf)

                sw1.Write(TABLEHEADER2)

            End If

        Next

        sw1.Write(TAGTABLE)
        sw1.Write(TAGBODY)
        sw1.Write(TAGHTML)
        sw1.Close()

        Dim scommand As String
        ' Quoted so a path containing spaces reaches View.URL as one argument.
        scommand = """" & sHtmlFilePath & """"

        m_dteMain.ExecuteCommand("View.URL", scommand)
        Finally
            ' The generation writes each page through Console; the host's writer is put back.
            Console.SetOut(pages_tw)
        End Try
    End Sub

    ''' <summary>
    ''' Writes &lt;project&gt;.HTM as a frameset: banner on top, CWP0.HTM as the left frame and
    ''' CWP2.HTM as the right one, then generates both. All three files are created by relative
    ''' name, so the current directory must be pPath first. On the way out it steps up two levels,
    ''' e.g. from "C:\Out\App" to "C:\".
    ''' </summary>
    Private Sub GenerateProjectWebPage(ByVal pPath As String, ByVal ProjectName As String, ByVal proj As EnvDTE.Project)
        ' main window prjection of the project
        Dim prjInStream As System.IO.FileStream
        Dim sw1 As System.IO.StreamWriter

        m_oStatus.SetText("Generating report for " & ProjectName)

        System.IO.Directory.SetCurrentDirectory(pPath)
        prjInStream = New System.IO.FileStream(ProjectName & ".HTM", IO.FileMode.Create)
        sw1 = New System.IO.StreamWriter(prjInStream)
        Console.SetOut(sw1)

        ' name of the project & namespace view
        sw1.Write(HTMLHEADER, ProjectName, "../")
        sw1.Write(TAGHEAD)

        ' "../" reaches Banner.htm at the report root; the two names here are the files written by
        ' the next two calls.
        sw1.Write(FRAMESET, "../", "CWP0.HTM", "CWP2.HTM")
        GenerateProjectInFrame1(ProjectName, proj)
        GenerateProjectNamePage(ProjectName)

        ' GenerateProjectInFrame1 and GenerateProjectNamePage redirected Console, so it is pointed
        ' back at this frameset page before it is finished.
        Console.SetOut(sw1)
        sw1.Write(TAGHTML)
        sw1.Close()
        System.IO.Directory.SetCurrentDirectory("..\..\")
    End Sub
    ''' <summary>
    ''' Builds the navigation frame CWP0.HTM: script include, body with onload, links to the
    ''' solution and project pages, then the tree, with types outside any namespace first and every
    ''' namespace with its types after. The comment prefix for the project language is fixed here,
    ''' before any type page is generated, since every comment lookup in this project depends on it.
    ''' </summary>
    Private Sub GenerateProjectInFrame1( _
        ByVal ProjectName As String, _
        ByVal proj As EnvDTE.Project)
        ' project variables
        Dim ProjectNameFullPath As String = "" 'fullname is used as ID
        ' frame 1 of the solution
        Dim slnInStream As System.IO.FileStream = New System.IO.FileStream("CWP0.HTM", IO.FileMode.Create)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(slnInStream)
        ' namespace table doc name
        Dim sHtml1W As String = ""

        Console.SetOut(sw)

        sw.Write(HTMLHEADER, ProjectName, "../")
        sw.Write(SCRIPTSTRING, "../")
        sw.Write(TAGHEAD)

        ' The onload attribute calls InitElements when the frame loads.
        sw.Write(DIVBAR, "../", ONLOADEX) 'OnLoadEx =function

        sw.Write(DIVLNKBUTTON)


        ' link to parent page of this solution
        sw.Write(GENERALEVENT)

        ' The solution page is one folder up; the offsets 7, 14 and 20 space the two links and the
        ' separator across the bar.
        sw.Write(ONCLICKEX, "../Solution_" & sName & ".HTM", 7, "Solution")

        sw.Write(TAGSPAN)

        sw.Write(SPANSEPARATOR, 14)

        sw.Write(GENERALEVENT)

        sw.Write(ONCLICKEX, ProjectName & ".HTM", 20, "Project")
        sw.Write(TAGSPAN)

        ' link to itself and some information
        sw.Write(TAGDIV)

        ' Drives GetXMLCommentForCodeElement for every page of this project; only Visual Basic and
        ' C# change the prefix, any other language keeps the previous one.
        m_sCurrProjLanguage = proj.CodeModel.Language

        Select Case m_sCurrProjLanguage
            Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB
                S_XMLCommentStart = "'''"
            Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp
                S_XMLCommentStart = "///"
        End Select

        ' Two passes over the same top-level elements: the first lists only types, under
        ' "Globals"; the second lists only namespaces, because with IsFirstLevel True it skips
        ' top-level types.
        Call MountFirstLevelCodeElements(sw, proj.CodeModel.CodeElements, proj.Name)
        Call MountAllNamespacesAndTheirChildren(sw, proj.CodeModel.CodeElements, proj.Name, True)

        sw.Write(TAGDIV)

        sw.Write(TAGBODY)
        sw.Write(TAGHTML)

        sw.Close()

    End Sub
    ''' <summary>
    ''' Recursive walk. Each namespace gets a header with a new ELn id and its members are walked
    ''' with IsFirstLevel False, so nested namespaces get their own headers and the types inside
    ''' them get pages and links. Types met at the top level are skipped here because
    ''' MountFirstLevelCodeElements already listed them.
    ''' </summary>
    Private Sub MountAllNamespacesAndTheirChildren( _
        ByVal swf1 As System.IO.StreamWriter, _
        ByVal celXs As EnvDTE.CodeElements, _
        ByVal ProjectName As String, ByVal IsFirstLevel As Boolean)
        Dim celX As EnvDTE.CodeElement
        Dim cnsX As EnvDTE.CodeNamespace
        Dim srcFilePath As String = ""
        Dim i As Integer
        ' list CodeElement collection
        If celXs Is Nothing Then Exit Sub
        For i = 1 To celXs.Count
            celX = celXs.Item(i)

            Select Case celX.Kind
                Case EnvDTE.vsCMElement.vsCMElementNamespace
                    ' Headers are not nested in the HTML: before every header after the first, the
                    ' child DIV of the previous one, which may be Globals, is closed. For
                    ' namespaces A and A.B with no Globals, A gets EL0, A.B gets EL1, and EL0's
                    ' DIV closes just before A.B's header.
                    If m_UniqueNSNodes > 0 Then
                        Console.SetOut(swf1)
                        swf1.Write(TAGDIV)
                    End If
                    ' NAMESPACEHDR slots: {0} the icon image, {1} and {3} the ELn id passed to the
                    ' script function gvResolveX2, {2} and {4} the image prefix, {5} the label,
                    ' here the full name so nested namespaces read "A.B", and {6} the id of the
                    ' child DIV left open for the links that follow.
                    swf1.Write(NAMESPACEHDR, "../plus.jpg", "EL" & CStr(m_UniqueNSNodes), "../", "EL" & CStr(m_UniqueNSNodes), "../", celX.FullName, "EL" & CStr(m_UniqueNSNodes))
                    cnsX = CType(celX, EnvDTE.CodeNamespace)
                    m_UniqueNSNodes += 1

                    MountAllNamespacesAndTheirChildren(swf1, cnsX.Members, ProjectName, False)

                ' Namespace doesn't seem to include delagates, enums and structures:
                ' those would be in the Classes category
                ' CodeElements enumeration lists all of the different types of code elements defined by the CodeModel
                Case EnvDTE.vsCMElement.vsCMElementClass, _
                EnvDTE.vsCMElement.vsCMElementEnum, _
                EnvDTE.vsCMElement.vsCMElementInterface, _
                EnvDTE.vsCMElement.vsCMElementStruct
                    If Not IsFirstLevel Then
                        ' The name is fixed before the call because the nested generation takes
                        ' further numbers for the members, so the link below still points at this
                        ' type's own page.
                        m_UniqueID += 1
                        srcFilePath = "CWP" & CStr(m_UniqueID) & ".HTM"
                        Dim celttype As EnvDTE.CodeType = CType(celX, EnvDTE.CodeType)
                        Call GenerateWebPageForCodeType(srcFilePath, ProjectName, celttype)
                        Console.SetOut(swf1)
                        swf1.Write(NAMESPACELINK, srcFilePath, celX.Name)
                    End If
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Lists the types declared outside any namespace under one "Globals" header, written only when
    ''' the first such type is met, so a project without them gets no header.
    ''' </summary>
    Private Sub MountFirstLevelCodeElements( _
        ByVal swf1 As System.IO.StreamWriter, _
        ByVal celXs As EnvDTE.CodeElements, _
        ByVal ProjectName As String)
        Dim celX As EnvDTE.CodeElement
        Dim srcFilePath As String = ""
        Dim i As Integer
        ' list CodeElement collection
        If celXs Is Nothing Then Exit Sub
        For i = 1 To celXs.Count
            celX = celXs.Item(i)

            ' Namespace doesn't seem to include delagates, enums and structures:
            ' those would be in the Classes category
            ' CodeElements enumeration lists all of the different types of code elements defined by the CodeModel

            Select Case celX.Kind
                Case EnvDTE.vsCMElement.vsCMElementClass, _
                  EnvDTE.vsCMElement.vsCMElementEnum, _
                  EnvDTE.vsCMElement.vsCMElementInterface, _
                  EnvDTE.vsCMElement.vsCMElementStruct
                    If Not m_bGlobalsAdded Then

                        ' Takes the next ELn id like any namespace header, so
                        ' MountAllNamespacesAndTheirChildren closes its child DIV before the first
                        ' namespace.
                        swf1.Write(NAMESPACEHDR, "../plus.jpg", "EL" & CStr(m_UniqueNSNodes), "../", "EL" & CStr(m_UniqueNSNodes), "../", "Globals", "EL" & CStr(m_UniqueNSNodes))
                        m_UniqueNSNodes += 1
                        m_bGlobalsAdded = True
                    End If

                    ' Same numbering as for namespace members: the page name is taken before
                    ' generation, and nested members continue the sequence from there.
                    m_UniqueID += 1
                    srcFilePath = "CWP" & CStr(m_UniqueID) & ".HTM"
                    Dim celttype As EnvDTE.CodeType = CType(celX, EnvDTE.CodeType)
                    Call GenerateWebPageForCodeType(srcFilePath, ProjectName, celttype)

                    Console.SetOut(swf1)
                    swf1.Write(NAMESPACELINK, srcFilePath, celX.Name)

            End Select

        Next
        ' The Globals child DIV stays open. The next namespace header or the final close in
        ' GenerateProjectInFrame1 closes it.
    End Sub

    ' creates the subproject document
    Private Sub GenerateProjectNamePage( _
        ByVal ProjectName As String)
        ' Writes CWP2.HTM, the page the right-hand frame opens with: the project name with the
        ' word "Project" and an empty description.
        Dim slnInStream As System.IO.FileStream = _
            New System.IO.FileStream("CWP2.HTM", IO.FileMode.Create)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(slnInStream)

        Console.SetOut(sw)

        sw.Write(HTMLHEADER, ProjectName, "../")

        sw.Write(TAGHEAD)

        sw.Write(DIVBAR, "../", "")

        sw.Write(DESCRIPTION, ProjectName, "Project", "")

        sw.Write(GRAYBAR, "../", "../")

        sw.Write(TAGBODY)
        sw.Write(TAGHTML)

        sw.Close()

    End Sub

    ''' <summary>
    ''' Writes one page for a class, enum, interface or structure: kind title, access word, summary,
    ''' first base, implemented interfaces for a class, a member table and remarks. Each member that
    ''' is a type, function, property or variable gets its own CWPn page, nested types recursively,
    ''' and a row that opens it in CNTFRAME with its summary; other member kinds are left out.
    ''' </summary>
    Private Sub GenerateWebPageForCodeType( _
        ByVal sFrameName As String, ByVal ProjectName As String, ByVal celttype As EnvDTE.CodeType)
        Dim celX As EnvDTE.CodeElement
        Dim sFrameTitle As String = ""
        Dim sAccess As String = ""
        Dim sXMLComment As String = ""
        Dim XMLBlock As EXMLCommentsBlock
        Dim MemberXMLBlock As EXMLCommentsBlock

        m_oStatus.SetText("Generating report for " & celttype.FullName)


        ' page title
        Select Case celttype.Kind

            Case vsCMElement.vsCMElementClass

                sFrameTitle = "Class"

            Case vsCMElement.vsCMElementEnum

                sFrameTitle = "Enum"

            Case vsCMElement.vsCMElementInterface

                sFrameTitle = "Interface"

            Case vsCMElement.vsCMElementStruct

                sFrameTitle = "Structure"
        End Select
        ' get access level
        Select Case celttype.Access
            ' Maps the access value to a keyword; the default access shows no word at all.
            Case vsCMAccess.vsCMAccessAssemblyOrFamily

                sAccess = "Assembly"

            Case vsCMAccess.vsCMAccessDefault

                sAccess = ""

            Case vsCMAccess.vsCMAccessPrivate
                sAccess = "Private"

            Case vsCMAccess.vsCMAccessProject

                sAccess = "Friend"

            Case vsCMAccess.vsCMAccessProjectOrProtected

                sAccess = "Protected Friend"

            Case vsCMAccess.vsCMAccessProtected

                sAccess = "Protected"

            Case vsCMAccess.vsCMAccessPublic

                sAccess = "Public"

        End Select
        ' get XML comments
        sXMLComment = GetXMLCommentForCodeElement(CType(celttype, EnvDTE.CodeElement))
        ' The parser resets all three fields to "" before filling them, so Summary and Remarks are
        ' never Nothing when written below.
        Me.ParseXMLCommentBlock(sXMLComment, XMLBlock)

        Dim slnInStream As System.IO.FileStream = _
        New System.IO.FileStream(sFrameName, IO.FileMode.Create)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(slnInStream)

        Console.SetOut(sw)


        sw.Write(HTMLHEADER, celttype.Name, "../")

        sw.Write(TAGHEAD)

        sw.Write(DIVBAR, "../", "")

        sw.Write(DESCRIPTION, ProjectName & "." & celttype.Name, sFrameTitle, XMLBlock.Summary)

        sw.Write(GRAYBAR, "../", "../")


        sw.Write(DIVREMARK)
        sw.Write(SPANREMARKHDR, "Access:", sAccess)
        sw.Write(TAGDIV)
        sw.Write(DIVREMARK)
        ' With Option Strict Off a nonzero count reads as True; only the first base, index 1, is
        ' shown.
        If celttype.Bases.Count Then
            sw.Write(SPANREMARKHDR, "Base Classes:", celttype.Bases.Item(1).Name)
        Else
            sw.Write(SPANREMARKHDR, "", "")
        End If
        If celttype.Kind = EnvDTE.vsCMElement.vsCMElementClass Then
            Dim ifaceName As EnvDTE.CodeInterface
            Dim sIfaces As String = ""
            ' Implemented interfaces are read only for classes, through the CodeClass view of the
            ' same element.
            Dim classX As EnvDTE.CodeClass = CType(celttype, EnvDTE.CodeClass)
            If classX.ImplementedInterfaces.Count > 0 Then
                sIfaces = ""

                For Each ifaceName In classX.ImplementedInterfaces
                    ' Names are joined with ", ", so IA and IB give "IA, IB".
                    sIfaces = sIfaces & IIf(sIfaces.Length > 0, ", ", "") & ifaceName.Name
                Next
                If Not sIfaces Is Nothing AndAlso sIfaces.Length > 0 Then
                    sw.Write(SPANREMARKHDR, "Implemented interfaces:", sIfaces)
                End If
            End If
        End If
        ' The DIV opened for the base and interface lines is closed inside this branch, just
        ' before the member table.
        If celttype.Members.Count Then

            sw.Write(TAGDIV)

            sw.Write(TABLEHEADER1, "#" & LITE_BKGRD, "../" & LITE_CORNER)
            sw.Write(TABLEHEADERCOL, LITE_LABEL, WIDTH_DEFAULT, "Members")
            sw.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
            sw.Write(TABLELINK2)
            Dim srcFilePath As String = ""
            ' table element for localvariables,datamembers 
            ' and constantmembers
            For Each celX In celttype.Members
                ' Cleared on every pass so only members that got a page produce a row below.
                srcFilePath = ""
                ' The comment is read and parsed for every member, including kinds that get no
                ' page.
                sXMLComment = GetXMLCommentForCodeElement(celX)
                Me.ParseXMLCommentBlock(sXMLComment, MemberXMLBlock)
                Select Case celX.Kind
                    Case vsCMElement.vsCMElementClass, _
                    vsCMElement.vsCMElementEnum, _
                    vsCMElement.vsCMElementInterface, _
                    vsCMElement.vsCMElementStruct
                        ' The number is taken before GenerateWebPageForCodeType runs, because that
                        ' call numbers the nested type's own members after it.
                        m_UniqueID += 1
                        srcFilePath = "CWP" & CStr(m_UniqueID) & ".HTM"
                        GenerateWebPageForCodeType(srcFilePath, ProjectName, CType(celX, EnvDTE.CodeType))

                    Case vsCMElement.vsCMElementFunction
                        m_UniqueID += 1
                        srcFilePath = "CWP" & CStr(m_UniqueID) & ".HTM"
                        ' The raw comment text is passed along as well, so parameter descriptions
                        ' can be read from its param tags.
                        GenerateCodeFunctionPage(ProjectName, srcFilePath, celX, MemberXMLBlock, sXMLComment)

                    Case vsCMElement.vsCMElementProperty
                        m_UniqueID += 1
                        srcFilePath = "CWP" & CStr(m_UniqueID) & ".HTM"
                        GenerateCodePropertyPage(ProjectName, srcFilePath, celX, MemberXMLBlock, sXMLComment)

                    Case vsCMElement.vsCMElementVariable
                        m_UniqueID += 1
                        srcFilePath = "CWP" & CStr(m_UniqueID) & ".HTM"
                        GenerateCodeVariablePage(ProjectName, srcFilePath, celX, MemberXMLBlock)

                End Select
                If srcFilePath.Length > 0 Then
                    ' The member page redirected Console, so it is pointed back at this type page.
                    Console.SetOut(sw)
                    sw.Write(TABLELINK1)
                    sw.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, INDENT)
                    sw.Write(TABLELINKCOL, LITE_DESC)
                    sw.Write(LINKTARGET, srcFilePath, celX.Name)
                    sw.Write(TAGTD)
                    sw.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, MemberXMLBlock.Summary)
                    sw.Write(TABLELINK2)
                End If
            Next
            sw.Write(TAGTABLE)
        End If

        ' Remarks are already HTML with "<br>" line breaks from ParseXMLCommentBlock and are
        ' written without escaping.
        If XMLBlock.Remarks.Length > 0 Then
            sw.Write(DIVREMARKHDR, "Remarks:")
            sw.Write(DIVREMARK & XMLBlock.Remarks)
            sw.Write(TAGDIV)
        End If

        sw.Write(TAGBODY)
        sw.Write(TAGHTML)

        sw.Close()
    End Sub

    ''' <summary>
    ''' Writes a page for a function or accessor: heading Project.Parent.Name, its unique-signature
    ''' prototype, a parameter table whose descriptions come from the param tags of sXMLComment, a
    ''' return table, any other overloads and the remarks.
    ''' </summary>
    Private Sub GenerateCodeFunctionPage(ByVal ProjectName As String, ByVal fname As String, ByVal celX As EnvDTE.CodeElement, ByVal XMLComments As EXMLCommentsBlock, Optional ByVal sXMLComment As String = "")
        ' project variables
        Dim cBaseType As String = ""
        Dim cFunction As EnvDTE.CodeFunction

        Dim celVar As EnvDTE.CodeElement
        Dim celother As EnvDTE.CodeElement
        Dim celparam As EnvDTE.CodeParameter

        Dim j As Integer

        ' document handles
        Dim funcInStream As System.IO.FileStream = New System.IO.FileStream(fname, IO.FileMode.Create)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(funcInStream)
        ' namespace table doc name
        Dim sNamespaceFunctionName As String = "" 'ClassName
        ' namespace constants
        Dim sNamespaceInfo As String = ""
        '---------------------------------------------- collects useful variables -------------------------------------
        cFunction = CType(celX, EnvDTE.CodeFunction)
        ' celX is reused to hold the parent, whose name forms the heading: project App, class
        ' Widget, function Resize give "App.Widget.Resize".
        celX = cFunction.Parent
        cBaseType = celX.Name

        Console.SetOut(sw)

        sw.Write(HTMLHEADER, cFunction.Name, "../")

        sw.Write(TAGHEAD)

        sw.Write(DIVBAR, "../", "")
        ' the code member name and numbers values & members
        sw.Write(DESCRIPTION, ProjectName & "." & cBaseType & "." & cFunction.Name, "Function", XMLComments.Summary)

        sw.Write(GRAYBAR, "../", "../")
        '----------------------------------------------------- write the options of remarks
        sw.Write(DIVREMARK)
        Dim sProto As String = cFunction.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeUniqueSignature)
        sw.Write(SPANREMARKHDR, sProto, "")

        sw.Write(TAGDIV)

        Dim params As EnvDTE.CodeElements
        params = cFunction.Parameters
        ' The parameter header is written only when there are parameters; TAGTABLE follows the
        ' loop in either case.
        If params.Count Then
            sw.Write(TABLEHEADER1, "#" & LITE_BKGRD, "../" & LITE_CORNER)
            sw.Write(TABLEHEADERCOL, LITE_LABEL, "", "Type")
            sw.Write(TABLEHEADERCOL, LITE_LABEL, "", "Name")
            sw.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
            sw.Write(TABLELINK2)
        End If
        For j = 0 To params.Count - 1

            ' Parameters are 1-based, hence j + 1.
            celVar = params.Item(j + 1)
            celparam = CType(celVar, EnvDTE.CodeParameter)

            sw.Write(TABLELINK1)
            sw.Write(TABLELINKCOL, LITE_DESC)
            sw.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, celparam.Type.AsFullName)
            sw.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, celparam.Name)
            ' For an accessor, sXMLComment is the property's comment, so the parameter is looked
            ' up there.
            sw.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, GetParamDescription(sXMLComment, celparam.Name))
            sw.Write(TABLELINK2)
        Next
        sw.Write(TAGTABLE)
        Dim returnType As String
        ' Written in the return table below, next to the returns text.
        returnType = cFunction.Type.AsString

        sw.Write(TABLEHEADER1, "#" & LITE_BKGRD, "../" & LITE_CORNER)

        sw.Write(TABLEHEADERCOL, LITE_LABEL, "", "Return")
        sw.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
        sw.Write(TABLELINK2)

        sw.Write(TABLELINK1)
        sw.Write(TABLELINKCOL, LITE_DESC)
        sw.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, returnType)
        sw.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, XMLComments.Returns)
        sw.Write(TABLELINK2)

        sw.Write(TAGTABLE)

        ' determine if there are overloaded references
        Dim overloadCount As Integer
        ' Reading Overloads can throw for some elements; that counts as having none.
        Try
            overloadCount = cFunction.Overloads.Count
        Catch ex As Exception
            overloadCount = 0
        End Try

        ' identify whether there are child functions (overloading functions)
        If overloadCount > 0 Then
            Dim sOverloads As String = ""

            sOverloads = ""
            For Each celother In cFunction.Overloads
                ' must compare FUNCTIONS, not CodeElement objects, since latter include property functions
                sProto = ""
                Try
                    Dim cfuncX As EnvDTE.CodeFunction
                    cfuncX = CType(celother, EnvDTE.CodeFunction)
                    ' The function appears among its own overloads and is left out by identity; an
                    ' entry that is not a function fails the cast and is dropped too.
                    If cfuncX Is cFunction Then
                        sProto = ""
                    Else
                        sProto = cfuncX.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeUniqueSignature)
                    End If
                Catch ex As Exception
                    sProto = ""
                End Try
                If sProto.Length > 0 Then
                    ' Prototypes are joined with "<BR>" and CRLF, so two other overloads give
                    ' "P1<BR>", CRLF, "P2".
                    sOverloads = sOverloads & IIf(sOverloads.Length > 0, "<BR>" & vbCrLf, "") & sProto
                End If
            Next

            If sOverloads.Length Then
                sw.Write(DIVREMARKHDR, "Other overloads:")
                sw.Write(DIVREMARK & sOverloads)
                sw.Write(TAGDIV)
            End If

        End If
        If XMLComments.Remarks.Length > 0 Then
            sw.Write(DIVREMARKHDR, "Remarks:")
            sw.Write(DIVREMARK & XMLComments.Remarks)
            sw.Write(TAGDIV)
        End If
        sw.Write(TAGBODY)
        sw.Write(TAGHTML)

        sw.Close()
    End Sub

    ''' <summary>
    ''' Writes a property page with access, type and an accessor table. Get and Set each get their
    ''' own function page built with an empty comment block, so their summary, remarks and returns
    ''' are blank, while the property's raw comment is still passed on for parameter descriptions.
    ''' </summary>
    Private Sub GenerateCodePropertyPage(ByVal ProjectName As String, ByVal fname As String, ByVal celX As EnvDTE.CodeElement, ByVal XMLComments As EXMLCommentsBlock, Optional ByVal sXMLComment As String = "")
        Dim celprop As EnvDTE.CodeProperty
        Dim celAccessor As EnvDTE.CodeFunction
        Dim AccessorComments As EXMLCommentsBlock

        Dim sType As String = ""

        ' document handles
        Dim funcInStream As System.IO.FileStream = New System.IO.FileStream(fname, IO.FileMode.Create)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(funcInStream)
        ' namespace table doc name
        Dim sNamespaceConstant As String = ""
        Dim sNamespaceTable As String = ""
        Dim sNamespaceAccess As String = "" ' access type of namespace
        Dim sCodePropertyName As String = ""

        celprop = CType(celX, EnvDTE.CodeProperty)
        ' This mapping differs from the type page: default access shows "Public", and both Friend
        ' forms show "Project".
        Select Case celprop.Access
            Case vsCMAccess.vsCMAccessAssemblyOrFamily
                sNamespaceAccess = "Assembly"
            Case vsCMAccess.vsCMAccessDefault
                sNamespaceAccess = "Public"
            Case vsCMAccess.vsCMAccessPrivate
                sNamespaceAccess = "Private"
            Case vsCMAccess.vsCMAccessProject
                sNamespaceAccess = "Project"
            Case vsCMAccess.vsCMAccessProjectOrProtected
                sNamespaceAccess = "Project"
            Case vsCMAccess.vsCMAccessProtected
                sNamespaceAccess = "Protected"
            Case vsCMAccess.vsCMAccessPublic
                sNamespaceAccess = "Public"
        End Select

        Console.SetOut(sw)

        sw.Write(HTMLHEADER, celprop.FullName, "../")
        sw.Write(TAGHEAD)

        sw.Write(DIVBAR, "../", "")

        sw.Write(DESCRIPTION, celprop.FullName, "Property", XMLComments.Summary)

        sw.Write(GRAYBAR, "../", "../")

        sw.Write(DIVREMARK)
        sw.Write(SPANREMARKHDR, "Access:", sNamespaceAccess)
        sw.Write(TAGDIV)


        sw.Write(DIVREMARK)
        sw.Write(SPANREMARKHDR, "", "")
        sw.Write(TAGDIV)

        sType = celprop.Type.AsString


        sw.Write(TABLEHEADER1, "#" & LITE_BKGRD, "../" & LITE_CORNER)

        sw.Write(TABLEHEADERCOL, LITE_LABEL, "width=206", "Type")
        sw.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
        sw.Write(TABLELINK2)
        sw.Write(TABLELINK1)
        sw.Write(TABLELINKCOL, LITE_DESC)
        sw.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, sType)
        sw.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, "")
        sw.Write(TABLELINK2)
        sw.Write(TAGTABLE)

        sw.Write(TABLEHEADER1, "#" & LITE_BKGRD, "../" & LITE_CORNER)

        sw.Write(TABLEHEADERCOL, LITE_LABEL, "width=206", "Accessors")
        sw.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
        sw.Write(TABLELINK2)

        ' Cleared by hand because the structure is not passed through ParseXMLCommentBlock.
        AccessorComments.Summary = ""
        AccessorComments.Remarks = ""
        AccessorComments.Returns = ""
        ' get element
        Try
            ' Getter throws or is Nothing when the property has no Get; either way no row is
            ' written.
            celAccessor = celprop.Getter
        Catch ex As Exception
            celAccessor = Nothing
        End Try
        If Not celAccessor Is Nothing Then
            ' The number is taken once and used for both the accessor page and its link, so they
            ' agree.
            m_UniqueID += 1
            GenerateCodeFunctionPage(ProjectName, "CWP" & CStr(m_UniqueID) & ".HTM", celAccessor, AccessorComments, sXMLComment)

            sw.Write(TABLELINK1)
            sw.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, INDENT)
            sw.Write(TABLELINKCOL, LITE_DESC)
            sw.Write(LINKTARGET, "CWP" & CStr(m_UniqueID) & ".HTM", "Get")
            sw.Write(TAGTD)
            sw.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, "")
            sw.Write(TABLELINK2)
        End If
        ' set element
        Try
            ' Same handling for Set: missing or unreadable leaves no row.
            celAccessor = celprop.Setter
        Catch ex As Exception
            celAccessor = Nothing
        End Try
        If Not celAccessor Is Nothing Then
            m_UniqueID += 1

            GenerateCodeFunctionPage(ProjectName, "CWP" & CStr(m_UniqueID) & ".HTM", celAccessor, AccessorComments, sXMLComment)

            sw.Write(TABLELINK1)
            sw.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, INDENT)
            sw.Write(TABLELINKCOL, LITE_DESC)
            sw.Write(LINKTARGET, "CWP" & CStr(m_UniqueID) & ".HTM", "Set")
            sw.Write(TAGTD)
            sw.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, "")
            sw.Write(TABLELINK2)
        End If


        sw.Write(TAGTABLE)
        If XMLComments.Remarks.Length > 0 Then
            sw.Write(DIVREMARKHDR, "Remarks:")
            sw.Write(DIVREMARK & XMLComments.Remarks)
            sw.Write(TAGDIV)
        End If
        sw.Write(TAGBODY)
        sw.Write(TAGHTML)

        sw.Close()
    End Sub
    ''' <summary>
    ''' Writes a variable page: heading with the variable's full name, its type prototype as the
    ''' kind word, access, a type table and remarks.
    ''' </summary>
    Private Sub GenerateCodeVariablePage(ByVal ProjectName As String, ByVal fname As String, ByVal celX As EnvDTE.CodeElement, ByVal XMLComments As EXMLCommentsBlock)
        Dim codeVariable As EnvDTE.CodeVariable

        Dim sType As String = ""

        ' document handles
        Dim funcInStream As System.IO.FileStream = New System.IO.FileStream(fname, IO.FileMode.Create)
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(funcInStream)
        ' namespace table doc name
        Dim sNamespaceConstant As String = ""
        Dim sNamespaceTable As String = ""
        Dim sNamespacePublic As String = ""
        Dim sNamespaceType As String = "" 'not equal to access
        Dim sNamespaceAccess As String = "" ' access type of namespace
        Dim sCodeVariableName As String = ""

        '---------------------------------------------- collects useful variables -------------------------------------

        codeVariable = CType(celX, EnvDTE.CodeVariable)
        ' Same access words as the property page: default shows "Public", both Friend forms show
        ' "Project".
        Select Case codeVariable.Access
            Case vsCMAccess.vsCMAccessAssemblyOrFamily
                sNamespaceAccess = "Assembly"
            Case vsCMAccess.vsCMAccessDefault
                sNamespaceAccess = "Public"
            Case vsCMAccess.vsCMAccessPrivate
                sNamespaceAccess = "Private"
            Case vsCMAccess.vsCMAccessProject
                sNamespaceAccess = "Project"
            Case vsCMAccess.vsCMAccessProjectOrProtected
                sNamespaceAccess = "Project"
            Case vsCMAccess.vsCMAccessProtected
                sNamespaceAccess = "Protected"
            Case vsCMAccess.vsCMAccessPublic
                sNamespaceAccess = "Public"
        End Select

        Console.SetOut(sw)


        ' namespace information 
        sw.Write(HTMLHEADER, codeVariable.Name, "../")

        sw.Write(TAGHEAD)

        sw.Write(DIVBAR, "../", "")

        ' Prototype with vsCMPrototypeType yields the type part, which stands where other pages
        ' write a word such as "Function".
        sw.Write(DESCRIPTION, codeVariable.FullName, codeVariable.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeType), XMLComments.Summary)

        sw.Write(GRAYBAR, "../", "../")

        sw.Write(DIVREMARK)
        sw.Write(SPANREMARKHDR, "Access:", sNamespaceAccess)
        sw.Write(TAGDIV)


        sw.Write(DIVREMARK)
        sw.Write(SPANREMARKHDR, "", "")
        sw.Write(TAGDIV)

        sType = codeVariable.Type.AsString

        sw.Write(TABLEHEADER1, "#" & LITE_BKGRD, "../" & LITE_CORNER)

        sw.Write(TABLEHEADERCOL, LITE_LABEL, "width=206", "Type")
        sw.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
        sw.Write(TABLELINK2)
        sw.Write(TABLELINK1)
        sw.Write(TABLELINKCOL, LITE_DESC)
        sw.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, sType)
        sw.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, "")
        sw.Write(TABLELINK2)
        sw.Write(TAGTABLE)

        If XMLComments.Remarks.Length > 0 Then
            sw.Write(DIVREMARKHDR, "Remarks:")
            sw.Write(DIVREMARK & XMLComments.Remarks)
            sw.Write(TAGDIV)
        End If
        sw.Write(TAGBODY)
        sw.Write(TAGHTML)

        sw.Close()
    End Sub

    ''' <summary>
    ''' Opens the solution page at the report root, hence the empty prefix; BODY is opened plainly
    ''' instead of with DIVBAR, then the banner follows.
    ''' </summary>
    Private Sub WriteHeader(ByVal stw As System.IO.StreamWriter, ByVal slnName As String)

        stw.Write(HTMLHEADER, slnName, "")

        stw.Write(TAGHEAD)
        stw.Write("<BODY>")
        'Next write the banner
        stw.Write(BANNER, DARK_BKGRD, "Code Comment Web Report")
    End Sub


#End Region '} END Class Members

#Region "Utility Functions"

    Private Class MyProject
        ''' <summary>
        ''' The wrapped project, read back by GenerateSolutionWebPage for the selected list items.
        ''' </summary>
        Public m_prjX As EnvDTE.Project

        Public Sub New(ByVal prjX As EnvDTE.Project)
            m_prjX = prjX
        End Sub

        ''' <summary>
        ''' The list box shows items through ToString, so each row reads as the project name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return m_prjX.Name
        End Function
    End Class

    ''' <summary>
    ''' HTML fragments taken from the summary, remarks and returns tags, each "" when the tag is
    ''' absent.
    ''' </summary>
    Private Structure EXMLCommentsBlock
        Public Summary As String
        Public Remarks As String
        Public Returns As String
    End Structure

    ' return a delimited group of xml comments about a code element
    Private Function GetXMLCommentForCodeElement( _
        ByVal celX As EnvDTE.CodeElement) As String


        ' Visual Basic comments are read from the source text by GetVBXMLComment; for C# the code
        ' model's DocComment is read per element kind, and a failure gives "". Any other language
        ' or element kind returns "".
        Dim sComment As String = ""

        Select Case m_sCurrProjLanguage
            Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB
                sComment = GetVBXMLComment(celX)
            Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp
                Select Case celX.Kind
                    Case vsCMElement.vsCMElementClass
                        Try
                            Dim classX As EnvDTE.CodeClass = CType(celX, EnvDTE.CodeClass)
                            sComment = classX.DocComment
                        Catch ex As Exception
                            sComment = ""
                        End Try
                    Case vsCMElement.vsCMElementEnum
                        Try
                            Dim enumX As EnvDTE.CodeEnum = CType(celX, EnvDTE.CodeEnum)
                            sComment = enumX.DocComment
                        Catch ex As Exception
                            sComment = ""
                        End Try
                    Case vsCMElement.vsCMElementInterface
                        Try
                            Dim ifaceX As EnvDTE.CodeInterface = CType(celX, EnvDTE.CodeInterface)
                            sComment = ifaceX.DocComment
                        Catch ex As Exception
                            sComment = ""
                        End Try
                    Case vsCMElement.vsCMElementStruct
                        Try
                            Dim strX As EnvDTE.CodeStruct = CType(celX, EnvDTE.CodeStruct)
                            sComment = strX.DocComment
                        Catch ex As Exception
                            sComment = ""
                        End Try
                    Case vsCMElement.vsCMElementFunction
                        Try
                            Dim funcX As EnvDTE.CodeFunction = CType(celX, EnvDTE.CodeFunction)
                            sComment = funcX.DocComment
                        Catch ex As Exception
                            sComment = ""
                        End Try
                    Case vsCMElement.vsCMElementProperty
                        Try
                            Dim propX As EnvDTE.CodeProperty = CType(celX, EnvDTE.CodeProperty)
                            sComment = propX.DocComment
                        Catch ex As Exception
                            sComment = ""
                        End Try
                    Case vsCMElement.vsCMElementVariable
                        Try
                            Dim varX As EnvDTE.CodeVariable = CType(celX, EnvDTE.CodeVariable)
                            sComment = varX.DocComment
                        Catch ex As Exception
                            sComment = ""
                        End Try
                End Select
        End Select

        GetXMLCommentForCodeElement = sComment

    End Function

    ''' <summary>
    ''' Walks upward from the line above the element while lines start with the doc prefix, noting
    ''' the block's first and last line. Blank lines and plain comments are passed over before a
    ''' block starts but end it once inside one. Returns the raw lines with their prefixes, "" when
    ''' there is no block, and Nothing when the element or its start point is unavailable.
    ''' </summary>
    Private Function GetVBXMLComment(ByVal celX As EnvDTE.CodeElement) As String
        Dim ptStartPT As EnvDTE.EditPoint
        Dim curLine As String
        Dim CurLineNum As Integer
        Dim scendLine As Integer
        Dim sstartLine As Integer
        Dim inFunction As Boolean
        Dim first As Boolean
        Dim sText As String = ""

        Dim sOutput As String = ""

        If Not celX Is Nothing Then
            Try
                ptStartPT = celX.StartPoint.CreateEditPoint
            Catch ex As Exception
                ptStartPT = Nothing
            End Try
            If Not ptStartPT Is Nothing Then


                sstartLine = 0
                scendLine = 0

                CurLineNum = ptStartPT.Line

                inFunction = False

                If CurLineNum > 1 Then

                    Do While CurLineNum > 1

                        If CurLineNum = 1 Then
                            Exit Do
                        End If
                        CurLineNum = CurLineNum - 1 'Btm of prev line.
                        ' The end line given to GetLines is exclusive, so n to n + 1 reads exactly
                        ' line n.
                        curLine = ptStartPT.GetLines(CurLineNum, CurLineNum + 1).Trim


                        If IsInXMLComment(curLine) Then      'Sequence begins
                            If Not inFunction Then
                                inFunction = True
                                sstartLine = CurLineNum
                                scendLine = CurLineNum
                            Else
                                ' Lines are visited one by one going up, so each further doc line
                                ' lies just above the block and one step down is enough.
                                sstartLine = sstartLine - 1
                            End If
                        ElseIf IsInComment(curLine) Or curLine.Length = 0 Then
                            If inFunction Then
                                Exit Do
                            End If
                        Else                   'Before sequence
                            Exit Do
                        End If

                    Loop

                    ' Both bounds stay 0 unless a doc line was found.
                    If sstartLine > 0 And scendLine > 0 Then
                        If scendLine >= sstartLine Then
                            sOutput = ptStartPT.GetLines(sstartLine, scendLine + 1)
                        Else
                            sOutput = ""
                        End If
                    Else
                        sOutput = ""
                    End If
                End If
                GetVBXMLComment = sOutput
            End If
        End If
    End Function

    ''' <summary>
    ''' Tests for a plain comment; "REM" is matched only in uppercase. A doc line also starts with
    ''' "'", so GetVBXMLComment tests IsInXMLComment first.
    ''' </summary>
    Private Function IsInComment(ByVal Line As String) As Boolean
        Dim retVal As Boolean = False
        Line = Line.Trim
        Try
            retVal = Line.StartsWith("'") Or Line.StartsWith("REM")
        Catch ex As Exception
            retVal = False
        End Try
        IsInComment = retVal
    End Function

    ''' <summary>
    ''' True when the trimmed line starts with the prefix chosen for the current project language;
    ''' an error gives False.
    ''' </summary>
    Private Function IsInXMLComment(ByVal Line As String) As Boolean
        Dim retVal As Boolean = False

        Try
            retVal = Line.Trim.StartsWith(S_XMLCommentStart)
        Catch ex As Exception
            retVal = False
        End Try
        IsInXMLComment = retVal
    End Function
    ''' <summary>
    ''' Finds the param tag for the name, double- or single-quoted, in the comment with every prefix
    ''' removed, takes the text between the tag's "&gt;" and "&lt;/param&gt;", removes para tags and
    ''' turns CRLF into two breaks. '''&lt;param name="count"&gt;How many&lt;/param&gt; gives "How
    ''' many". Returns "" when no tag is found; when a tag is found without a closing tag after it,
    ''' the function ends without setting a result.
    ''' </summary>
    Private Function GetParamDescription(ByVal XMLComment As String, ByVal ParamName As String) As String
        Dim sVal As String = ""
        Dim pos, endPos As Integer
        If XMLComment Is Nothing Then Return ""
        If XMLComment.Length = 0 Then Return ""
        sVal = XMLComment.Replace(S_XMLCommentStart, "").Trim()
        ' The closing quote is part of the search, so "count" does not match a param named
        ' "counter".
        pos = sVal.IndexOf("<param name=""" & ParamName & """")
        If pos = -1 Then
            pos = sVal.IndexOf("<param name='" & ParamName & "'")
        End If
        If pos > -1 Then
            endPos = sVal.IndexOf("</param>", pos)
            If endPos > pos Then
                ' Moves pos to the ">" that ends the opening tag, so the text starts right after
                ' it.
                pos = sVal.IndexOf(">", pos)
                If pos < endPos Then
                    sVal = sVal.Substring(pos + 1, endPos - pos - 1).Trim()
                    sVal = sVal.Replace("<para>", "")
                    sVal = sVal.Replace("</para>", "")
                    sVal = sVal.Trim()
                    sVal = sVal.Replace(vbCrLf, "<br><br>")

                    Return sVal
                End If
            End If

        Else
            Return ""
        End If

    End Function

    ' extracts XML comments from input block
    Private Sub ParseXMLCommentBlock(ByVal XMLComment As String, ByRef XMLOutput As EXMLCommentsBlock)
        ' The three tags are handled alike: the text between the first opening and closing tag,
        ' prefixes removed, split into lines, each trimmed non-empty line kept. Summary and
        ' remarks end every line with "<br>" and CRLF, and the final Trim removes only the last
        ' CRLF, so lines "a" and "b" give "a<br>", CRLF, "b<br>".
        Dim startPos, endPos As Integer
        Dim sDelim As String = ""
        Dim stk1() As String
        Dim sVal As String = ""
        Dim j As Integer
        XMLOutput.Summary = ""
        XMLOutput.Remarks = ""
        XMLOutput.Returns = ""

        ' Nothing or "" leaves all three fields empty, as they were just set.
        If Not (XMLComment Is Nothing) Then
            If XMLComment.Length = 0 Then Exit Sub
            startPos = XMLComment.IndexOf("<summary>")
            endPos = XMLComment.IndexOf("</summary>")
            If (startPos > -1) And (endPos > -1) Then
                ' 9 is the length of "<summary>", so only the text between the tags is taken. The
                ' same offset fits "<remarks>" and "<returns>". Only the first pair of lowercase
                ' tags without attributes is found.
                sVal = XMLComment.Substring(startPos + 9, endPos - startPos - 9)

                sVal = sVal.Replace(S_XMLCommentStart, "")

                ' Splitting on both CR and LF leaves an empty piece inside each CRLF; the length
                ' test drops those, along with blank lines.
                stk1 = sVal.Split(vbCrLf.ToCharArray)
                For j = 0 To stk1.Length - 1
                    sDelim = stk1(j).Trim
                    If sDelim.Length > 0 Then
                        XMLOutput.Summary = XMLOutput.Summary & sDelim & "<br>" & vbCrLf
                    End If
                Next
                XMLOutput.Summary = XMLOutput.Summary.Trim()
            End If

            ' remarks
            startPos = XMLComment.IndexOf("<remarks>")
            endPos = XMLComment.IndexOf("</remarks>")
            sDelim = ""
            If (startPos > -1) And (endPos > -1) Then
                ' Same offset of 9 as for the summary, since "<remarks>" also has nine characters.
                sVal = XMLComment.Substring(startPos + 9, endPos - startPos - 9)

                sVal = sVal.Replace(S_XMLCommentStart, "")

                stk1 = sVal.Split(vbCrLf.ToCharArray)
                For j = 0 To stk1.Length - 1
                    sDelim = stk1(j).Trim
                    If sDelim.Length > 0 Then
                        XMLOutput.Remarks = XMLOutput.Remarks & sDelim & "<br>" & vbCrLf
                    End If
                Next
                XMLOutput.Remarks = XMLOutput.Remarks.Trim()
            End If

            ' returns
            startPos = XMLComment.IndexOf("<returns>")
            endPos = XMLComment.IndexOf("</returns>")
            sDelim = ""
            If (startPos > -1) And (endPos > -1) Then
                ' "<returns>" also has nine characters, so the same offset applies.
                sVal = XMLComment.Substring(startPos + 9, endPos - startPos - 9)

                sVal = sVal.Replace(S_XMLCommentStart, "")

                stk1 = sVal.Split(vbCrLf.ToCharArray)
                For j = 0 To stk1.Length - 1
                    sDelim = stk1(j).Trim
                    If sDelim.Length > 0 Then
                        ' The break goes before each line after the first, so a one-line return
                        ' has no "<br>". The lines "a", "b", "c" give "a<br>", CRLF, "b<br>", CRLF, "c".
                        XMLOutput.Returns = XMLOutput.Returns & IIf(XMLOutput.Returns.Length > 0, "<br>" & vbCrLf, "") & sDelim
                    End If
                Next
                XMLOutput.Returns = XMLOutput.Returns.Trim()
            End If

        End If
        Return
    End Sub

    ' browse calls the directory browse dialogs
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        ' Opens the folder dialog at the folder now in the text box, limited to file-system
        ' folders; a cancelled or empty choice leaves the text unchanged, and errors are reported
        ' in a message.
        Dim fb As SolvaRen.CBrowseForFolderExClass
        Dim sPath As String = ""

        Try
            'get path
            fb = New SolvaRen.CBrowseForFolderExClass()
            With fb
                .DialogTitle = "Select the report's destination folder"
                .Flags = SolvaRen.EBrowseForFolderFlags.eBrowseForFolderFlag_ReturnOnlyFSDirs Or _
                SolvaRen.EBrowseForFolderFlags.eBrowseForFolderFlag_UseNewUI
                .HWndOwner = Me.Handle.ToInt32()
                .InitialPath = Me.SaveTextBox.Text
                If .Browse() Then
                    sPath = .SelectedPath
                    If Not sPath Is Nothing Then
                        If sPath.Length > 0 Then
                            Me.SaveTextBox.Text = sPath
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            Utils.ExceptionMessage( _
                "Exception while changing the report's destination folder.", ex)
        Finally
            fb = Nothing
        End Try
    End Sub

    Private Sub SaveTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveTextBox.TextChanged
        ' OK is enabled only while the path is not blank, so btnOK_Click never sees an empty
        ' folder from the box.
        Me.btnOK.Enabled = Me.SaveTextBox.Text.Trim().Length > 0
    End Sub

    Private Sub BuildRadioButtons_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildProjectRadioButton.Enter, BuildSolutionRadioButton.Enter
        ' Each Enter handler puts a hint about the focused control into lblHint.
        Me.lblHint.Text = "Use these options to specify whether web pages generating should be made for the entire solution or only for certain projects."
    End Sub

    Private Sub ProjectsListBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectsListBox.Enter
        Me.lblHint.Text = "Select the projects for which you want to build descriptive web pages."
    End Sub

    Private Sub SaveTextBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveTextBox.Enter
        Me.lblHint.Text = "Enter here the path where the web page files will be saved."
    End Sub

    Private Sub btnBrowse_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Enter
        Me.lblHint.Text = "Click to browse for a folder where the web page files should be saved."
    End Sub

    Private Sub btnOK_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Enter
        Me.lblHint.Text = "Click to close this dialog and start the web pages build operation."
    End Sub

    Private Sub btnCancel_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Enter
        Me.lblHint.Text = "Click to cancel changes and close this dialog (no build will be done)."
    End Sub

#End Region 'Utility Functions
End Class

' Builds a set of linked, frame-based HTML pages that describe the types and members of the
' solution's projects, using the IDE code model and XML documentation comments. The form lists the
' projects that qualify, lets the user pick the whole solution or selected projects and an output
' folder, and LoadFormHelper shows it modally, then runs the generation if OK was accepted.
' GenerateSolutionWebPage writes one solution page with a row per project. Each project gets a
' subfolder holding a frameset page, a navigation tree page (CWP0.HTM), a project name page
' (CWP2.HTM) and one numbered CWPn.HTM page per type, method, property and field. The page
' counter, the tree node counter and the Globals flag are form fields that are reset before each
' project, and every page writer points Console at the stream it is writing. Comment text comes
' either from the source lines above a declaration or from the code model's DocComment, and is
' then split into summary, remarks and returns fragments.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Reflection
Imports DraraRen
Imports SyvoRix.CodeSMART10.Globals

''' <summary>
''' The designer supplies the controls; the generation code relies on ProjectsListBox, SaveTextBox,
''' the two build radio buttons, btnOK and lblHint from that layout.
''' </summary>
Public Class BuildWebComments

    ''' <summary>
    ''' This constructor sets none of the IDE or settings fields, so a caller that goes on to
    ''' LoadFormHelper or shows the form must use the four-argument constructor at the end of the
    ''' class instead.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Structures & Members"
    ''' <summary>
    ''' IDE automation root. It supplies the solution, its projects and name, the status bar and the
    ''' command that opens the finished solution page in the IDE browser.
    ''' </summary>
    Private m_dteMain As EnvDTE80.DTE2
    Private m_addinMain As EnvDTE.AddIn
    ''' <summary>
    ''' Per-user settings store. It keeps the last output folder under "XML
    ''' Comments"/"LastOutputPath" and is handed to FormRestore for the window position.
    ''' </summary>
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    ''' <summary>
    ''' Number of the last CWPn.HTM page written in the current project. It is incremented before
    ''' each use and reset to 2 per project, so the first detail page is CWP3.HTM and the fixed
    ''' names CWP0 (tree) and CWP2 (project name) are never reused.
    ''' </summary>
    Private m_UniqueID As Integer = 2
    ''' <summary>
    ''' Count of tree headers written so far in the current project. It supplies the "EL"n ids of
    ''' header elements, and a value above zero means a NamespaceChild DIV from an earlier header is
    ''' still open and must be closed first.
    ''' </summary>
    Private m_UniqueNSNodes As Integer = 0
    ''' <summary>
    ''' Solution name, set by GenerateSolutionWebPage and read by GenerateProjectInFrame1 to build
    ''' the "../Solution_&lt;name&gt;.HTM" back link. The locals named sName in btnOK_Click and
    ''' WriteHeader hide this field inside those methods.
    ''' </summary>
    Private sName As String = ""
    Private projList() As Integer
    Private lineEnd As Integer
    Private addLine As Integer
    ''' <summary>
    ''' {0} is the page title and {1} a relative prefix for the stylesheet. Pages inside a project
    ''' folder pass "../" so they all share the one CommentReport.css in the output root, and the
    ''' solution page passes "". HEAD is left open so the tree page can add its script tag before
    ''' TAGHEAD.
    ''' </summary>
    Private Const HTMLHEADER As String = "<HTML>" & ControlChars.CrLf & "<HEAD>" & ControlChars.CrLf & "<META http-equiv=" & Chr(34) & "Content-Type" & Chr(34) & " content=" & Chr(34) & "text/html; charset=UTF-8" & Chr(34) & ">" & ControlChars.CrLf & "<TITLE>{0}</TITLE>" & ControlChars.CrLf & "<LINK REL=STYLESHEET HREF=" & Chr(34) & "{1}CommentReport.css" & Chr(34) & " TYPE=" & Chr(34) & "text/css" & Chr(34) & ">" & ControlChars.CrLf
    ''' <summary>
    ''' The TAG constants are closing tags that are appended after content. Most of them end with
    ''' CRLF so the generated source stays one tag per line.
    ''' </summary>
    Private Const TAGHTML As String = "</HTML>" & ControlChars.CrLf
    Private Const TAGBODY As String = "</BODY>" & ControlChars.CrLf
    Private Const TAGHEAD As String = "</HEAD>" & ControlChars.CrLf
    Private Const TAGTABLE As String = "</TABLE>" & ControlChars.CrLf
    Private Const TAGDIV As String = "</DIV>" & ControlChars.CrLf
    Private Const TAGSPAN As String = "</SPAN>" & ControlChars.CrLf
    Private Const TAGBOLD As String = "</B>"
    Private Const TAGTR As String = "</TR>"
    Private Const TAGTD As String = "</TD>" & ControlChars.CrLf
    Private Const TAGH1 As String = "</H1>"
    Private Const TAGLIST As String = "</UL>" & ControlChars.CrLf
    Private Const TAGBR As String = "<BR>"
    ''' <summary>
    ''' Passed as the attribute argument {1} of TABLEHEADERCOL so description cells align to the top
    ''' of their row.
    ''' </summary>
    Private Const VALIGN_TOP As String = " valign='top'"
    ''' <summary>
    ''' The DARK values style the solution page table and the LITE values style the member,
    ''' parameter and type tables. The BKGRD colours are hex digits without '#': the solution page
    ''' passes DARK_BKGRD as is, and the member tables prepend "#" to LITE_BKGRD.
    ''' </summary>
    Private Const DARK_CORNER As String = "darkcorner.jpg"
    Private Const DARK_BKGRD As String = "336666"
    Private Const LITE_CORNER As String = "graycorner.jpg"
    Private Const LITE_BKGRD As String = "cccc66"
    Private Const DARK_LABEL As String = "TableDarkLabel"
    Private Const LITE_LABEL As String = "TableLightLabel"
    Private Const DARK_DESC As String = "TableDarkDesc"
    Private Const LITE_DESC As String = "TableLightDesc"
    ''' <summary>
    ''' Attribute string for the first data column of the solution and member tables. The property
    ''' and variable pages pass the same width as a literal.
    ''' </summary>
    Private Const WIDTH_DEFAULT As String = "WIDTH=206"
    Private Const PLUS_JPG As String = "plus.jpg"
    Private Const FILE_ERROR As String = "CodeCommentReportError.htm"
    ''' <summary>
    ''' Non-breaking space used as the content of the indent cell in member and accessor rows, so
    ''' the cell keeps its width.
    ''' </summary>
    Private Const INDENT As String = "&nbsp;"
    ''' <summary>
    ''' {0} is the URL and {1} the link text. LINKTARGET loads into the frame named CNTFRAME that
    ''' FRAMESET declares, and LINKTARGETTOP replaces the whole window, which the solution page uses
    ''' to open a project's frameset.
    ''' </summary>
    Private Const LINKNOTARGET As String = "<A HREF=" & Chr(34) & "{0}" & Chr(34) & ">{1}</A>"
    Private Const LINKTARGET As String = "<A HREF=" & Chr(34) & "{0}" & Chr(34) & " TARGET=""CNTFRAME"">{1}</A>"
    Private Const LINKTARGETTOP As String = "<A HREF=" & Chr(34) & "{0}" & Chr(34) & " TARGET=""_top"">{1}</A>"
    ''' <summary>
    ''' List item forms of a link and a heading, with the same placeholder order as LINKNOTARGET.
    ''' </summary>
    Private Const LISTLINK As String = "<LI><A HREF=" & Chr(34) & "{0}" & Chr(34) & ">{1}</A></LI>"
    Private Const LISTTITLE As String = "<LI><H4>{0}</H4></LI>" & ControlChars.CrLf

    Private Const FRAMESETSTART As String = "<FRAMESET COLS=""30%,*"">" & ControlChars.CrLf
    Private Const FRAMESETEND As String = "</FRAMESET>" & ControlChars.CrLf
    Private Const FRAME As String = "<FRAME NAME=" & Chr(34) & "{0}" & Chr(34) & " SRC=" & Chr(34) & "{1}" & Chr(34) & ">"
    Private Const PARENTLINKHEAD As String = "<DIV align=right>"
    ''' <summary>
    ''' Completes the SPAN that GENERALEVENT opens. {0} is set into parent.location so a click
    ''' replaces the whole frameset, {1} is a relative left offset and {2} is the caption.
    ''' </summary>
    Private Const ONCLICKEX As String = "onClick=""parent.location='{0}'"" style=""position:relative; left:{1}; color='#003366';"">" & ControlChars.CrLf & "{2}" & ControlChars.CrLf
    ''' <summary>
    ''' Tree entry for a type. A click loads page {0} into the CNTFRAME frame beside the tree, and
    ''' {1} is the caption.
    ''' </summary>
    Private Const NAMESPACELINK As String = "<DIV" & ControlChars.CrLf & _
                "onselectstart=""event.returnValue=false;""" & ControlChars.CrLf & _
                " onmouseover=""this.style.color='#003399'; this.style.cursor='default'; this.style.cursor='hand'; this.style.textDecoration='underline'""" & ControlChars.CrLf & _
                " onmouseout=""this.style.color='#003399'; this.style.textDecoration='none'""" & ControlChars.CrLf & _
                " onClick=""parent.CNTFRAME.location='{0}'"">" & ControlChars.CrLf & _
                "{1}" & ControlChars.CrLf & _
                "</DIV>" & ControlChars.CrLf
    ''' <summary>
    ''' Tree header for a namespace or the Globals group. {1} and {3} are the element id, written
    ''' without quotes into the gvResolveX2 calls; {2} and {4} are the path prefix; {5} is the
    ''' caption; {6} is the id of the child DIV. Callers pass "EL" &amp; m_UniqueNSNodes for all
    ''' three ids, so the first header uses EL0. The trailing child DIV is left open for the entries
    ''' below it.
    ''' </summary>
    Private Const NAMESPACEHDR As String = "<DIV CLASS=""Namespace"">" & ControlChars.CrLf & _
                "<IMG name=""sysTimerIcon"" src=""{0}"" onClick=""gvResolveX2({1}, sysTimerIcon, '{2}')"" style=""display:none;"">" & ControlChars.CrLf & _
                "<SPAN" & ControlChars.CrLf & _
                "onselectstart=""event.returnValue=false;""" & ControlChars.CrLf & _
                "onmouseover=""this.style.color='#003399'; this.style.cursor='default'; this.style.cursor='hand'; this.style.textDecoration='underline'""" & ControlChars.CrLf & _
                "onmouseout=""this.style.color='#003399'; this.style.textDecoration='none'""" & ControlChars.CrLf & _
                "onClick=""gvResolveX2({3}, sysTimerIcon, '{4}')"" style=""position:relative; left:4;"">" & ControlChars.CrLf & _
                "{5}" & ControlChars.CrLf & _
                "</SPAN>" & ControlChars.CrLf & _
                "</DIV>" & ControlChars.CrLf & _
                "<DIV CLASS=""NamespaceChild"" id=""{6}"" style=""display:block; position:relative; left:34px;"">" & ControlChars.CrLf
    ''' <summary>
    ''' TABLELINK1 opens a data row with a 20-pixel spacer cell. TABLELINKCOL opens a cell that the
    ''' caller fills and closes. TABLELINK2 adds the right spacer and closes the row.
    ''' </summary>
    Private Const TABLELINK1 As String = "<TR height=20>" & ControlChars.CrLf & _
                "<TD width=20>&nbsp;</TD>" & ControlChars.CrLf
    Private Const TABLELINKCOL As String = "<TD CLASS=""{0}"" valign='top'>"
    Private Const TABLELINK2 As String = "<TD width=20>&nbsp;</TD>" & ControlChars.CrLf & _
                "</TR>"
    ''' <summary>
    ''' Opens a table and its heading row, with {0} as the corner cell's colour and {1} as its
    ''' image. Heading cells follow as TABLEHEADERCOL, TABLELINK2 or TABLEHEADER2 closes the row,
    ''' and the table stays open until TAGTABLE.
    ''' </summary>
    Private Const TABLEHEADER1 As String = "<TABLE CLASS=""InfoTable"" cellpadding=0 cellspacing=0>" & ControlChars.CrLf & _
                "<TR height=20>" & ControlChars.CrLf & _
                "<TD width=20>&nbsp;</TD>" & ControlChars.CrLf & _
                "<TD valign=top align=left width=9 bgcolor=""{0}""><IMG SRC=""{1}"" align=top></TD>" & ControlChars.CrLf
    ''' <summary>
    ''' A finished cell: {0} is the CSS class, {1} extra attributes (width, valign or "") and {2}
    ''' the content.
    ''' </summary>
    Private Const TABLEHEADERCOL As String = "<TD CLASS=""{0}"" {1}>{2}</TD>" & ControlChars.CrLf
    Private Const TABLEHEADER2 As String = "<TD width=20>&nbsp;</TD>" & ControlChars.CrLf & _
                "</TR>" & ControlChars.CrLf
    ''' <summary>
    ''' Bold label {0} followed by its value {1}, written inside a Remarks DIV.
    ''' </summary>
    Private Const SPANREMARKHDR As String = "<SPAN CLASS=""RemarkHdrX"">{0} </SPAN>{1}"
    Private Const DIVREMARKHDR As String = "<DIV CLASS=""RemarkHdr"">{0}</DIV>" & ControlChars.CrLf
    Private Const DIVREMARK As String = "<DIV CLASS=""Remarks"">" & ControlChars.CrLf
    Private Const DIVNAMESPACE As String = "<DIV CLASS=""Namespace""" & ControlChars.CrLf
    Private Const DIVLNKBUTTON As String = "<DIV CLASS=""linkbuttons"">" & ControlChars.CrLf
    ''' <summary>
    ''' Page heading "{0} {1}" (name, then kind word) followed by a description block holding {2},
    ''' which callers fill with summary HTML or a blank.
    ''' </summary>
    Private Const DESCRIPTION As String = "<DIV CLASS=""PageHeading"">{0} {1}</DIV>" & ControlChars.CrLf & _
                "<DIV CLASS=""Description"">" & ControlChars.CrLf & _
                "{2}" & ControlChars.CrLf & _
                "</DIV>" & ControlChars.CrLf
    ''' <summary>
    ''' Project frameset: a 45-pixel row for Banner.htm taken from prefix {0}, over a 190-pixel
    ''' BARFRAME showing page {1} beside CNTFRAME showing page {2}. The link constants above target
    ''' these frame names.
    ''' </summary>
    Private Const FRAMESET As String = "<FRAMESET ROWS=""45, *"" BORDER=0>" & ControlChars.CrLf & _
                "<FRAME SRC=""{0}Banner.htm"">" & ControlChars.CrLf & _
                "<FRAMESET COLS=""190,*"" BORDER=0>" & ControlChars.CrLf & _
                "<FRAME NAME=""BARFRAME"" SRC=""{1}"">" & ControlChars.CrLf & _
                "<FRAME NAME=""CNTFRAME"" SRC=""{2}"">" & ControlChars.CrLf & _
                "</FRAMESET>" & ControlChars.CrLf
    ''' <summary>
    ''' Opens a SPAN with hover styling but leaves its tag unfinished, so ONCLICKEX must be written
    ''' straight after it.
    ''' </summary>
    Private Const GENERALEVENT As String = "<SPAN onselectstart=""event.returnValue=false;""" & ControlChars.CrLf & _
                "onmouseover=""this.style.color='#003366'; this.style.cursor='default'; this.style.cursor='hand'; this.style.textDecoration='underline'""" & ControlChars.CrLf & _
                "onmouseout=""this.style.color='#003366'; this.style.textDecoration='none'""" & ControlChars.CrLf
    ''' <summary>
    ''' Vertical bar between the two link buttons, placed by the left offset in {0}.
    ''' </summary>
    Private Const SPANSEPARATOR As String = "<SPAN style=""position:relative; left:{0}; color='#003399';"">|</SPAN>" & ControlChars.CrLf
    ''' <summary>
    ''' Loads VT.js from prefix {0}. Only the tree page writes it, together with ONLOADEX on its
    ''' BODY, since the tree's header links call script functions.
    ''' </summary>
    Private Const SCRIPTSTRING As String = "<SCRIPT language=""JavaScript"" src=""{0}VT.js""></SCRIPT>" & ControlChars.CrLf
    ''' <summary>
    ''' Two absolutely positioned gradient images drawn on the detail pages, with {0} and {1} as
    ''' path prefixes.
    ''' </summary>
    Private Const GRAYBAR As String = "<IMG src=""{0}GradLeft.jpg"" width=7 height=378 alt="""" border=""0"" style=""position:absolute; left:10; top:18; z-Index:2"">" & ControlChars.CrLf & _
                "<IMG src=""{1}GradTop.jpg"" width=352 height=7 alt="""" border=""0"" align=""top"" style=""position:absolute; left:10; top:18; z-index:1"">" & ControlChars.CrLf
    ''' <summary>
    ''' Opens BODY with a tiled title background from prefix {0}. {1} adds extra BODY attributes:
    ''' ONLOADEX for the tree page, "" for the others.
    ''' </summary>
    Private Const DIVBAR As String = "<BODY topmargin=0 rightmargin=0 leftmargin=0 style=""background-image: url({0}titletile.jpg); background-repeat:repeat-x; background-position: 0 0;"" {1}>" & ControlChars.CrLf
    Private Const ONLOADEX As String = "onload=""InitElements()"""
    ''' <summary>
    ''' Solution page banner: a table row with background colour {0} and a white heading {1} laid
    ''' over the banner image.
    ''' </summary>
    Private Const BANNER As String = "<TABLE CELLPADDING=""0"" CELLSPACING=""0"" width=""100%""><TR><TD BGCOLOR=""{0}""><IMG SRC=""Banner.jpg""></TD></TR><TR><TD><FONT face=""Tahoma, Arial, Helvetica"" size=2 >" & _
                     "<H2><FONT color=""White"" style=""position:absolute; left:90px; top:12px;"">{1}</FONT></H2></FONT></TD></TR></TABLE>" & ControlChars.CrLf
    Private Const S_SUPPORTED_PROJECTS As String = "Visual Basic"
    ''' <summary>
    ''' Prefix that marks a documentation comment line. GenerateProjectInFrame1 sets it from the
    ''' project's language; it is matched by IsInXMLComment and stripped from the text before
    ''' parsing.
    ''' </summary>
    Private S_XMLCommentStart As String = "'''"
    ''' <summary>
    ''' Copied from the solution radio button when OK is pressed. When true every listed project is
    ''' generated; otherwise only the selected ones are.
    ''' </summary>
    Private m_bAllProjects As Boolean
    ''' <summary>
    ''' Keeps the Globals header to one per project for types declared outside any namespace. It is
    ''' reset before each project.
    ''' </summary>
    Private m_bGlobalsAdded As Boolean
    ''' <summary>
    ''' Language id of the project being generated. It decides whether GetXMLCommentForCodeElement
    ''' reads source lines or DocComment.
    ''' </summary>
    Private m_sCurrProjLanguage As String
    ''' <summary>
    ''' Created in the Load handler and released in OnClosing after the window position is saved.
    ''' </summary>
    Private m_oFormRestore As FormRestore
#End Region

#Region "Form initialization/cleanup"
    Private m_sInitialPath As String = ""
    ''' <summary>
    ''' Outcome of the dialog, set by the OK and Cancel handlers and read by LoadFormHelper after
    ''' ShowDialog returns to decide whether to generate.
    ''' </summary>
    Private m_bOK As Boolean
    ''' <summary>
    ''' Output root folder with any trailing backslash removed, so file paths are built as m_sPath
    ''' &amp; "\" &amp; name.
    ''' </summary>
    Private m_sPath As String = ""
    ''' <summary>
    ''' Status bar helper. It exists only from just before the dialog until generation ends, and the
    ''' generators write their progress text to it.
    ''' </summary>
    Private m_oStatus As CEnvStatusBar
    ''' <summary>
    ''' Entry point. It fills the output path and project list, shows the form modally and, if the
    ''' user accepts, generates the report. The output path is the last saved one if there is one,
    ''' and otherwise the solution's own folder.
    ''' </summary>
    Public Overloads Sub LoadFormHelper()
        Dim iLoop As EnvDTE.CodeElement                             'EnvDTE variables
        Dim prj As EnvDTE.Project
        Dim slntmp As EnvDTE.Solution = Nothing
        Dim slnpath As String = ""
        Dim slnpathsz As String

        'Get project/solution properties
        Try
            ' A failure to read the solution or the saved setting leaves slnpath empty, so the
            ' solution folder branch below is taken.
            slntmp = m_dteMain.Solution
            slnpath = m_oAppSettings_HKCU.GetSetting("XML Comments", "LastOutputPath", "")
        Catch
        End Try

        If slnpath.Length > 0 Then
            m_sInitialPath = slnpath
            SaveTextBox.Text = m_sInitialPath
        Else
            ' The solution's folder is the directory of its file: "C:\Src\App\App.sln" gives
            ' "C:\Src\App". This also changes the process's current directory.
            slnpathsz = System.IO.Path.GetDirectoryName(slntmp.FullName)
            System.IO.Directory.SetCurrentDirectory(slnpathsz)
            SaveTextBox.Text = System.IO.Directory.GetCurrentDirectory()
        End If
        ' Only top-level projects are walked here; solution folders are opened by the Project
        ' overload, which passes their items to the ProjectItems overload.
        For Each prj In m_dteMain.Solution.Projects
            LoadFormHelper_AddProjectToList(prj)
        Next
        If ProjectsListBox.Items.Count = 0 Then
            'An error occurred or this solution has no projects
            MsgBox("The current solution does not contain any Visual Basic projects. Cannot use this tool.", MsgBoxStyle.Exclamation, "CodeSMART")
            Exit Sub
        End If

        'Create only at this point because we want to display this form without the status bar (alone)
        'when the calling class checks for "has XML comments but not corresponding to the current language"
        m_oStatus = New CEnvStatusBar
        ' The status bar is created after the empty-list check, so the form can exit without ever
        ' having one.
        m_oStatus.Init(m_dteMain, 0, "")
        ProjectsListBox.Enabled = False                    'We are starting with the solution-wide option, thus disable project selection
        ' Blocks until OK or Cancel closes the form. m_bOK then holds the user's choice, and
        ' ProjectsListBox keeps its items and selection for the generation.
        Me.ShowDialog()
        ' Processes pending window messages so the closed dialog is gone from the screen before
        ' generation runs on this same thread.
        System.Windows.Forms.Application.DoEvents()

        If m_bOK Then
            ' Any exception from generation is shown through Utils.ExceptionMessage, and the
            ' status bar is still cleared below.
            Try
                GenerateSolutionWebPage()
            Catch oError As Exception
                Utils.ExceptionMessage("Exception while creating the web comment pages.", oError)
            End Try
        End If

        m_oStatus.Clear()
        m_oStatus = Nothing

    End Sub
    ''' <summary>
    ''' A solution folder is walked through its ProjectItems. Any other project is listed only when
    ''' its code model language equals the one id compared here. Projects whose CodeModel throws get
    ''' language "" and are skipped.
    ''' </summary>
    Private Sub LoadFormHelper_AddProjectToList(ByVal prjX As EnvDTE.Project)
        Dim ProjItem As MyProject

        If prjX Is Nothing Then Exit Sub
        If prjX.Kind.Equals(EnvDTE80.ProjectKinds.vsProjectKindSolutionFolder, StringComparison.OrdinalIgnoreCase) Then
            'This is a solution folder, go down the hierarchy tree to its contained subprojects
            LoadFormHelper_AddProjectToList(prjX.ProjectItems)
        Else
            Dim sLanguage As String = ""
            Try
                sLanguage = prjX.CodeModel.Language
            Catch
                sLanguage = ""
            End Try
            If sLanguage = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                ProjItem = New MyProject(prjX)
                ProjectsListBox.Items.Add(ProjItem)
            End If
        End If

    End Sub
    ''' <summary>
    ''' The collection is one-based, so the loop runs from 1 to Count. An item that cannot be
    ''' fetched is skipped. Items of the kind compared below are followed into their SubProject, and
    ''' other items are searched further only when their Collection is this same collection.
    ''' </summary>
    Private Sub LoadFormHelper_AddProjectToList(ByVal piXs As EnvDTE.ProjectItems)
        Dim prjX As EnvDTE.Project                                              'Possible project item which represents a project (or solution folder)
        Dim piX As EnvDTE.ProjectItem                                           'EnvDTE project item iterator
        Dim i As Integer                                                        'Index variable used for looping through all project items
        Dim piXs_sub As EnvDTE.ProjectItems

        If piXs Is Nothing Then Exit Sub
        For i = 1 To piXs.Count
            Try
                piX = piXs.Item(i)
            Catch
                piX = Nothing
            End Try
            If piX IsNot Nothing Then
                If piX.Kind = "{EA6618E8-6E24-4528-94BE-6889FE16485C}" Then
                    ' SubProject can throw for items that carry no project; such items are
                    ' ignored.
                    Try : LoadFormHelper_AddProjectToList(piX.SubProject) : Catch : End Try
                ElseIf piX.Collection Is piXs Then
                    piXs_sub = Nothing
                    piXs_sub = piX.ProjectItems          'Recurse for any subfolders
                    If piXs_sub IsNot Nothing Then
                        If piXs_sub.Count > 0 Then
                            LoadFormHelper_AddProjectToList(piXs_sub)
                        End If
                    End If
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Wraps a project so the list box shows its Name through ToString. The generation reads m_prjX
    ''' back by list index.
    ''' </summary>
    Private Class MyProject                                     'To fill listbox element
        Public m_prjX As EnvDTE.Project
        Public Sub New(ByVal prjX As EnvDTE.Project)
            m_prjX = prjX
        End Sub
        Public Overrides Function ToString() As String
            Return m_prjX.Name
        End Function
    End Class
#End Region

    ''' <summary>
    ''' Records the chosen scope and the normalised path, saves the path for next time, and warns
    ''' when the solution page already exists. The form closes in every case, and m_bOK tells
    ''' LoadFormHelper what to do next.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Try
            Dim sName As String
            Dim sPath As String
            Dim sFile As String

            m_bAllProjects = BuildSolutionRadioButton.Checked
            m_sPath = SaveTextBox.Text
            ' "C:\Out\" becomes "C:\Out", so the later sPath & "\" & name gives a single
            ' separator.
            If m_sPath.EndsWith("\") Then
                m_sPath = m_sPath.Substring(0, m_sPath.Length - 1)
            End If
            m_oAppSettings_HKCU.SaveSetting("XML Comments", "LastOutputPath", m_sPath)

            ' With Option Strict Off the property value is bound late and converted to a string.
            ' The resulting file name matches the one GenerateSolutionWebPage writes, so the
            ' overwrite check tests the same file.
            sName = m_dteMain.Solution.Properties.Item("Name").Value
            sPath = m_sPath
            sFile = sPath & "\" & "Solution_" & sName & ".HTM"
            m_bOK = True
            If System.IO.File.Exists(sFile) Then
                If MsgBox("Solution page '" & sFile & "' already exists. Click 'OK' to overwrite it and all subprojects, or 'Cancel' to abort.", MsgBoxStyle.OkCancel, "CodeSMART") = MsgBoxResult.Cancel Then
                    m_bOK = False
                End If
            End If
        Catch oError As Exception
            Utils.ExceptionMessage("Exception while building the report.", oError)
        End Try
        'Let the form close & Dispose()
        Close()

    End Sub
    ''' <summary>
    ''' Clearing m_bOK makes LoadFormHelper skip generation after ShowDialog returns.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        m_bOK = False
        'Let the form close & Dispose()
        Close()
    End Sub
    Private Sub AddCmtButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        MsgBox("Not implemented yet")
        'Let the form close & Dispose()
        Close()

    End Sub
    ''' <summary>
    ''' Solution-wide mode disables the list and deselects its first item. Errors are ignored so a
    ''' change of radio button never raises.
    ''' </summary>
    Private Sub BuildSolutionRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BuildSolutionRadioButton.CheckedChanged
        On Error Resume Next

        ProjectsListBox.Enabled = False
        If ProjectsListBox.Items.Count > 0 Then
            ProjectsListBox.SetSelected(0, False)
        End If

    End Sub
    ''' <summary>
    ''' Per-project mode enables the list, preselects the first project and switches to extended
    ''' selection so several projects can be picked with Shift or Ctrl.
    ''' </summary>
    Private Sub BuildProjectRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BuildProjectRadioButton.CheckedChanged
        On Error Resume Next

        ProjectsListBox.Enabled = True
        If ProjectsListBox.Items.Count > 0 Then
            ProjectsListBox.SetSelected(0, True)
            ProjectsListBox.SelectionMode = SelectionMode.MultiExtended
        End If

    End Sub
    ''' <summary>
    ''' Saves the window position, then lets the base class close the form. Both steps swallow
    ''' errors so closing always goes on.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)

        Try
            'Save position, size, state
            m_oFormRestore.SavePosition(Me)
        Catch

        End Try

        'Release
        m_oFormRestore = Nothing

        Try
            MyBase.OnClosing(e)
        Catch

        End Try
    End Sub

#Region "Resource extraction and report generation"
    ''' <summary>
    ''' Writes the shared images, banner page, stylesheet and script into the output root that every
    ''' page refers to through "../" or "". Files that already exist are kept, so edited copies
    ''' survive later runs.
    ''' </summary>
    Private Sub ExtractResourceFiles(ByVal cPath As String)
        Dim asm As Reflection.Assembly

        asm = [Assembly].GetExecutingAssembly
        ExtractImageFromResourceNEW(My.Resources.banner, cPath, "banner.jpg")
        ExtractImageFromResourceNEW(My.Resources.darkcorner, cPath, DARK_CORNER)
        ExtractImageFromResourceNEW(My.Resources.gradleft, cPath, "gradleft.jpg")
        ExtractImageFromResourceNEW(My.Resources.gradtop, cPath, "gradtop.jpg")
        ExtractImageFromResourceNEW(My.Resources.graycorner, cPath, LITE_CORNER)
        ExtractImageFromResourceNEW(My.Resources.minus, cPath, "minus.jpg")
        ExtractImageFromResourceNEW(My.Resources.plus, cPath, PLUS_JPG)
        ExtractImageFromResourceNEW(My.Resources.titletile, cPath, "titletile.jpg")
        ExtractFileFromResourceNEW(My.Resources.bannerhtm, cPath, "banner.htm")
        ExtractFileFromResourceNEW(My.Resources.commentreport, cPath, "commentreport.css")
        ExtractFileFromResourceNEW(My.Resources.vt, cPath, "vt.js")


    End Sub
    ''' <summary>
    ''' Skips the file if it is present. Otherwise it saves a copy of the resource bitmap, and the
    ''' Using block disposes that copy.
    ''' </summary>
    Private Sub ExtractImageFromResourceNEW(ByVal bmp As Bitmap, ByVal cPath As String, ByVal name As String)
        If Not System.IO.File.Exists(cPath & "\" & name) Then
            Using img As Image = New Bitmap(bmp)
                img.Save(cPath & "\" & name)
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Skips the file if it is present. Otherwise it writes the text resource into a new file,
    ''' which is closed before returning.
    ''' </summary>
    Private Sub ExtractFileFromResourceNEW(ByVal sRes As String, ByVal cPath As String, ByVal name As String)
        Dim fs As System.IO.FileStream
        Dim strm As System.IO.StreamWriter

        If Not System.IO.File.Exists(cPath & "\" & name) Then
            fs = New System.IO.FileStream(cPath & "\" & name, IO.FileMode.Create)
            strm = New System.IO.StreamWriter(fs)
            Console.SetOut(strm)
            strm.Write(sRes)
            strm.Close()
        End If

    End Sub
    ''' <summary>
    ''' Reads a manifest resource named by the assembly's simple name plus the file name; an
    ''' assembly "Tools" and name "vt.js" give "Tools.vt.js".
    ''' </summary>
    Private Sub ExtractImageFromResource(ByVal asm As [Assembly], ByVal cPath As String, ByVal name As String)
        If Not System.IO.File.Exists(cPath & "\" & name) Then
            Dim img As Image = Image.FromStream(asm.GetManifestResourceStream(asm.GetName().Name & "." & name))
            img.Save(cPath & "\" & name)
        End If
    End Sub
    ''' <summary>
    ''' Same resource naming as ExtractImageFromResource, copying the resource text into a new file
    ''' unless one exists already.
    ''' </summary>
    Private Sub ExtractFileFromResource(ByVal asm As [Assembly], ByVal cPath As String, ByVal name As String)
        Dim rdr As System.IO.StreamReader
        Dim fs As System.IO.FileStream
        Dim strm As System.IO.StreamWriter

        If Not System.IO.File.Exists(cPath & "\" & name) Then
            rdr = New System.IO.StreamReader(asm.GetManifestResourceStream(asm.GetName().Name & "." & name))
            fs = New System.IO.FileStream(cPath & "\" & name, IO.FileMode.Create)
            strm = New System.IO.StreamWriter(fs)
            Console.SetOut(strm)
            strm.Write(rdr.ReadToEnd)
            strm.Close()
        End If

    End Sub
    ''' <summary>
    ''' Creates the output root, writes the shared resources and the solution page, and generates
    ''' each chosen project's folder while adding a row for it. It then opens the solution page in
    ''' the IDE browser. Console is restored to the host's writer however the generation ends.
    ''' </summary>
    Private Sub GenerateSolutionWebPage()
        Dim slnX As EnvDTE.Solution = Nothing
        Dim prj As EnvDTE.Project
        Dim ProjectName As String
        Dim sPath As String
        Dim sFile As String
        Dim stremrdr As System.IO.StreamReader
        Dim strm As System.IO.StreamWriter
        Dim fs As System.IO.FileStream
        Dim i As Integer
        Dim sError As String

        m_oStatus.SetText("Creating report directory...")

        ' If the folder cannot be created, the run stops with a message before any file is
        ' written.
        If Not System.IO.Directory.Exists(m_sPath) Then
            Try
                System.IO.Directory.CreateDirectory(m_sPath)
            Catch
                MsgBox("Unable to create directory " & m_sPath & ControlChars.CrLf & "The operation is aborted.", MsgBoxStyle.Critical, "CodeSMART")
                Exit Sub
            End Try
        End If
        ' Later relative file names resolve against the current directory. Each project step moves
        ' into its own absolute folder before it writes anything.
        System.IO.Directory.SetCurrentDirectory(m_sPath)

        Dim oStdOut As System.IO.TextWriter = Console.Out
        Try

        ' Stored in the field so each project's tree page can link back to this solution page.
        sName = m_dteMain.Solution.Properties.Item("Name").Value
        sPath = m_sPath
        sFile = sPath & "\" & "Solution_" & sName & ".HTM"
        m_oStatus.SetText("Extracting resources...")
        ExtractResourceFiles(sPath)

        fs = New System.IO.FileStream(sFile, IO.FileMode.Create)
        strm = New System.IO.StreamWriter(fs)
        Try

        'redirect Console to the stream
        Console.SetOut(strm)
        ' WriteHeader opens BODY and writes the banner. The project table follows, with the
        ' Project column at WIDTH_DEFAULT.
        WriteHeader(strm, sName)
        strm.Write(DESCRIPTION, sName, "Solution", " ")
        strm.Write(TABLEHEADER1, DARK_BKGRD, DARK_CORNER)
        strm.Write(TABLEHEADERCOL, DARK_LABEL, WIDTH_DEFAULT, "Project")
        strm.Write(TABLEHEADERCOL, DARK_LABEL, "", "Description")
        strm.Write(TABLELINK2)

        ' Walks the list by index. A project is generated when the solution mode is on or its row
        ' is selected, and rows that are neither are skipped.
        For i = 0 To Me.ProjectsListBox.Items.Count - 1
            prj = Nothing
            If m_bAllProjects OrElse Me.ProjectsListBox.GetSelected(i) Then
                prj = CType(Me.ProjectsListBox.Items.Item(i), MyProject).m_prjX
            End If
            If prj IsNot Nothing Then
                ProjectName = prj.Name
                Dim sProjPath As String
                sProjPath = sPath & "\" & ProjectName
                If Not System.IO.Directory.Exists(sProjPath) Then
                    System.IO.Directory.CreateDirectory(sProjPath)
                End If

                ' Each project folder has its own numbering: pages start again at CWP3.HTM, tree
                ' ids at EL0, and a new Globals header may be written.
                m_UniqueID = 2
                m_UniqueNSNodes = 0
                m_bGlobalsAdded = False
                GenerateProjectWebPage(sProjPath, ProjectName, prj)
                ' The project generators leave Console pointing at their own closed streams, so it
                ' is pointed back at the solution page.
                Console.SetOut(strm)
                ' Row layout: spacer, empty cell, link cell, empty cell, right spacer. Project
                ' "Core" links to "Core/Core.HTM" relative to this page, opened with TARGET _top.
                strm.Write(TABLELINK1)
                strm.Write(TABLELINKCOL, DARK_DESC)
                strm.Write("&nbsp;</TD>" & ControlChars.CrLf)
                strm.Write(TABLELINKCOL, DARK_DESC)
                strm.Write(LINKTARGETTOP, ProjectName & "/" & ProjectName & ".HTM", ProjectName)
                strm.Write(TAGTD)
                strm.Write(TABLELINKCOL, DARK_DESC)
                strm.Write("&nbsp;</TD>" & ControlChars.CrLf)
                strm.Write(TABLEHEADER2)
            End If
        Next

        strm.Write(TAGTABLE)
        strm.Write(TAGBODY)
        strm.Write(TAGHTML)
        Finally
            strm.Close()
        End Try

        ' The path is wrapped in quotes so a folder with spaces reaches View.WebBrowser as one
        ' argument.
        sError = Chr(34) & sFile & Chr(34)
        m_dteMain.ExecuteCommand("View.WebBrowser", sError)

        Finally
            ' The generation writes each page through Console; the host's writer is put back.
            Console.SetOut(oStdOut)
        End Try
    End Sub
    ''' <summary>
    ''' Moves into the project folder, writes the frameset page "&lt;Project&gt;.HTM", and writes
    ''' the tree page and the project name page that fill its frames. The tree page also writes
    ''' every detail page. The stream is closed in Finally before the working folder is changed
    ''' again.
    ''' </summary>
    Private Sub GenerateProjectWebPage(ByVal pPath As String, ByVal ProjectName As String, ByVal proj As EnvDTE.Project)
        Dim fs As System.IO.FileStream
        Dim strm As System.IO.StreamWriter

        m_oStatus.SetText("Generating report for " & ProjectName)

        System.IO.Directory.SetCurrentDirectory(pPath)
        fs = New System.IO.FileStream(ProjectName & ".HTM", IO.FileMode.Create)

        strm = New System.IO.StreamWriter(fs)
        Try
        Console.SetOut(strm)
        ' HEAD is closed straight away because the frameset page has no script; the frameset
        ' itself takes the place of BODY.
        strm.Write(HTMLHEADER, ProjectName, "../")
        strm.Write(TAGHEAD)

        ' Banner.htm comes from the output root. BARFRAME shows the tree page CWP0.HTM, and
        ' CNTFRAME starts on the project name page CWP2.HTM until a tree link replaces it.
        strm.Write(FRAMESET, "../", "CWP0.HTM", "CWP2.HTM")

        ' The tree comes first because building it creates all the numbered detail pages; the name
        ' page follows.
        GenerateProjectInFrame1(ProjectName, proj)
        GenerateProjectNamePage(ProjectName)

        Console.SetOut(strm)
        strm.Write(TAGHTML)
        Finally
            strm.Close()
        End Try
        System.IO.Directory.SetCurrentDirectory("..\..\")

    End Sub
    ''' <summary>
    ''' Writes CWP0.HTM: a head with the tree script, a BODY that runs InitElements on load,
    ''' Solution and Project buttons, then the Globals group and the namespace tree. The final
    ''' closing DIV ends whichever child DIV was left open by the last header.
    ''' </summary>
    Private Sub GenerateProjectInFrame1(ByVal ProjectName As String, ByVal proj As EnvDTE.Project)
        Dim fs As System.IO.FileStream
        Dim strm As System.IO.StreamWriter

        fs = New System.IO.FileStream("CWP0.HTM", IO.FileMode.Create)

        strm = New System.IO.StreamWriter(fs)
        Console.SetOut(strm)
        Try
        strm.Write(HTMLHEADER, ProjectName, "../")
        strm.Write(SCRIPTSTRING, "../")
        strm.Write(TAGHEAD)

        strm.Write(DIVBAR, "../", ONLOADEX)
        strm.Write(DIVLNKBUTTON)
        strm.Write(GENERALEVENT)
        ' The solution page sits one folder above the project folder. The left offsets 7, 14 and
        ' 20 place "Solution | Project" side by side.
        strm.Write(ONCLICKEX, "../Solution_" & sName & ".HTM", 7, "Solution")
        strm.Write(TAGSPAN)
        strm.Write(SPANSEPARATOR, 14)
        strm.Write(GENERALEVENT)
        strm.Write(ONCLICKEX, ProjectName & ".HTM", 20, "Project")
        strm.Write(TAGSPAN)
        strm.Write(TAGDIV)

        ' Picks the comment prefix for this project's language. Any other language id keeps the
        ' prefix from the previous project.
        m_sCurrProjLanguage = proj.CodeModel.Language
        Select Case m_sCurrProjLanguage
            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                S_XMLCommentStart = "'''"
            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                S_XMLCommentStart = "///"
        End Select

        ' Types declared outside any namespace are written first, under the Globals header. The
        ' namespace pass then runs with IsFirstLevel True so it skips those same top-level types.
        MountFirstLevelCodeElements(strm, proj.CodeModel.CodeElements, proj.Name)

        MountAllNamespacesAndTheirChildren(strm, proj.CodeModel.CodeElements, proj.Name, True)

        strm.Write(TAGDIV)
        strm.Write(TAGBODY)
        strm.Write(TAGHTML)

        Finally
            strm.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Walks a code element list. Namespaces outside "My" get a header and their members are walked
    ''' recursively; types inside a namespace get a detail page and a tree link; parameters,
    ''' attributes, delegates and other kinds are passed over. At the first level, bare types are
    ''' left to MountFirstLevelCodeElements.
    ''' </summary>
    Private Sub MountAllNamespacesAndTheirChildren(ByVal swf1 As IO.StreamWriter, ByVal celXs As EnvDTE.CodeElements, ByVal ProjectName As String, ByVal IsFirstLevel As Boolean)
        Dim celX As EnvDTE.CodeElement = Nothing                                'An element from an EnvDTE list of code elements (namespaces, etc)
        Dim iLimit As Integer                                                   'List of EnvDTE code elements
        Dim iCount As Integer                                                   'List iterator
        Dim namespaceX As EnvDTE.CodeNamespace                                  'An element from the list of 1st level EnvDTE code elements (namespaces) 
        Dim sFrameName As String = ""

        If celXs Is Nothing Then Exit Sub

        iLimit = celXs.Count

        For iCount = 1 To iLimit
            celX = celXs.Item(iCount)

            'Check the element's type, skip all items not in our scope.
            Select Case celX.Kind
                Case EnvDTE.vsCMElement.vsCMElementParameter, _
                     EnvDTE.vsCMElement.vsCMElementAttribute, _
                     EnvDTE.vsCMElement.vsCMElementDelegate
                Case EnvDTE.vsCMElement.vsCMElementNamespace
                    ' Skips, with everything inside it, a namespace whose full name starts with
                    ' "My." or contains ".My." after the first character, such as
                    ' "App.My.Resources".
                    If celX.FullName.StartsWith("My.") OrElse celX.FullName.IndexOf(".My.") > 0 Then
                        'Skip stuff in the "My" name space. Unless we want to document .NET imports to the VB runtime.
                    Else
                        ' Each header first closes the child DIV opened by the previous header.
                        ' This keeps at most one child DIV open at a time, so nested namespaces
                        ' are laid out one after another in the tree.
                        If m_UniqueNSNodes > 0 Then
                            Console.SetOut(swf1)
                            swf1.Write(TAGDIV)
                        End If
                        ' All three ids use the current counter, so the header's icon, its click
                        ' handlers and its child DIV share one id such as "EL3".
                        swf1.Write(NAMESPACEHDR, _
                                   "../plus.jpg", _
                                   "EL" & m_UniqueNSNodes, _
                                   "../", _
                                   "EL" & m_UniqueNSNodes, _
                                   "../", _
                                   celX.FullName, _
                                   "EL" & m_UniqueNSNodes)
                        ' Option Strict Off lets the generic element be assigned to CodeNamespace
                        ' so that its Members can be walked.
                        namespaceX = celX
                        m_UniqueNSNodes = m_UniqueNSNodes + 1
                        MountAllNamespacesAndTheirChildren(swf1, namespaceX.Members, ProjectName, False)
                    End If
                ' Types directly at the first level were already written by
                ' MountFirstLevelCodeElements. Only types inside a namespace get their page and
                ' link here.
                Case EnvDTE.vsCMElement.vsCMElementClass, _
                     EnvDTE.vsCMElement.vsCMElementInterface, _
                     EnvDTE.vsCMElement.vsCMElementEnum, _
                     EnvDTE.vsCMElement.vsCMElementStruct
                    'Do not fully expand all items. They will be expanded as the user clicks on them, on the web page.
                    If Not IsFirstLevel Then
                        'Expand them if they are not 1st level code elements
                        m_UniqueID += 1
                        ' The counter goes up before the name is built, so the page numbers follow
                        ' the order in which elements are met.
                        sFrameName = "CWP" & m_UniqueID & ".HTM"
                        Dim ctX As EnvDTE.CodeType = celX
                        GenerateWebPageForCodeType(sFrameName, ProjectName, ctX)

                        'Change the output to the first frame and display the link to the new page
                        Console.SetOut(swf1)
                        ' The type's page writer pointed Console at its own stream, so the tree
                        ' stream is selected again before the link is added.
                        swf1.Write(NAMESPACELINK, sFrameName, celX.Name)
                    End If
                Case Else
                    'Should we report on something else?
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Gives every class, interface, enum or struct declared outside any namespace a detail page
    ''' and a link under one "Globals" header. The header is written when the first such type is met
    ''' and uses one EL id. If there are no such types, no header and no open DIV are produced.
    ''' </summary>
    Private Sub MountFirstLevelCodeElements(ByVal swf1 As IO.StreamWriter, ByVal celXs As EnvDTE.CodeElements, ByVal ProjectName As String)
        Dim iLimit As Integer                                                   'List of EnvDTE code elements
        Dim iCount As Integer                                                   'List iterator
        Dim celX As EnvDTE.CodeElement                                          'An element from an EnvDTE list of code elements (namespaces, etc)
        Dim sFrameName As String = ""

        If celXs Is Nothing Then Exit Sub

        iLimit = celXs.Count

        For iCount = 1 To iLimit
            celX = celXs.Item(iCount)

            'Check the element's type, skip all items not in our scope.
            Select Case celX.Kind
                Case EnvDTE.vsCMElement.vsCMElementClass, _
                     EnvDTE.vsCMElement.vsCMElementInterface, _
                     EnvDTE.vsCMElement.vsCMElementEnum, _
                     EnvDTE.vsCMElement.vsCMElementStruct
                    If Not m_bGlobalsAdded Then
                        swf1.Write(NAMESPACEHDR, _
                                   "../plus.jpg", _
                                   "EL" & m_UniqueNSNodes, _
                                   "../", _
                                   "EL" & m_UniqueNSNodes, _
                                   "../", _
                                   "Globals", _
                                   "EL" & m_UniqueNSNodes)
                        m_UniqueNSNodes = m_UniqueNSNodes + 1
                        m_bGlobalsAdded = True
                    End If
                    ' With the counter just reset to 2, the first global type gets CWP3.HTM.
                    m_UniqueID += 1
                    sFrameName = "CWP" & m_UniqueID & ".HTM"
                    Dim xc As EnvDTE.CodeType = celX
                    GenerateWebPageForCodeType(sFrameName, ProjectName, xc)
                    Console.SetOut(swf1)
                    swf1.Write(NAMESPACELINK, sFrameName, celX.Name)
                Case EnvDTE.vsCMElement.vsCMElementDelegate
            End Select
        Next

        ' The Globals child DIV stays open. The next namespace header or the final close in
        ' GenerateProjectInFrame1 closes it.

    End Sub
    ''' <summary>
    ''' Writes CWP2.HTM, the page CNTFRAME shows first: the project name with the kind word
    ''' "Project", an empty description and the gradient images. It uses the "../" prefix because it
    ''' lives in the project folder.
    ''' </summary>
    Private Sub GenerateProjectNamePage(ByVal ProjectName As String)
        Dim fs As System.IO.FileStream
        Dim strm As System.IO.StreamWriter

        fs = New System.IO.FileStream("CWP2.HTM", IO.FileMode.Create)

        strm = New System.IO.StreamWriter(fs)
        Console.SetOut(strm)
        strm.Write(HTMLHEADER, ProjectName, "../")
        strm.Write(TAGHEAD)

        strm.Write(DIVBAR, "../", "")
        strm.Write(DESCRIPTION, ProjectName, "Project", "")
        strm.Write(GRAYBAR, "../", "../")
        strm.Write(TAGBODY)
        strm.Write(TAGHTML)

        strm.Close()

    End Sub
    ''' <summary>
    ''' Writes one page for a class, interface, enum or struct: heading with summary, access, first
    ''' base, implemented interfaces for classes, a table of members, then remarks. Each nested
    ''' type, method, property and field gets its own page before its row is added. Nested types
    ''' come back into this method, and all of them share m_UniqueID.
    ''' </summary>
    Private Sub GenerateWebPageForCodeType(ByVal sFrameName As String, ByVal ProjectName As String, ByVal celttype As EnvDTE.CodeType)

        Dim sKind As String = ""
        Dim sAccess As String = ""
        Dim cele As EnvDTE.CodeElement                                          'An element from an EnvDTE list of code elements (namespaces, etc)
        Dim sToolText As String = ""
        Dim sXMLComment As String = ""
        Dim oXMLComments As EXMLCommentsBlock = Nothing, oXMLClassComments As EXMLCommentsBlock = Nothing
        Dim fs As System.IO.FileStream
        Dim strm As System.IO.StreamWriter

        m_oStatus.SetText("Generating report for " & celttype.FullName)

        'Find out what kind of code element the passed code type is and set the header accordingly.
        Select Case celttype.Kind
            ' A delegate, or any kind not listed, leaves sKind as "", so the heading shows only
            ' the name.
            Case EnvDTE.vsCMElement.vsCMElementClass
                sKind = "Class"
            Case EnvDTE.vsCMElement.vsCMElementEnum
                sKind = "Enum"
            Case EnvDTE.vsCMElement.vsCMElementInterface
                sKind = "Interface"
            Case EnvDTE.vsCMElement.vsCMElementStruct
                sKind = "Structure"
            Case EnvDTE.vsCMElement.vsCMElementDelegate
        End Select

        ' Maps the code model access value to a VB keyword; a value not listed leaves the field
        ' blank.
        Select Case celttype.Access
            Case EnvDTE.vsCMAccess.vsCMAccessPublic
                sAccess = "Public"
            Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                sAccess = "Private"
            Case EnvDTE.vsCMAccess.vsCMAccessDefault
                sAccess = ""
            Case EnvDTE.vsCMAccess.vsCMAccessProtected
                sAccess = "Protected"
            Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                sAccess = "Protected Friend"
            Case EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily
                sAccess = "Assembly"
            Case EnvDTE.vsCMAccess.vsCMAccessProject
                sAccess = "Friend"
        End Select

        'Check if celttype has XML commnets. Get at least the Summary passage.
        sXMLComment = GetXMLCommentForCodeElement(celttype)
        ' The type's own comment goes into oXMLClassComments and is kept for the heading and the
        ' closing remarks. oXMLComments is refilled for each member.
        ParseXMLCommentBlock(sXMLComment, oXMLClassComments)

        ' The file name is relative, so the page is written in the current project folder, next to
        ' the tree page that links to it.
        fs = New System.IO.FileStream(sFrameName, IO.FileMode.Create)
        strm = New System.IO.StreamWriter(fs)
        Try
        Console.SetOut(strm)
        strm.Write(HTMLHEADER, celttype.Name, "../")
        strm.Write(TAGHEAD)
        strm.Write(DIVBAR, "../", "")
        strm.Write(DESCRIPTION, ProjectName & "." & celttype.Name, sKind, oXMLClassComments.Summary)
        strm.Write(GRAYBAR, "../", "../")  'Write frame 1/3
        strm.Write(DIVREMARK)

        strm.Write(SPANREMARKHDR, "Access:", sAccess)
        strm.Write(TAGDIV)

        strm.Write(DIVREMARK)
        'Check for class hierarchy
        If celttype.Bases.Count <> 0 Then
            ' Bases is one-based and only its first entry is shown. A type with no bases still
            ' gets an empty label span.
            strm.Write(SPANREMARKHDR, "Base Classes:", celttype.Bases.Item(1).Name)
        Else
            strm.Write(SPANREMARKHDR, "", "")
        End If

        'If this is a class, check if it implements any interfaces.
        If celttype.Kind = EnvDTE.vsCMElement.vsCMElementClass Then
            ' Interface names are joined with ", ", for example "IDisposable, IComparable"; the
            ' line is written only when the list is not empty.
            Dim sIFList As String = ""
            Dim celclsX As EnvDTE.CodeClass = celttype

            If celclsX.ImplementedInterfaces.Count > 0 Then
                sIFList = ""
                For Each celintX As EnvDTE.CodeInterface In celclsX.ImplementedInterfaces
                    sIFList &= IIf(sIFList.Length > 0, ", ", "") & celintX.Name
                Next

                If sIFList IsNot Nothing Then
                    If sIFList.Length > 0 Then
                        strm.Write(SPANREMARKHDR, "Implemented interfaces:", sIFList)
                    End If
                End If
            End If
        End If


        Dim sFrameNameTypes As String = ""
        Dim sFrameNameDetails As String = ""

        ' The members table appears only for a type that has members; the closing DIV before it
        ' ends the remarks block opened for the base class line.
        If celttype.Members.Count <> 0 Then
            strm.Write(TAGDIV)
            strm.Write(TABLEHEADER1, "#" & LITE_BKGRD, "../graycorner.jpg")
            strm.Write(TABLEHEADERCOL, LITE_LABEL, WIDTH_DEFAULT, "Members")
            strm.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
            strm.Write(TABLELINK2)

            Dim sTypeText As String = ""

            ' Each member's comment is parsed before its kind is checked. Members of other kinds,
            ' such as events, leave sTypeText empty and get no row.
            For Each cele In celttype.Members
                sTypeText = ""
                'Try to get comments for this element
                sXMLComment = GetXMLCommentForCodeElement(cele)
                ParseXMLCommentBlock(sXMLComment, oXMLComments)
                Select Case cele.Kind
                    Case EnvDTE.vsCMElement.vsCMElementClass, _
                         EnvDTE.vsCMElement.vsCMElementInterface, _
                         EnvDTE.vsCMElement.vsCMElementEnum, _
                         EnvDTE.vsCMElement.vsCMElementStruct
                        ' The number is taken before the nested type recurses, so its own members
                        ' get later numbers. If the counter is 5 here, the nested class is
                        ' CWP6.HTM and its first member CWP7.HTM.
                        m_UniqueID += 1
                        sTypeText = "CWP" & m_UniqueID & ".HTM"
                        GenerateWebPageForCodeType(sTypeText, ProjectName, cele)
                    Case EnvDTE.vsCMElement.vsCMElementFunction
                        m_UniqueID += 1
                        sTypeText = "CWP" & m_UniqueID & ".HTM"
                        GenerateCodeFunctionPage(ProjectName, sTypeText, cele, oXMLComments, sXMLComment)
                    Case EnvDTE.vsCMElement.vsCMElementProperty
                        m_UniqueID += 1
                        sTypeText = "CWP" & m_UniqueID & ".HTM"
                        GenerateCodePropertyPage(ProjectName, sTypeText, cele, oXMLComments, sXMLComment)
                    Case EnvDTE.vsCMElement.vsCMElementVariable
                        m_UniqueID += 1
                        sTypeText = "CWP" & m_UniqueID & ".HTM"
                        GenerateCodeVariablePage(ProjectName, sTypeText, cele, oXMLComments)
                End Select
                ' Row layout: indent cell, link cell that opens the member page in CNTFRAME, and a
                ' cell with the member's summary. Console is selected again because the member
                ' writers redirected it.
                If sTypeText.Length > 0 Then
                    Console.SetOut(strm)
                    strm.Write(TABLELINK1)
                    strm.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, INDENT)
                    strm.Write(TABLELINKCOL, LITE_DESC)
                    strm.Write(LINKTARGET, sTypeText, cele.Name)
                    strm.Write(TAGTD)
                    strm.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, oXMLComments.Summary)
                    strm.Write(TABLELINK2)
                End If
            Next
            strm.Write(TAGTABLE)
        End If

        ' The type's remarks follow the members table, so they come after the list of members on
        ' the page.
        If oXMLClassComments.Remarks.Length > 0 Then
            strm.Write(DIVREMARKHDR, "Remarks:")
            strm.Write(DIVREMARK & oXMLClassComments.Remarks)
            strm.Write(TAGDIV)
        End If

        'Close the page
        strm.Write(TAGBODY)
        strm.Write(TAGHTML)

        Finally
            strm.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Writes a method page: heading "&lt;Project&gt;.&lt;Type&gt;.&lt;Method&gt;", unique
    ''' signature, parameter table, return table, other overloads and remarks. Property pages also
    ''' call it for their Get and Set methods with a blank comment block, while passing the raw
    ''' comment so parameter descriptions can still be found.
    ''' </summary>
    Private Sub GenerateCodeFunctionPage(ByVal ProjectName As String, ByVal fname As String, ByVal celX As EnvDTE.CodeElement, ByVal XMLComments As EXMLCommentsBlock, Optional ByVal sXMLComment As String = "")
        Dim fs As System.IO.FileStream
        Dim strm As System.IO.StreamWriter
        Dim sPrototype As String = ""
        Dim sClass As String = ""

        fs = New System.IO.FileStream(fname, IO.FileMode.Create)
        strm = New System.IO.StreamWriter(fs)
        Try
        Dim f As EnvDTE.CodeFunction = celX
        ' The function's Parent is the containing type; its Name fills the middle part of the
        ' heading.
        Dim elX As EnvDTE.CodeElement = f.Parent                  'Get current element containing function, to retrieve its name
        sClass = elX.Name
        Console.SetOut(strm)
        strm.Write(HTMLHEADER, f.Name, "../")
        strm.Write(TAGHEAD)
        strm.Write(DIVBAR, "../", "")
        strm.Write(DESCRIPTION, ProjectName & "." & sClass & "." & f.Name, "Function", XMLComments.Summary)
        strm.Write(GRAYBAR, "../", "../")  'Write frame 1/3

        strm.Write(DIVREMARK)
        sPrototype = f.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeUniqueSignature)
        ' The unique signature may begin with "M:". "M:App.Calc.Add(System.Int32)" is shown as
        ' "App.Calc.Add(System.Int32)".
        If sPrototype.StartsWith("M:") Then
            sPrototype = sPrototype.Substring(2)
        End If
        strm.Write(SPANREMARKHDR, sPrototype, "")
        strm.Write(TAGDIV)

        'Write parameters 
        Dim xPars As EnvDTE.CodeElements = f.Parameters
        ' Parameters are one-based, so the loop runs 0 to Count-1 and reads Item(i + 1). The
        ' heading row is written only when there is at least one parameter.
        Dim xPar As EnvDTE.CodeParameter
        If xPars.Count <> 0 Then
            strm.Write(TABLEHEADER1, "#" & LITE_BKGRD, "../graycorner.jpg")
            strm.Write(TABLEHEADERCOL, LITE_LABEL, "", "Type")
            strm.Write(TABLEHEADERCOL, LITE_LABEL, "", "Name")
            strm.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
            strm.Write(TABLELINK2)
        End If
        Dim i As Integer
        Dim sDescription As String
        For i = 0 To xPars.Count - 1
            xPar = xPars.Item(i + 1)

            strm.Write(TABLELINK1)
            strm.Write(TABLELINKCOL, LITE_DESC)
            strm.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, xPar.Type.AsFullName)
            strm.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, xPar.Name)
            ' The parsed block holds no parameter text, so each description is looked up by name
            ' in the raw comment.
            strm.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, GetParamDescription(sXMLComment, xPar.Name))
            strm.Write(TABLELINK2)
        Next
        strm.Write(TAGTABLE)

        'Print the return value data, if any
        Dim sReturnType As String = f.Type.AsString
        ' The return table is written for every method. The type comes from the code model's
        ' AsString and the description from the <returns> text.
        strm.Write(TABLEHEADER1, "#" & LITE_BKGRD, "../graycorner.jpg")
        strm.Write(TABLEHEADERCOL, LITE_LABEL, "", "Return")
        strm.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
        strm.Write(TABLELINK2)
        strm.Write(TABLELINK1)
        strm.Write(TABLELINKCOL, LITE_DESC)
        strm.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, sReturnType)
        strm.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, XMLComments.Returns)
        strm.Write(TABLELINK2)
        strm.Write(TAGTABLE)

        'Print overloaded functions, if any
        Dim lc As Integer                           'Count of other functions, if any
        ' f.Overloads can throw; a failure counts as no overloads and the section is skipped.
        Dim celother As EnvDTE.CodeElement
        Dim fx As EnvDTE.CodeFunction
        Dim sOverloadedMembers As String = ""

        Try
            lc = f.Overloads.Count
        Catch
            lc = 0
        End Try

        If lc > 0 Then
            Dim sOtherOverloads As String = ""

            'Print other overload members
            sOtherOverloads = ""
            sOverloadedMembers = ""
            ' Lists every overload that is not the same object as f, with its full unique
            ' signature joined by "<BR>". Three overloads give two lines, and prototypes that fail
            ' or come back empty are left out.
            For Each celother In f.Overloads
                sPrototype = ""
                Try
                    fx = celother
                    If fx IsNot f Then
                        sPrototype = fx.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeUniqueSignature)
                    End If
                Catch
                    sPrototype = ""
                End Try
                If sPrototype.Length > 0 Then
                    sOverloadedMembers &= IIf(sOverloadedMembers.Length > 0, "<BR>" & ControlChars.CrLf, "") & sPrototype
                End If
            Next

            If sOverloadedMembers.Length > 0 Then
                strm.Write(DIVREMARKHDR, "Other overloads:")
                strm.Write(DIVREMARK & sOverloadedMembers)
                strm.Write(TAGDIV)
            End If
        End If

        ' Remarks close the page. For accessor pages the block passed in has empty remarks, so
        ' nothing appears here.
        If XMLComments.Remarks.Length > 0 Then
            strm.Write(DIVREMARKHDR, "Remarks:")
            strm.Write(DIVREMARK & XMLComments.Remarks)
            strm.Write(TAGDIV)
        End If

        'Close the page
        strm.Write(TAGBODY)
        strm.Write(TAGHTML)

        Finally
            strm.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Writes a property page: heading with summary, access, a type table, an accessor table that
    ''' links to Get and Set pages, and remarks. The access words differ from the type page: default
    ''' access shows "Public", and both project kinds show "Project".
    ''' </summary>
    Private Sub GenerateCodePropertyPage(ByVal ProjectName As String, ByVal fname As String, ByVal celX As EnvDTE.CodeElement, ByVal XMLComments As EXMLCommentsBlock, Optional ByVal sXMLComment As String = "")
        Dim fs As System.IO.FileStream
        Dim strm As System.IO.StreamWriter
        Dim sAccess As String = ""

        fs = New System.IO.FileStream(fname, IO.FileMode.Create)
        strm = New System.IO.StreamWriter(fs)
        Try
        Dim propX As EnvDTE.CodeProperty = celX
        Select Case propX.Access
            Case EnvDTE.vsCMAccess.vsCMAccessPublic
                sAccess = "Public"
            Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                sAccess = "Private"
            Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                sAccess = "Project"
            Case EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily
                sAccess = "Assembly"
            Case EnvDTE.vsCMAccess.vsCMAccessProtected
                sAccess = "Protected"
            Case EnvDTE.vsCMAccess.vsCMAccessDefault
                sAccess = "Public"
            Case EnvDTE.vsCMAccess.vsCMAccessProject
                sAccess = "Project"
        End Select
        Console.SetOut(strm)
        strm.Write(HTMLHEADER, propX.FullName, "../")
        strm.Write(TAGHEAD)
        strm.Write(DIVBAR, "../", "")
        strm.Write(DESCRIPTION, propX.FullName, "Property", XMLComments.Summary)
        strm.Write(GRAYBAR, "../", "../")  'Write frame 1/3

        strm.Write(DIVREMARK)

        strm.Write(SPANREMARKHDR, "Access:", sAccess)
        strm.Write(TAGDIV)

        strm.Write(DIVREMARK)

        strm.Write(SPANREMARKHDR, "", "")
        strm.Write(TAGDIV)

        'Print return value data
        Dim sReturnType As String = propX.Type.AsString
        strm.Write(TABLEHEADER1, "#" & LITE_BKGRD, "../graycorner.jpg")
        strm.Write(TABLEHEADERCOL, LITE_LABEL, "width=206", "Type")
        strm.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
        strm.Write(TABLELINK2)

        strm.Write(TABLELINK1)
        strm.Write(TABLELINKCOL, LITE_DESC)
        strm.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, sReturnType)
        strm.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, "")
        strm.Write(TABLELINK2)
        strm.Write(TAGTABLE)

        strm.Write(TABLEHEADER1, "#" & LITE_BKGRD, "../graycorner.jpg")
        strm.Write(TABLEHEADERCOL, LITE_LABEL, "width=206", "Accessors")
        strm.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
        strm.Write(TABLELINK2)

        ' Accessor pages get this blank block so the property's summary, remarks and returns are
        ' not shown a second time on them.
        Dim oPropComments As EXMLCommentsBlock
        Dim celGetter As EnvDTE.CodeFunction
        Dim celSetter As EnvDTE.CodeFunction

        oPropComments.Summary = ""              'Since they are already reported on the 1st parent level (property), do not write them again.
        oPropComments.Remarks = ""
        oPropComments.Returns = ""


        ' Getter or Setter may throw; either way the accessor is treated as absent and gets no
        ' row.
        Try
            celGetter = propX.Getter
        Catch
            celGetter = Nothing
        End Try
        If celGetter IsNot Nothing Then
            ' The number is raised once and used for both the page and its link.
            ' GenerateCodeFunctionPage does not change the counter, so the two match.
            m_UniqueID += 1
            GenerateCodeFunctionPage(ProjectName, "CWP" & m_UniqueID & ".HTM", celGetter, oPropComments, sXMLComment)
            strm.Write(TABLELINK1)
            strm.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, INDENT)
            strm.Write(TABLELINKCOL, LITE_DESC)
            strm.Write(LINKTARGET, "CWP" & m_UniqueID & ".HTM", "Get")
            strm.Write(TAGTD)
            strm.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, "")
            strm.Write(TABLELINK2)
        End If

        ' The Set accessor uses the next number, so a property with both accessors takes two
        ' consecutive pages after any taken by the Get page.
        Try
            celSetter = propX.Setter
        Catch
            celSetter = Nothing
        End Try
        If celSetter IsNot Nothing Then
            m_UniqueID += 1
            GenerateCodeFunctionPage(ProjectName, "CWP" & m_UniqueID & ".HTM", celSetter, oPropComments, sXMLComment)
            strm.Write(TABLELINK1)
            strm.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, INDENT)
            strm.Write(TABLELINKCOL, LITE_DESC)
            strm.Write(LINKTARGET, "CWP" & m_UniqueID & ".HTM", "Set")
            strm.Write(TAGTD)
            strm.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, "")
            strm.Write(TABLELINK2)
        End If

        strm.Write(TAGTABLE)

        'Print remarks
        If XMLComments.Remarks.Length > 0 Then
            strm.Write(DIVREMARKHDR, "Remarks:")
            strm.Write(DIVREMARK & XMLComments.Remarks)
            strm.Write(TAGDIV)
        End If

        'Close the page
        strm.Write(TAGBODY)
        strm.Write(TAGHTML)

        Finally
            strm.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Writes a field page: heading whose kind text is the code model's type prototype, access, a
    ''' type table with an empty description, and remarks. The access words follow the same mapping
    ''' as the property page.
    ''' </summary>
    Private Sub GenerateCodeVariablePage(ByVal ProjectName As String, ByVal fname As String, ByVal celX As EnvDTE.CodeElement, ByVal XMLComments As EXMLCommentsBlock)
        Dim fs As System.IO.FileStream
        Dim strm As System.IO.StreamWriter
        Dim sAccess As String = ""

        fs = New System.IO.FileStream(fname, IO.FileMode.Create)
        strm = New System.IO.StreamWriter(fs)
        Try
        Dim varX As EnvDTE.CodeVariable = celX
        Select Case varX.Access
            Case EnvDTE.vsCMAccess.vsCMAccessPublic
                sAccess = "Public"
            Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                sAccess = "Private"
            Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                sAccess = "Project"
            Case EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily
                sAccess = "Assembly"
            Case EnvDTE.vsCMAccess.vsCMAccessProtected
                sAccess = "Protected"
            Case EnvDTE.vsCMAccess.vsCMAccessDefault
                sAccess = "Public"
            Case EnvDTE.vsCMAccess.vsCMAccessProject
                sAccess = "Project"
        End Select

        Console.SetOut(strm)
        strm.Write(HTMLHEADER, varX.Name, "../")
        strm.Write(TAGHEAD)
        strm.Write(DIVBAR, "../", "")

        ' The vsCMPrototypeType text takes the kind word's place in the heading, so the field's
        ' type shows beside its full name.
        strm.Write(DESCRIPTION, varX.FullName, varX.Prototype(EnvDTE.vsCMPrototype.vsCMPrototypeType), XMLComments.Summary)
        strm.Write(GRAYBAR, "../", "../")  'Write frame 1/3

        strm.Write(DIVREMARK)

        strm.Write(SPANREMARKHDR, "Access:", sAccess)
        strm.Write(TAGDIV)

        strm.Write(DIVREMARK)

        strm.Write(SPANREMARKHDR, "", "")
        strm.Write(TAGDIV)

        'Print return value data
        Dim sReturnType As String = varX.Type.AsString
        strm.Write(TABLEHEADER1, "#" & LITE_BKGRD, "../graycorner.jpg")
        strm.Write(TABLEHEADERCOL, LITE_LABEL, "width=206", "Type")
        strm.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
        strm.Write(TABLELINK2)

        strm.Write(TABLELINK1)
        strm.Write(TABLELINKCOL, LITE_DESC)
        strm.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, sReturnType)
        strm.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, "")
        strm.Write(TABLELINK2)

        strm.Write(TAGTABLE)

        'Print remarks
        If XMLComments.Remarks.Length > 0 Then
            strm.Write(DIVREMARKHDR, "Remarks:")
            strm.Write(DIVREMARK & XMLComments.Remarks)
            strm.Write(TAGDIV)
        End If

        'Close the page
        strm.Write(TAGBODY)

        strm.Write(TAGHTML)
        Finally
            strm.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Solution page head: the title is the solution name and the stylesheet prefix is "" because
    ''' this page sits in the output root beside CommentReport.css. It opens BODY and writes the
    ''' banner with a fixed heading; the caller closes BODY and HTML.
    ''' </summary>
    Private Sub WriteHeader(ByVal stw As System.IO.StreamWriter, ByVal slnName As String)
        Dim sName As String

        sName = "Code Comment Web Report"
        stw.Write(HTMLHEADER, slnName, "")
        stw.Write(TAGHEAD)
        stw.Write("<BODY>")
        stw.Write(BANNER, DARK_BKGRD, sName)
    End Sub
#End Region

#Region "XMLComments extraction and parsing"
    ''' <summary>
    ''' Returns the raw documentation text for one element. For the language paired with ''' it
    ''' reads the source lines above the declaration; for the language paired with /// it asks the
    ''' code model's DocComment for the element's kind. A failing cast or read, an unlisted kind or
    ''' any other language gives "".
    ''' </summary>
    Private Function GetXMLCommentForCodeElement(ByVal celX As EnvDTE.CodeElement) As String
        Dim sXMLComment As String = "", sTmp As String = ""

        Select Case m_sCurrProjLanguage
            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                sTmp = GetVBXMLComment(celX)
            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                Select Case celX.Kind
                    Case EnvDTE.vsCMElement.vsCMElementClass
                        Try : sTmp = CType(celX, EnvDTE.CodeClass).DocComment : Catch : sTmp = "" : End Try
                    Case EnvDTE.vsCMElement.vsCMElementEnum
                        Try : sTmp = CType(celX, EnvDTE.CodeEnum).DocComment : Catch : sTmp = "" : End Try
                    Case EnvDTE.vsCMElement.vsCMElementInterface
                        Try : sTmp = CType(celX, EnvDTE.CodeInterface).DocComment : Catch : sTmp = "" : End Try
                    Case EnvDTE.vsCMElement.vsCMElementStruct
                        Try : sTmp = CType(celX, EnvDTE.CodeStruct).DocComment : Catch : sTmp = "" : End Try
                    Case EnvDTE.vsCMElement.vsCMElementFunction
                        Try : sTmp = CType(celX, EnvDTE.CodeFunction).DocComment : Catch : sTmp = "" : End Try
                    Case EnvDTE.vsCMElement.vsCMElementProperty
                        Try : sTmp = CType(celX, EnvDTE.CodeProperty).DocComment : Catch : sTmp = "" : End Try
                    Case EnvDTE.vsCMElement.vsCMElementVariable
                        Try : sTmp = CType(celX, EnvDTE.CodeVariable).DocComment : Catch : sTmp = "" : End Try
                End Select
        End Select

        GetXMLCommentForCodeElement = sTmp

    End Function
    Private Function GetVBXMLComment(ByVal celX As EnvDTE.CodeElement) As String
        Dim i As Integer
        Dim oStartPoint As EnvDTE.EditPoint
        Dim sTmpLine As String = ""
        Dim sTmp As String = ""
        Dim sXMLComment As String
        Dim iFileLine As Integer
        Dim iXMLCommentBlockStartL As Integer = 0           'XML comment block's first comment line
        Dim iXMLCommentBlockEndL As Integer = 0             'XML comment block's last comment line

        If celX Is Nothing Then Return ""

        'Create an editpoint at the line where this code element starts
        Try
            ' Any failure to get a start point returns "" rather than stopping the page.
            oStartPoint = Globals.Utils.GetStartPoint(celX).CreateEditPoint()
        Catch
            oStartPoint = Nothing
        End Try
        If oStartPoint Is Nothing Then Return ""

        iXMLCommentBlockStartL = 0
        iXMLCommentBlockEndL = 0
        'Now go back up in the file comment line by comment line adding them 1 by 1 to the current comment header
        'until a non-blank, non-comment line is reached. As the lines are XML comments, we need to change the end of
        ' line themselves. They will be ok since the XML comment parser will change them automatically while
        ' parsing the returned XML comment
        iFileLine = oStartPoint.Line
        Dim bIsInHeader As Boolean = False, bNonCommentFound As Boolean = False
        ' An element on the first line has nothing above it, so the loop is skipped and "" is
        ' returned.
        bNonCommentFound = iFileLine > 1
        Do While bNonCommentFound
            If iFileLine = 1 Then Exit Do
            iFileLine = iFileLine - 1
            ' GetLines takes an exclusive end line, so (n, n + 1) returns just line n; it is
            ' trimmed before the prefix tests.
            sTmpLine = oStartPoint.GetLines(iFileLine, iFileLine + 1).Trim()
            ' The doc-line test must come first, because a doc line also starts with an apostrophe
            ' and would otherwise count as an ordinary comment.
            If IsInXMLComment(sTmpLine) Then
                If Not bIsInHeader Then
                    'Inside the header block, the only code elements which appear in it are declarations (class, enum, etc)
                    bIsInHeader = True
                    iXMLCommentBlockStartL = iFileLine
                    iXMLCommentBlockEndL = iFileLine
                Else
                    ' The lines are read one after another, so each further doc line moves the
                    ' block's top up by exactly one while its bottom stays at the line nearest the
                    ' declaration.
                    iXMLCommentBlockStartL = iXMLCommentBlockStartL - 1
                End If
            Else
                If IsInComment(sTmpLine) Or sTmpLine.Length = 0 Then
                    If bIsInHeader Then
                        'We already found the final top line; additional lines do not belong to this comment block
                        bNonCommentFound = False
                    Else
                        'Continue looking, this could be a comment block that does not belong to the doc block
                    End If
                Else
                    'We found a non-xml line that also does not represent a blank line nor a (regular) comment line.
                    'This is the end for the current XML comment block.
                    bNonCommentFound = False
                End If

            End If
        Loop
        'Get the code element's XML comment block, cut off the extra lines (after the block)
        If iXMLCommentBlockStartL > 0 And iXMLCommentBlockEndL > 0 And iXMLCommentBlockEndL >= iXMLCommentBlockStartL Then
            ' GetLines includes the start line and excludes the end line, hence the + 1 to keep
            ' the block's last line.
            sTmp = oStartPoint.GetLines(iXMLCommentBlockStartL, iXMLCommentBlockEndL + 1)
        Else
            sTmp = ""
        End If
        sXMLComment = sTmp

        Return sXMLComment

    End Function
    ''' <summary>
    ''' A line counts as an ordinary comment when, after trimming, it starts with an apostrophe or
    ''' with "REM" in upper case only.
    ''' </summary>
    Private Function IsInComment(ByVal Line As String) As Boolean
        Dim bResult As Boolean = False

        Line = Line.Trim()
        Try
            bResult = Line.StartsWith("'") OrElse Line.StartsWith("REM")
        Catch
            bResult = False
        End Try
        Return bResult

    End Function
    Private Function IsInXMLComment(ByVal Line As String) As Boolean
        Dim bResult As Boolean = False
        Try
            ' The prefix comes from the field, so this test follows the language chosen for the
            ' current project.
            bResult = Line.Trim().StartsWith(S_XMLCommentStart)
        Catch
            bResult = False
        End Try
        Return bResult
    End Function
    ''' <summary>
    ''' Returns the text of the first &lt;param&gt; tag whose name matches, with either quote style,
    ''' after stripping the comment prefix. &lt;para&gt; tags are removed and CRLF becomes
    ''' "&lt;br&gt;&lt;br&gt;". For "''' &lt;param name=""x""&gt;The value&lt;/param&gt;" it returns
    ''' "The value". If there is no match or the tag is not closed, it returns "".
    ''' </summary>
    Private Function GetParamDescription(ByVal XMLComment As String, ByVal ParamName As String) As String
        Dim sTmp As String = ""
        Dim iStart As Integer, iEnd As Integer

        'Get the XMLComment with the comment slash signs stripped out
        If XMLComment Is Nothing Then Return ""
        If XMLComment.Length = 0 Then Return ""

        sTmp = XMLComment.Replace(S_XMLCommentStart, "").Trim()

        ' The search text includes the closing quote, so parameter "a" does not match a tag
        ' written for "ab".
        iStart = sTmp.IndexOf("<param name=""" & ParamName & """")
        If iStart = -1 Then
            iStart = sTmp.IndexOf("<param name='" & ParamName & "'")
        End If
        If iStart > -1 Then
            ' The closing tag is searched from the match onward, so an earlier parameter's
            ' "</param>" is never used.
            iEnd = sTmp.IndexOf("</param>", iStart)
            If iEnd > iStart Then
                ' Moves from the tag start to its ">"; the description is the text between that
                ' and the closing tag.
                iStart = sTmp.IndexOf(">", iStart)
                If iStart < iEnd Then
                    sTmp = sTmp.Substring(iStart + 1, iEnd - iStart - 1).Trim()
                    sTmp = sTmp.Replace("<para>", "")
                    sTmp = sTmp.Replace("</para>", "")
                    sTmp = sTmp.Trim()
                    sTmp = sTmp.Replace(ControlChars.CrLf, "<br><br>")
                    GetParamDescription = sTmp
                    Exit Function
                End If
            End If
        End If

        Return ""

    End Function
    ''' <summary>
    ''' The three documentation parts as HTML fragments; a part that is missing is "".
    ''' </summary>
    Private Structure EXMLCommentsBlock
        Dim Summary As String
        Dim Remarks As String
        Dim Returns As String
    End Structure
    ''' <summary>
    ''' Fills the block with the first &lt;summary&gt;, &lt;remarks&gt; and &lt;returns&gt; texts,
    ''' one HTML line per non-blank source line. All three parts are cleared first, so a block
    ''' reused for each member never keeps an earlier member's text.
    ''' </summary>
    Private Sub ParseXMLCommentBlock(ByVal XMLComment As String, ByRef XMLOutput As EXMLCommentsBlock)
        Dim iStart As Integer, iEnd As Integer, iLine As Integer
        Dim Parts() As String, iPart As Integer
        Dim sTmp As String = ""

        XMLOutput.Summary = ""
        XMLOutput.Remarks = ""
        XMLOutput.Returns = ""

        If XMLComment Is Nothing Then Return
        If XMLComment.Length = 0 Then Return

        'Check for summary
        iStart = XMLComment.IndexOf("<summary>")
        ' The split uses CR and LF as separate characters, so the empty pieces between them are
        ' dropped by the length test below.
        iEnd = XMLComment.IndexOf("</summary>")
        If iStart > -1 AndAlso iEnd > -1 Then
            ' The tag length 9 holds for "<summary>", "<remarks>" and "<returns>" alike. For
            ' "<summary>Hi</summary>", iStart = 0 and iEnd = 11, so Substring(9, 2) = "Hi". Only
            ' the first occurrence of each tag is read.
            Parts = XMLComment.Substring(iStart + 9, iEnd - iStart - 9).Replace(S_XMLCommentStart, "").Split(ControlChars.CrLf.ToCharArray)
            For iPart = 0 To Parts.Length - 1
                sTmp = Parts(iPart).Trim
                If sTmp.Length > 0 Then
                    ' Each kept line ends with "<br>" and CRLF; the final Trim removes only the
                    ' last CRLF. Lines "Adds" and "two" give "Adds<br>", CRLF, "two<br>".
                    XMLOutput.Summary &= sTmp & "<br>" & ControlChars.CrLf
                End If
            Next
            XMLOutput.Summary = XMLOutput.Summary.Trim
        End If

        'Check for remarks
        iStart = XMLComment.IndexOf("<remarks>")
        iEnd = XMLComment.IndexOf("</remarks>")
        sTmp = ""
        If iStart > -1 AndAlso iEnd > -1 Then
            Parts = XMLComment.Substring(iStart + 9, iEnd - iStart - 9).Replace(S_XMLCommentStart, "").Split(ControlChars.CrLf.ToCharArray)
            For iPart = 0 To Parts.Length - 1
                sTmp = Parts(iPart).Trim
                If sTmp.Length > 0 Then
                    XMLOutput.Remarks &= sTmp & "<br>" & ControlChars.CrLf
                End If
            Next
            XMLOutput.Remarks = XMLOutput.Remarks.Trim
        End If

        'Check for returns
        iStart = XMLComment.IndexOf("<returns>")
        iEnd = XMLComment.IndexOf("</returns>")
        sTmp = ""
        If iStart > -1 AndAlso iEnd > -1 Then
            Parts = XMLComment.Substring(iStart + 9, iEnd - iStart - 9).Replace(S_XMLCommentStart, "").Split(ControlChars.CrLf.ToCharArray)
            For iPart = 0 To Parts.Length - 1
                sTmp = Parts(iPart).Trim
                If sTmp.Length > 0 Then
                    ' Returns lines are joined with the break only between them, so lines "a" and
                    ' "b" give "a<br>", CRLF, "b" with no trailing "<br>".
                    XMLOutput.Returns &= IIf(XMLOutput.Returns.Length > 0, "<br>" & ControlChars.CrLf, "") & sTmp
                End If
            Next
            XMLOutput.Returns = XMLOutput.Returns.Trim
        End If

    End Sub
#End Region

#Region "Browse button, for output folder"
    ''' <summary>
    ''' Opens a folder picker that starts at the current path and returns only file-system folders.
    ''' A non-empty choice replaces the path, and any exception is reported without closing the
    ''' form.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        Dim sLocation As String = ""

        Try
            Dim BrowseFor As CBrowseForFolderExClass
            'Create instance

            BrowseFor = New CBrowseForFolderExClass
            BrowseFor.DialogTitle = "Select the report's destination folder"
            BrowseFor.Flags = EBrowseForFolderFlags.eBrowseForFolderFlag_UseNewUI Or EBrowseForFolderFlags.eBrowseForFolderFlag_ReturnOnlyFSDirs
            BrowseFor.HWndOwner = Handle.ToInt32
            BrowseFor.InitialPath = SaveTextBox.Text

            If BrowseFor.Browse Then
                sLocation = BrowseFor.SelectedPath
                If sLocation IsNot Nothing AndAlso sLocation.Length > 0 Then
                    SaveTextBox.Text = sLocation
                End If
            End If
            BrowseFor = Nothing
        Catch oError As Exception
            Utils.ExceptionMessage("Exception while changing the report's destination folder.", oError)
        End Try

    End Sub
#End Region

#Region "Form controls (textboxes, listboxes) methods"
    Private Sub SaveTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SaveTextBox.TextChanged
        ' OK is enabled only while the path holds non-blank text, so the button cannot start a run
        ' with an empty output folder.
        btnOK.Enabled = SaveTextBox.Text.Trim().Length > 0
    End Sub
#End Region

#Region "Form controls Enter() and MouseMove() events, to set hints"
    ''' <summary>
    ''' Keyboard or mouse focus shows the hint at once; mouse movement goes through the delayed path
    ''' below.
    ''' </summary>
    Private Sub BuildRadioButtons_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles BuildSolutionRadioButton.Enter, BuildProjectRadioButton.Enter
        lblHint.Text = sHintBuildRadioButtons
    End Sub
    Private Sub ProjectsListBox_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles ProjectsListBox.Enter
        lblHint.Text = sHintProjectsListBox
    End Sub
    Private Sub SaveTextBox_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles SaveTextBox.Enter
        lblHint.Text = sHintSaveTextBox
    End Sub
    Private Sub btnBrowse_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Enter
        lblHint.Text = sHintbtnBrowse
    End Sub
    Private Sub btnOK_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Enter
        lblHint.Text = sHintbtnOK
    End Sub
    Private Sub btnCancel_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Enter
        lblHint.Text = sHintbtnCancel
    End Sub
    ''' <summary>
    ''' Errors are ignored so hint setup never stops the form from loading. The hint strings must be
    ''' filled before any Enter or MouseMove handler reads them.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next

        MyBase.OnLoad(e)

        SetHintVariables()                      'Set all descriptions

        ClearDescription(-1, -1)                'Hide the last description on the StatusBar
    End Sub

    ''' <summary>
    ''' One-shot delay timer for hints. SynchronizingObject set to the form makes Elapsed run on the
    ''' UI thread, where lblHint may be changed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer           'Used to delay the hint display by the StatusBar
    ''' <summary>
    ''' Hint waiting to be shown when the timer fires; "" stands for the default prompt.
    ''' </summary>
    Private sDelayedHint As String                                      'The current hint displayed by the StatusBar
    Private Sub SetHintVariables()
        sHintBuildRadioButtons = "Use these options to specify whether web pages generating should be made for the entire solution or only for certain projects."
        sHintProjectsListBox = "Select the projects for which you want to build descriptive web pages."
        sHintSaveTextBox = "Enter here the path where the web page files will be saved."
        sHintbtnBrowse = "Click to browse for a folder where the web page files should be saved."
        sHintbtnOK = "Click to close this dialog and start the web pages build operation."
        sHintbtnCancel = "Click to cancel changes and close this dialog (no build will be done)."
    End Sub

    Private sHintBuildRadioButtons As String
    Private sHintProjectsListBox As String
    Private sHintSaveTextBox As String
    Private sHintbtnBrowse As String
    Private sHintbtnOK As String
    Private sHintbtnCancel As String

    Private Sub BuildRadioButtons_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BuildSolutionRadioButton.MouseMove, BuildProjectRadioButton.MouseMove
        SetDelayedHint(e.X, e.Y, sHintBuildRadioButtons)
    End Sub
    Private Sub ProjectsListBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ProjectsListBox.MouseMove
        SetDelayedHint(e.X, e.Y, sHintProjectsListBox)
    End Sub
    Private Sub SaveTextBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SaveTextBox.MouseMove
        SetDelayedHint(e.X, e.Y, sHintSaveTextBox)
    End Sub
    Private Sub btnBrowse_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnBrowse.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnBrowse)
    End Sub
    Private Sub btnOK_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnOK.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnOK)
    End Sub
    Private Sub btnCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnCancel)
    End Sub
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        If Not ShowDescription(X, Y) Then Exit Sub      'The mouse did not move (more than 1 pixel) since the last MouseMove() event was triggered.

        ' The same hint already pending does not restart the timer, so moving inside one control
        ' does not keep pushing the hint back.
        If sHint = sDelayedHint Then Exit Sub

        sDelayedHint = sHint
        ' The timer is created on first use with a 500 ms interval. Stop followed by Start
        ' restarts the countdown, so only the last hint requested within 500 ms is shown.
        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New System.Timers.Timer
            oTmrDelayedHint.SynchronizingObject = Me
            oTmrDelayedHint.Interval = 500
        End If
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
    End Sub
    ''' <summary>
    ''' Stopping the timer first makes each request show once; an empty pending hint brings back the
    ''' default prompt.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
    End Sub

    ''' <summary>
    ''' Last mouse position seen. MouseEventArgs coordinates are relative to the control under the
    ''' mouse, so the same X and Y on two controls count as no move.
    ''' </summary>
    Private m_LastX As Integer, m_LastY As Integer
    ''' <summary>
    ''' The pair (-1, -1) always returns True without recording a position. Any other pair returns
    ''' True only when it differs from the last one recorded, and then records it.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Dim bDoIt As Boolean

        If X = -1 And Y = -1 Then
            'Temporary clear of description
            bDoIt = True
        Else
            'See if mouse moved at least the size of 1 pixel since the last MouseMove event
            If m_LastX = X And m_LastY = Y Then
                'Did not move the mouse since it was positioned over that control
                bDoIt = False
            Else
                m_LastX = X
                m_LastY = Y
                bDoIt = True
            End If
        End If

        Return bDoIt
    End Function
#End Region


    ''' <summary>
    ''' Creates the position helper from the per-user settings and restores the saved window
    ''' position; OnClosing saves it again.
    ''' </summary>
    Private Sub BuildWebComments_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)
    End Sub

    ''' <summary>
    ''' Moving over the form's background asks for the default prompt after the usual delay.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' The constructor callers need before LoadFormHelper: it stores the IDE root, the add-in and
    ''' both settings stores that generation, settings and window placement depend on.
    ''' </summary>
    Public Sub New(ByVal DteObject As EnvDTE80.DTE2, ByVal AddinObject As EnvDTE.AddIn, ByVal AppSettingsObject_HKCU As CAppSettings, ByVal AppSettingsObject_HKLM As CAppSettings)
        MyBase.New()
        InitializeComponent()
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
    End Sub
End Class

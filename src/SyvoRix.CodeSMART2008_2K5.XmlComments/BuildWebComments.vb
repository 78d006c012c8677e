' Builds an HTML report of the XML doc comments in the Visual Basic projects of the open solution.
' The form is shown as a modal dialog where the user picks the whole solution or selected projects
' and an output folder. After OK, GenerateSolutionWebPage writes Solution_<name>.HTM and calls
' GenerateProjectWebPage once for each chosen project. That call writes a frameset, a navigation
' tree (CWP0.HTM), a project page (CWP2.HTM) and one numbered CWPn.HTM page for each type and
' member, recursing through the code model. The generators share state: the page counter
' m_UniqueID, the tree id counter m_UniqueNSNodes, the comment prefix S_XMLCommentStart, the
' current directory (page file names are relative to it), and Console.Out, which is pointed at
' each page writer in turn and restored at the end.
#Region " Imports "
Imports EnvDTE
Imports System.IO
#End Region

''' <summary>
''' Dialog form. LoadFormHelper is its entry point and opens the form with ShowDialog. The OK and
''' Cancel handlers only record the choice, and generation runs after the dialog has closed.
''' </summary>
Public Class BuildWebComments

    ''' <summary>
    ''' Wraps a Project so the list box can show the project's Name through ToString. The Project
    ''' itself stays reachable through m_prjX when the pages are generated.
    ''' </summary>
    Private Class MyProject

        Public m_prjX As Project

        Public Sub New(ByVal prjX As Project)
            Me.m_prjX = prjX
        End Sub

        Public Overloads Overrides Function ToString() As String
            ToString = m_prjX.Name
        End Function


    End Class

    ''' <summary>
    ''' Both are set only by the four-argument constructor. LoadFormHelper and the generators
    ''' dereference m_dteMain, so the form must be created through that constructor.
    ''' </summary>
    Private m_dteMain As DTE
    Private m_addinMain As AddIn

    ''' <summary>
    ''' The per-user settings store. It remembers the last output path and is handed to FormRestore
    ''' so the dialog position can be saved and restored.
    ''' </summary>
    Private m_oAppSettings_HKCU As CyvaTor.CAppSettings
    Private m_oAppSettings_HKLM As CyvaTor.CAppSettings

    ''' <summary>
    ''' Number of the last page written in the current project folder. It is reset to 2 for each
    ''' project because CWP0.HTM and CWP2.HTM are fixed names. Every new page increments the counter
    ''' first, so the first type page is CWP3.HTM, and that type's first member page is CWP4.HTM.
    ''' </summary>
    Private m_UniqueID As Integer = 2
    ''' <summary>
    ''' Count of namespace headers written to the current tree page. It produces the element ids
    ''' "EL0", "EL1" and so on. A nonzero value also means a NamespaceChild DIV is still open and
    ''' must be closed before the next header is written.
    ''' </summary>
    Private m_UniqueNSNodes As Integer = 0

    ''' <summary>
    ''' Solution name. GenerateSolutionWebPage sets it, and the tree page's breadcrumb uses it to
    ''' link back to "../Solution_&lt;name&gt;.HTM".
    ''' </summary>
    Private sName As String = ""
    Private projList() As Integer
    Private lineEnd As Integer
    Private addLine As Integer

    ''' <summary>
    ''' Opening of every page. {0} is the title and {1} is the folder prefix for the stylesheet: an
    ''' empty string for the solution page in the output root, and "../" for pages inside a project
    ''' subfolder. HEAD is left open, so callers write TAGHEAD next.
    ''' </summary>
    Private Const HTMLHEADER As String = "<HTML>" & vbCrLf & _
        "<HEAD>" & vbCrLf & _
        "<META http-equiv=""Content-Type"" content=""text/html; charset=UTF-8"">" & vbCrLf & _
        "<TITLE>{0}</TITLE>" & vbCrLf & _
        "<LINK REL=STYLESHEET HREF=""{1}CommentReport.css"" TYPE=""text/css"">" & vbCrLf
    ''' <summary>
    ''' Closing tags that are appended as pages are finished. TAGBR is the one exception: it is an
    ''' opening line break.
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

    ''' <summary>
    ''' Fills the {1} attribute slot of TABLEHEADERCOL so that description cells align to the top.
    ''' </summary>
    Private Const VALIGN_TOP As String = " valign='top'"

    ''' <summary>
    ''' Corner image and background colour for the dark table header on the solution page. Member
    ''' pages pass "#cccc66" and "../graycorner.jpg" inline instead.
    ''' </summary>
    Private Const DARK_CORNER As String = "darkcorner.jpg"
    Private Const DARK_BKGRD As String = "336666"

    Private Const LITE_CORNER As String = "graycorner.jpg"
    Private Const LITE_BKGRD As String = "cccc66"

    ''' <summary>
    ''' Class names resolved by CommentReport.css, which ExtractResourceFiles copies into the output
    ''' root.
    ''' </summary>
    Private Const DARK_LABEL As String = "TableDarkLabel"
    Private Const LITE_LABEL As String = "TableLightLabel"
    Private Const DARK_DESC As String = "TableDarkDesc"
    Private Const LITE_DESC As String = "TableLightDesc"
    Private Const WIDTH_DEFAULT As String = "WIDTH=206"

    Private Const PLUS_JPG As String = "plus.jpg"

    Private Const FILE_ERROR As String = "CodeCommentReportError.htm"

    Private Const INDENT As String = "&nbsp;"
    ''' <summary>
    ''' Link templates with {0} as the href and {1} as the text. LINKTARGET loads into the CNTFRAME
    ''' content frame declared in FRAMESET. LINKTARGETTOP replaces the whole window, which is how
    ''' the solution page opens a project's frameset.
    ''' </summary>
    Private Const LINKNOTARGET As String = "<A HREF=""{0}"">{1}</A>"
    Private Const LINKTARGET As String = "<A HREF=""{0}"" TARGET=""CNTFRAME"">{1}</A>"
    Private Const LINKTARGETTOP As String = "<A HREF=""{0}"" TARGET=""_top"">{1}</A>"
    Private Const LISTLINK As String = "<LI><A HREF=""{0}"">{1}</A></LI>"
    Private Const LISTTITLE As String = "<LI><H4>{0}</H4></LI>" & vbCrLf

    Private Const FRAMESETSTART As String = "<FRAMESET COLS=""30%,*"">" & vbCrLf
    Private Const FRAMESETEND As String = "</FRAMESET>" & vbCrLf
    Private Const FRAME As String = "<FRAME NAME=""{0}"" SRC=""{1}"">"
    Private Const PARENTLINKHEAD As String = "<DIV align=right>"

    ''' <summary>
    ''' Completes the SPAN start tag that GENERALEVENT leaves open. {0} is the page loaded into the
    ''' parent window, {1} the left offset and {2} the caption. TAGSPAN closes the element.
    ''' </summary>
    Private Const ONCLICKEX As String = "onClick=""parent.location='{0}'"" style=""position:relative; left:{1}; color='#003366';"">" & vbCrLf & _
        "{2}" & vbCrLf

    ''' <summary>
    ''' Clickable tree entry that loads page {0} into the parent's CNTFRAME and shows {1} as its
    ''' text.
    ''' </summary>
    Private Const NAMESPACELINK As String = "<DIV" & vbCrLf & _
        "onselectstart=""event.returnValue=false;""" & vbCrLf & _
        " onmouseover=""this.style.color='#003399'; this.style.cursor='default'; this.style.cursor='hand'; this.style.textDecoration='underline'""" & vbCrLf & _
        " onmouseout=""this.style.color='#003399'; this.style.textDecoration='none'""" & vbCrLf & _
        " onClick=""parent.CNTFRAME.location='{0}'"">" & vbCrLf & _
        "{1}" & vbCrLf & _
        "</DIV>" & vbCrLf
    ''' <summary>
    ''' Collapsible tree header. {0} is the plus image. {1} and {3} are the element id, and {2} and
    ''' {4} the folder prefix, passed to the gvResolveX2 script from VT.js. {5} is the heading text
    ''' and {6} gives the same id to the child DIV. That DIV is left open so the following links
    ''' fall inside it.
    ''' </summary>
    Private Const NAMESPACEHDR As String = "<DIV CLASS=""Namespace"">" & vbCrLf & _
        "<IMG name=""sysTimerIcon"" src=""{0}"" onClick=""gvResolveX2({1}, sysTimerIcon, '{2}')"" style=""display:none;"">" & vbCrLf & _
        "<SPAN" & vbCrLf & _
        "onselectstart=""event.returnValue=false;""" & vbCrLf & _
        "onmouseover=""this.style.color='#003399'; this.style.cursor='default'; this.style.cursor='hand'; this.style.textDecoration='underline'""" & vbCrLf & _
        "onmouseout=""this.style.color='#003399'; this.style.textDecoration='none'""" & vbCrLf & _
        "onClick=""gvResolveX2({3}, sysTimerIcon, '{4}')"" style=""position:relative; left:4;"">" & vbCrLf & _
        "{5}" & vbCrLf & _
        "</SPAN>" & vbCrLf & _
        "</DIV>" & vbCrLf & _
        "<DIV CLASS=""NamespaceChild"" id=""{6}"" style=""display:block; position:relative; left:34px;"">" & vbCrLf

    ''' <summary>
    ''' A link row begins with a spacer cell. TABLELINKCOL opens a cell that the caller closes after
    ''' writing its content. TABLELINK2 adds the trailing spacer and ends the row.
    ''' </summary>
    Private Const TABLELINK1 As String = "<TR height=20>" & vbCrLf & _
        "<TD width=20>&nbsp;</TD>" & vbCrLf
    Private Const TABLELINKCOL As String = "<TD CLASS=""{0}"" valign='top'>"
    Private Const TABLELINK2 As String = "<TD width=20>&nbsp;</TD>" & vbCrLf & _
        "</TR>"

    ''' <summary>
    ''' Opens an InfoTable and its first header row with a corner cell ({0} colour, {1} image).
    ''' TABLEHEADERCOL is one complete cell ({0} class, {1} extra attributes, {2} content).
    ''' TABLEHEADER2 ends a row the same way TABLELINK2 does, plus a line break.
    ''' </summary>
    Private Const TABLEHEADER1 As String = "<TABLE CLASS=""InfoTable"" cellpadding=0 cellspacing=0>" & vbCrLf & _
        "<TR height=20>" & vbCrLf & _
        "<TD width=20>&nbsp;</TD>" & vbCrLf & _
        "<TD valign=top align=left width=9 bgcolor=""{0}""><IMG SRC=""{1}"" align=top></TD>" & vbCrLf
    Private Const TABLEHEADERCOL As String = "<TD CLASS=""{0}"" {1}>{2}</TD>" & vbCrLf
    Private Const TABLEHEADER2 As String = "<TD width=20>&nbsp;</TD>" & vbCrLf & _
        "</TR>" & vbCrLf

    ''' <summary>
    ''' A bold label {0} followed by the value {1}. DIVREMARK opens a Remarks DIV that callers close
    ''' with TAGDIV.
    ''' </summary>
    Private Const SPANREMARKHDR As String = "<SPAN CLASS=""RemarkHdrX"">{0} </SPAN>{1}"
    Private Const DIVREMARKHDR As String = "<DIV CLASS=""RemarkHdr"">{0}</DIV>" & vbCrLf
    Private Const DIVREMARK As String = "<DIV CLASS=""Remarks"">" & vbCrLf

    Private Const DIVNAMESPACE As String = "<DIV CLASS=""Namespace""" & vbCrLf
    ''' <summary>
    ''' Opens the breadcrumb bar at the top of the tree page.
    ''' </summary>
    Private Const DIVLNKBUTTON As String = "<DIV CLASS=""linkbuttons"">" & vbCrLf

    ''' <summary>
    ''' Page heading "{0} {1}" (name and kind) followed by the description block {2}.
    ''' </summary>
    Private Const DESCRIPTION As String = "<DIV CLASS=""PageHeading"">{0} {1}</DIV>" & vbCrLf & _
        "<DIV CLASS=""Description"">" & vbCrLf & _
        "{2}" & vbCrLf & _
        "</DIV>" & vbCrLf

    ''' <summary>
    ''' Project frameset. The top row loads the shared banner from prefix {0}. Below it, BARFRAME
    ''' shows the tree page {1} and CNTFRAME the content page {2}.
    ''' </summary>
    Private Const FRAMESET As String = "<FRAMESET ROWS=""45, *"" BORDER=0>" & vbCrLf & _
        "<FRAME SRC=""{0}Banner.htm"">" & vbCrLf & _
        "<FRAMESET COLS=""190,*"" BORDER=0>" & vbCrLf & _
        "<FRAME NAME=""BARFRAME"" SRC=""{1}"">" & vbCrLf & _
        "<FRAME NAME=""CNTFRAME"" SRC=""{2}"">" & vbCrLf & _
        "</FRAMESET>" & vbCrLf

    ''' <summary>
    ''' Opens a hover-styled SPAN start tag without closing it, so ONCLICKEX can append the click
    ''' handler and close it.
    ''' </summary>
    Private Const GENERALEVENT As String = "<SPAN onselectstart=""event.returnValue=false;""" & vbCrLf & _
        "onmouseover=""this.style.color='#003366'; this.style.cursor='default'; this.style.cursor='hand'; this.style.textDecoration='underline'""" & vbCrLf & _
        "onmouseout=""this.style.color='#003366'; this.style.textDecoration='none'""" & vbCrLf

    Private Const SPANSEPARATOR As String = "<SPAN style=""position:relative; left:{0}; color='#003399';"">|</SPAN>" & vbCrLf

    ''' <summary>
    ''' Loads VT.js from prefix {0}. The tree page's markup calls InitElements and gvResolveX2 from
    ''' this script.
    ''' </summary>
    Private Const SCRIPTSTRING As String = "<SCRIPT language=""JavaScript"" src=""{0}VT.js""></SCRIPT>" & vbCrLf

    Private Const GRAYBAR As String = "<IMG src=""{0}GradLeft.jpg"" width=7 height=378 alt="""" border=""0"" style=""position:absolute; left:10; top:18; z-Index:2"">" & vbCrLf & _
       "<IMG src=""{1}GradTop.jpg"" width=352 height=7 alt="""" border=""0"" align=""top"" style=""position:absolute; left:10; top:18; z-index:1"">" & vbCrLf

    ''' <summary>
    ''' Opens BODY with the tiled title background. {1} carries extra attributes: ONLOADEX on the
    ''' tree page, nothing elsewhere.
    ''' </summary>
    Private Const DIVBAR As String = "<BODY topmargin=0 rightmargin=0 leftmargin=0 style=""background-image: url({0}titletile.jpg); background-repeat:repeat-x; background-position: 0 0;"" {1}>" & vbCrLf
    Private Const ONLOADEX As String = "onload=""InitElements()"""
    ''' <summary>
    ''' Top-of-page banner table for root-level pages. {0} is the cell colour and {1} the white
    ''' heading text.
    ''' </summary>
    Private Const BANNER As String = "<TABLE CELLPADDING=""0"" CELLSPACING=""0"" width=""100%""><TR><TD BGCOLOR=""{0}""><IMG SRC=""Banner.jpg""></TD></TR>" & _
        "<TR><TD><FONT face=""Tahoma, Arial, Helvetica"" size=2 ><H2><FONT color=""White"" style=""position:absolute; left:90px; top:12px;"">{1}</FONT></H2></FONT></TD></TR></TABLE>" & vbCrLf

    Private Const S_SUPPORTED_PROJECTS As String = "Visual Basic"

    ''' <summary>
    ''' Prefix that marks a doc-comment line. GenerateProjectInFrame1 sets it for each project.
    ''' IsInXMLComment uses it to detect comment lines, and the parsers strip it from the extracted
    ''' text.
    ''' </summary>
    Private S_XMLCommentStart As String = "'''"

    ''' <summary>
    ''' Captured from the radio button when OK is pressed. When True, every project in the list is
    ''' generated regardless of selection.
    ''' </summary>
    Private m_bAllProjects As Boolean
    ''' <summary>
    ''' Makes sure the "Globals" tree header is written at most once per project. It is reset before
    ''' each project.
    ''' </summary>
    Private m_bGlobalsAdded As Boolean

    ''' <summary>
    ''' Decides how comments are read: from source lines for Visual Basic, or through DocComment for
    ''' C#.
    ''' </summary>
    Private m_sCurrProjLanguage As String

    ''' <summary>
    ''' Created in the Load handler. OnClosing saves the position and releases it.
    ''' </summary>
    Private m_oFormRestore As SyvoRix.CodeSMART2008_2K5.Globals.FormRestore

    Private m_sInitialPath As String = ""

    ''' <summary>
    ''' Set by the OK and Cancel handlers and read by LoadFormHelper after ShowDialog returns.
    ''' </summary>
    Private m_bOK As Boolean
    ''' <summary>
    ''' Output folder with any trailing backslash removed, so the code can append "\" plus a file
    ''' name.
    ''' </summary>
    Private m_sPath As String = ""

    ''' <summary>
    ''' Status bar helper. It exists only while LoadFormHelper runs past the project check, and the
    ''' generators report progress through it.
    ''' </summary>
    Private m_oStatus As CyvaTor.CEnvStatusBar

    ''' <summary>
    ''' Created on first use in SetDelayedHint. Its Elapsed event shows the pending hint in lblHint.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Hint most recently requested. Repeating the same request does not restart the timer.
    ''' </summary>
    Private sDelayedHint As String
    Private sHintBuildRadioButtons As String
    Private sHintProjectsListBox As String
    Private sHintSaveTextBox As String
    Private sHintbtnBrowse As String
    Private sHintbtnOK As String
    Private sHintbtnCancel As String

    ''' <summary>
    ''' Parameterless constructor. It leaves the DTE and settings fields empty, so LoadFormHelper
    ''' cannot run on an instance built this way.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Constructor used to run the tool. It stores the environment objects and both settings stores
    ''' before anything reads them.
    ''' </summary>
    Public Sub New(ByVal DteObject As DTE, ByVal AddinObject As AddIn, _
        ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings)
        MyBase.New()

        InitializeComponent()

        m_dteMain = DteObject
        m_addinMain = AddinObject

        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM

    End Sub

    ''' <summary>
    ''' Runs the whole tool. It fills the default output path and the project list, stops if there
    ''' are no Visual Basic projects, shows the dialog modally, and on OK generates the pages. The
    ''' status bar is cleared afterwards whether generation succeeded or failed.
    ''' </summary>
    Public Sub LoadFormHelper()
        Dim localProject As Project
        Dim cProjects As String

        Dim solXmain As Solution = Nothing
        Dim sInitValue As String = ""
        Dim sSolutionName As String
        Dim iSolName As String
        Dim sArr() As String
        Dim exc As System.Exception

        ' If the solution or the stored setting cannot be read, sInitValue stays empty and the
        ' solution folder is used instead.
        Try
            solXmain = m_dteMain.Solution
            sInitValue = CStr(m_oAppSettings_HKCU.GetSetting("XML Comments", "LastOutputPath", ""))
        Catch
        End Try

        If sInitValue.Length > 0 Then
            m_sInitialPath = sInitValue
            SaveTextBox.Text = m_sInitialPath
        Else
            ' The solution's folder is the directory of its file, e.g. "C:\Src" for "C:\Src\App.sln".
            sSolutionName = Path.GetDirectoryName(solXmain.FullName)
            ' Changing the current directory and then reading it back gives the text box the
            ' solution folder as a full path.
            Directory.SetCurrentDirectory(sSolutionName)
            SaveTextBox.Text = Directory.GetCurrentDirectory
        End If

        cProjects = ""
        ' Top-level entries can be solution folders. The Project overload walks into those to
        ' reach the projects nested inside.
        For Each localProject In m_dteMain.Solution.Projects
            LoadFormHelper_AddProjectToList(localProject)
        Next

        'Check if there are supported projects in the active solution
        If ProjectsListBox.Items.Count = 0 Then
            ' Returns before the status bar is created, so there is nothing to clear on this path.
            MsgBox("The current solution does not contain any Visual Basic projects. Cannot use this tool.", MsgBoxStyle.Exclamation, "CodeSMART")
            Return
        End If

        m_oStatus = New CyvaTor.CEnvStatusBar
        m_oStatus.Init(m_dteMain, 0, "")

        ' The list starts disabled. BuildProjectRadioButton_CheckedChanged enables it when the
        ' user chooses individual projects.
        ProjectsListBox.Enabled = False

        'Display this dialog
        ShowDialog()

        ' Lets pending window messages, such as the repaint after the dialog closes, run before
        ' the long generation starts.
        System.Windows.Forms.Application.DoEvents()

        ' Generation runs only after OK. Any exception it throws is reported through
        ' ExceptionMessage instead of propagating to the caller.
        If (m_bOK) Then
            Try
                GenerateSolutionWebPage()
            Catch exc
                SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while creating the web comment pages.", exc)
            End Try
        End If

        m_oStatus.Clear()
        m_oStatus = Nothing

    End Sub

#Region " Private Methods "

    ''' <summary>
    ''' Adds a project to the list when its code model language is Visual Basic. Solution folders
    ''' are descended into through their ProjectItems. A project whose CodeModel throws (for example
    ''' one without code) gets an empty language and is skipped, and so is any non-Visual Basic
    ''' project.
    ''' </summary>
    Private Sub LoadFormHelper_AddProjectToList(ByVal prjX As Project)
        Dim cLang As String

        If prjX Is Nothing Then
            Return
        End If

        If prjX.Kind.Equals(EnvDTE80.ProjectKinds.vsProjectKindSolutionFolder, StringComparison.OrdinalIgnoreCase) Then
            LoadFormHelper_AddProjectToList(prjX.ProjectItems)
        Else
            'Some projects are not code projects, and have no code model
            cLang = ""
            Try
                cLang = prjX.CodeModel.Language
            Catch
                cLang = ""
            End Try
            Select Case cLang
                Case CodeModelLanguageConstants.vsCMLanguageVB
                    Dim prjXmyproj As New MyProject(prjX)
                    ProjectsListBox.Items.Add(prjXmyproj)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Walks a ProjectItems collection using 1-based indexes. An item that fails to load is
    ''' skipped. An item whose Kind equals the GUID below is treated as wrapping a SubProject, which
    ''' is passed back to the Project overload. Any other item is searched further only if it
    ''' belongs to this same collection and has child items.
    ''' </summary>
    Private Sub LoadFormHelper_AddProjectToList(ByVal piXs As ProjectItems)
        Dim iIndex As Integer
        Dim piX As ProjectItem
        Dim piXs2 As ProjectItems

        If piXs Is Nothing Then
            Return
        End If

        For iIndex = 1 To piXs.Count
            Try
                piX = piXs.Item(iIndex)
            Catch
                piX = Nothing
            End Try
            If Not piX Is Nothing Then
                If piX.Kind = "{EA6618E8-6E24-4528-94BE-6889FE16485C}" Then
                    Try
                        LoadFormHelper_AddProjectToList(piX.SubProject)
                    Catch
                    End Try
                ElseIf piX.Collection Is piXs Then
                    piXs2 = Nothing
                    piXs2 = piX.ProjectItems
                    If Not piXs2 Is Nothing Then
                        If piXs2.Count > 0 Then
                            LoadFormHelper_AddProjectToList(piXs2)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

#End Region

#Region " Command Button Event Handler Methods "

    ''' <summary>
    ''' Records the choices and checks for overwriting. For example, "C:\Out\" becomes "C:\Out", and
    ''' the solution page is then "C:\Out\Solution_App.HTM" for a solution named App. m_bOK is set
    ''' True before the check, so only Cancel in the overwrite prompt clears it. An exception raised
    ''' before that point leaves it at its earlier value. The dialog closes in every case.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim sSolutionPage As String, sSol As String
        Dim exc As System.Exception
        Try

            m_bAllProjects = BuildSolutionRadioButton.Checked
            m_sPath = SaveTextBox.Text
            ' Removes one trailing backslash so the paths built later do not contain a doubled
            ' separator.
            If m_sPath.EndsWith("\") Then m_sPath = m_sPath.Substring(0, m_sPath.Length - 1)

            'Save the path for next time
            m_oAppSettings_HKCU.SaveSetting("XML Comments", "LastOutputPath", m_sPath)

            'Check if solution page already exists
            sSol = m_dteMain.Solution.Properties.Item("Name").Value
            sSolutionPage = m_sPath & "\Solution_" & sSol & ".HTM"

            m_bOK = True

            ' The overwrite prompt checks only the solution page. Project folders and pages are
            ' overwritten without asking.
            If File.Exists(sSolutionPage) Then
                If MsgBox("Solution page '" & sSolutionPage & "' already exists. Click 'OK' to overwrite it and all subprojects, or 'Cancel' to abort.", MsgBoxStyle.OkCancel, "CodeSMART") = MsgBoxResult.Cancel Then
                    m_bOK = False
                End If
            End If
        Catch exc
            SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while building the report.", exc)
        End Try

        Close()

    End Sub

    ''' <summary>
    ''' Clears m_bOK so LoadFormHelper skips generation after ShowDialog returns.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_bOK = False
        Close()
    End Sub

    Private Sub AddCmtButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Not implemented yet")
        Close()
    End Sub
#End Region

#Region " Radio Button Event Handler Methods "

    ''' <summary>
    ''' In whole-solution mode the list is disabled and its first item deselected. m_bAllProjects
    ''' makes the selection irrelevant. Errors from the list are ignored.
    ''' </summary>
    Private Sub BuildSolutionRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildSolutionRadioButton.CheckedChanged
        On Error Resume Next
        ProjectsListBox.Enabled = False
        If ProjectsListBox.Items.Count > 0 Then
            ProjectsListBox.SetSelected(0, False)
        End If
    End Sub

    ''' <summary>
    ''' Selects the first project so at least one is chosen, then allows multi-selection with Shift
    ''' and Ctrl. Errors from the list are ignored.
    ''' </summary>
    Private Sub BuildProjectRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildProjectRadioButton.CheckedChanged
        On Error Resume Next
        ProjectsListBox.Enabled = True
        If ProjectsListBox.Items.Count > 0 Then
            ProjectsListBox.SetSelected(0, True)
            ProjectsListBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        End If
    End Sub

#End Region

#Region " Event Handlers For This Form "

    ''' <summary>
    ''' Saves the dialog position before closing. Failures are swallowed so that closing still
    ''' completes, and the helper is released because the Load handler creates a new one each time.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        Try
            m_oFormRestore.SavePosition(Me)

        Catch
            'Do not break the tool because of this
        End Try
        m_oFormRestore = Nothing
        Try
            MyBase.OnClosing(e)
        Catch
        End Try
    End Sub

#End Region

#Region " Web Pages Generation Methods "

    ''' <summary>
    ''' Writes the images, stylesheet, script and banner page into the output root. Pages in project
    ''' subfolders reach them through "../". Files that already exist are left as they are.
    ''' </summary>
    Private Sub ExtractResourceFiles(ByVal cPath As String)
        Dim asm As System.Reflection.Assembly

        'Extract all the files that we need from our resources
        asm = System.Reflection.Assembly.GetExecutingAssembly

        'Extract the banner.jpg file from our resource file
        ExtractImageFromResourceNEW(My.Resources.banner, cPath, "banner.jpg")
        'Extract the darkcorner.jpg file from our resource file
        ExtractImageFromResourceNEW(My.Resources.darkcorner, cPath, DARK_CORNER)
        'Extract the gradleft.jpg file from our resource file
        ExtractImageFromResourceNEW(My.Resources.gradleft, cPath, "gradleft.jpg")
        'Extract the gradtop.jpg file from our resource file
        ExtractImageFromResourceNEW(My.Resources.gradtop, cPath, "gradtop.jpg")
        'Extract the graycorner.jpg file from our resource file
        ExtractImageFromResourceNEW(My.Resources.graycorner, cPath, LITE_CORNER)
        'Extract the minus.jpg file from our resource file
        ExtractImageFromResourceNEW(My.Resources.minus, cPath, "minus.jpg")
        'Extract the plus.jpg file from our resource file
        ExtractImageFromResourceNEW(My.Resources.plus, cPath, PLUS_JPG)

        'Extract the titletile.jpg file from our resource file
        ExtractImageFromResourceNEW(My.Resources.titletile, cPath, "titletile.jpg")

        'Extract the banner.htm file from our resource file
        ExtractFileFromResourceNEW(My.Resources.bannerhtm, cPath, "banner.htm")

        'Extract the commentreport.css file from our resource file
        ExtractFileFromResourceNEW(My.Resources.commentreport, cPath, "commentreport.css")

        'Extract the vt.js file from our resource file
        ExtractFileFromResourceNEW(My.Resources.vt, cPath, "vt.js")

    End Sub

    ''' <summary>
    ''' Copies the resource bitmap into a new Bitmap, saves it under the given name and disposes the
    ''' copy. An existing file is kept, which preserves any user edits to it.
    ''' </summary>
    Private Sub ExtractImageFromResourceNEW(ByVal bmp As System.Drawing.Bitmap, ByVal cPath As String, ByVal name As String)
        Dim sFilePath As String

        Dim exImage As System.Drawing.Image

        sFilePath = cPath & "\" & name
        If Not File.Exists(sFilePath) Then
            exImage = New System.Drawing.Bitmap(bmp)
            exImage.Save(cPath & "\" & name)
            exImage.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Writes a text resource through a StreamWriter, which uses UTF-8 by default. An existing file
    ''' is kept.
    ''' </summary>
    Private Sub ExtractFileFromResourceNEW(ByVal sRes As String, ByVal cPath As String, ByVal name As String)
        Dim str1 As FileStream, sFilePath As String
        Dim stw As StreamWriter

        sFilePath = cPath & "\" & name
        If Not File.Exists(sFilePath) Then
            str1 = New FileStream(cPath & "\" & name, FileMode.Create)
            stw = New StreamWriter(str1)
            Console.SetOut(stw)
            stw.Write(sRes)
            stw.Close()
        End If

    End Sub

    ''' <summary>
    ''' Reads a manifest resource whose name is the assembly's simple name, a dot, and the file
    ''' name, then saves it as an image unless the file already exists.
    ''' </summary>
    Private Sub ExtractImageFromResource(ByVal asm As System.Reflection.Assembly, ByVal cPath As String, ByVal name As String)
        Dim sFilePath As String

        Dim exImage As System.Drawing.Image

        sFilePath = cPath & "\" & name
        If Not File.Exists(sFilePath) Then
            exImage = System.Drawing.Image.FromStream(asm.GetManifestResourceStream(asm.GetName.Name & "." & name))
            exImage.Save(cPath & "\" & name)
        End If

    End Sub

    ''' <summary>
    ''' Same resource naming as ExtractImageFromResource, but the resource text is copied into the
    ''' file unchanged.
    ''' </summary>
    Private Sub ExtractFileFromResource(ByVal asm As System.Reflection.Assembly, ByVal cPath As String, ByVal name As String)
        Dim stmrResFile As StreamReader
        Dim str1 As FileStream, sFilePath As String
        Dim stW As StreamWriter

        sFilePath = cPath & "\" & name
        If Not File.Exists(sFilePath) Then
            stmrResFile = New StreamReader(asm.GetManifestResourceStream(asm.GetName.Name & "." & name))
            str1 = New FileStream(cPath & "\" & name, FileMode.Create)
            stW = New StreamWriter(str1)
            Console.SetOut(stW)
            stW.Write(stmrResFile.ReadToEnd)
            stW.Close()
        End If

    End Sub

    ''' <summary>
    ''' Creates the output folder, extracts the shared files, then writes the solution page with one
    ''' row per chosen project. Each project's own pages are generated before its row is written.
    ''' Finally the page opens in the environment's web browser, and the original Console.Out is
    ''' restored even if an exception occurs.
    ''' </summary>
    Private Sub GenerateSolutionWebPage()

        Dim cSol As String
        Dim str1 As FileStream
        Dim prjI As Integer
        Dim prjT As MyProject
        Dim prjX As EnvDTE.Project
        Dim sCmd As String
        Dim stW As StreamWriter
        Dim SWout As TextWriter
        Dim cName As String, cFolder As String


        m_oStatus.SetText("Creating report directory...")

        ' If the folder cannot be created, the run stops with a message before any file is
        ' written.
        If Not Directory.Exists(m_sPath) Then
            Try
                Directory.CreateDirectory(m_sPath)
            Catch
                MsgBox("Unable to create directory " & m_sPath & vbCrLf & "The operation is aborted.", MsgBoxStyle.Critical, "CodeSMART")
                Return
            End Try
        End If

        ' Later pages are written by relative file name, so the current directory has to be valid
        ' before the extraction and project steps.
        Directory.SetCurrentDirectory(m_sPath)

        ' Keeps the host's console writer so the Finally block can put it back after the page
        ' writers have replaced it.
        SWout = System.Console.Out
        Try

        sName = m_dteMain.Solution.Properties.Item("Name").Value

        'Create a solution web page 
        cSol = m_sPath & "\Solution_" & sName & ".HTM"

        m_oStatus.SetText("Extracting resources...")

        'Extract all the required image/js/css files from resources
        ExtractResourceFiles(m_sPath)

        'Write the Solution html file
        str1 = New FileStream(cSol, FileMode.Create)
        stW = New StreamWriter(str1)
        Console.SetOut(stW)

        'Write the HTML header stuff (Common to all of the html files)
        WriteHeader(stW, sName)

        'Write the Solution Name and type
        stW.Write(DESCRIPTION, sName, "Solution", " ")

        'Write the detail line header
        stW.Write(TABLEHEADER1, DARK_BKGRD, DARK_CORNER)
        stW.Write(TABLEHEADERCOL, DARK_LABEL, WIDTH_DEFAULT, "Project")
        stW.Write(TABLEHEADERCOL, DARK_LABEL, "", "Description")
        stW.Write(TABLELINK2)

        'Write the project list with description
        For prjI = 0 To ProjectsListBox.Items.Count - 1
            prjX = Nothing

            If m_bAllProjects OrElse ProjectsListBox.GetSelected(prjI) Then
                prjT = ProjectsListBox.Items.Item(prjI)
                prjX = prjT.m_prjX
            End If

            If Not prjX Is Nothing Then

                cName = prjX.Name
                cFolder = m_sPath & "\" & cName
                'Create directory for project
                If Not Directory.Exists(cFolder) Then
                    Directory.CreateDirectory(cFolder)
                End If

                'Scan the code elements in the project
                m_UniqueID = 2
                m_UniqueNSNodes = 0
                m_bGlobalsAdded = False

                'Loop through all code elements and mount the namespace links with children
                GenerateProjectWebPage(cFolder, cName, prjX)

                ' The project generation pointed Console.Out at its own writers, so it is pointed
                ' back at the solution page before this row is written.
                Console.SetOut(stW)

                ' One row: spacer, an empty cell, a cell linking to the project's frameset
                ' ("Core/Core.HTM" for a project named Core) that opens in the whole window,
                ' another empty cell, then the spacer that ends the row.
                stW.Write(TABLELINK1)
                stW.Write(TABLELINKCOL, DARK_DESC)
                stW.Write("&nbsp;</TD>" & vbCrLf)
                stW.Write(TABLELINKCOL, DARK_DESC)
                stW.Write(LINKTARGETTOP, cName & "/" & cName & ".HTM", cName)
                stW.Write(TAGTD)
                stW.Write(TABLELINKCOL, DARK_DESC)
                stW.Write("&nbsp;</TD>" & vbCrLf)
                stW.Write(TABLEHEADER2)

            End If
        Next prjI

        stW.Write(TAGTABLE)
        stW.Write(TAGBODY)
        stW.Write(TAGHTML)
        stW.Close()

        ' The path is quoted so that spaces in it keep it a single argument to the View.WebBrowser
        ' command.
        sCmd = """" & cSol & """"

        'Open the browser
        m_dteMain.ExecuteCommand("View.WebBrowser", sCmd)

        Finally
            ' The generation writes each page through Console; the host's writer is put back.
            Console.SetOut(SWout)
        End Try
    End Sub

    ''' <summary>
    ''' Writes &lt;ProjectName&gt;.HTM inside the project folder as a frameset. It shows the shared
    ''' banner, the tree CWP0.HTM and the content page CWP2.HTM. It then builds the tree, which also
    ''' writes every type and member page, and the project page. All of these use names relative to
    ''' the directory set here.
    ''' </summary>
    Private Sub GenerateProjectWebPage(ByVal pPath As String, ByVal ProjectName As String, ByVal proj As Project)

        Dim str1 As FileStream
        Dim stW As StreamWriter
        m_oStatus.SetText("Generating report for " & ProjectName)
        Directory.SetCurrentDirectory(pPath)
        str1 = New FileStream(ProjectName & ".HTM", FileMode.Create)
        stW = New StreamWriter(str1)
        Console.SetOut(stW)

        'Write the HTML header stuff (Common to all of the html files)
        stW.Write(HTMLHEADER, ProjectName, "../")
        ' HEAD is closed without a BODY because a frameset page has none.
        stW.Write(TAGHEAD)

        'Output the frame information for this file
        stW.Write(FRAMESET, "../", "CWP0.HTM", "CWP2.HTM")

        'Output the first frame and the description frame
        GenerateProjectInFrame1(ProjectName, proj)

        'Generate web page for the project, main dialog
        GenerateProjectNamePage(ProjectName)
        'output closing tags of the frame set for the hierarchy
        Console.SetOut(stW)
        stW.Write(TAGHTML)
        stW.Close()

        ' Steps two levels up from the project folder. The next project sets its own folder from
        ' pPath before writing, so its pages do not depend on this location.
        Directory.SetCurrentDirectory("..\..\")

    End Sub

    ''' <summary>
    ''' Writes CWP0.HTM, the navigation tree. A breadcrumb links back to the solution page and to
    ''' the project frameset. Then come the "Globals" group for top-level types, then the namespaces
    ''' with their types. Each tree entry also creates its content page. The final TAGDIV closes the
    ''' child DIV left open by the last header.
    ''' </summary>
    Private Sub GenerateProjectInFrame1(ByVal ProjectName As String, ByVal proj As Project)
        Dim src As String = ""
        Dim strVar As String = ""
        Dim str1 As FileStream = New FileStream("CWP0.HTM", FileMode.Create)
        Dim stW As StreamWriter = New StreamWriter(str1)
        Console.SetOut(stW)

        'Write the HTML header stuff (Common to all of the html files)
        stW.Write(HTMLHEADER, ProjectName, "../")

        stW.Write(SCRIPTSTRING, "../")

        stW.Write(TAGHEAD)

        'Output divbar information with LoadElements() information
        stW.Write(DIVBAR, "../", ONLOADEX)

        stW.Write(DIVLNKBUTTON)
        stW.Write(GENERALEVENT)

        ' Horizontal offsets of 7, 14 and 20 place the Solution link, the separator bar and the
        ' Project link side by side.
        stW.Write(ONCLICKEX, "../Solution_" & sName & ".HTM", 7, "Solution")
        stW.Write(TAGSPAN)
        stW.Write(SPANSEPARATOR, 14)
        stW.Write(GENERALEVENT)

        stW.Write(ONCLICKEX, ProjectName & ".HTM", 20, "Project")
        stW.Write(TAGSPAN)
        stW.Write(TAGDIV)

        ' Only Visual Basic and C# set the prefix. For any other language the prefix keeps its
        ' previous value, and GetXMLCommentForCodeElement returns empty comments.
        m_sCurrProjLanguage = proj.CodeModel.Language

        Select Case m_sCurrProjLanguage
            Case CodeModelLanguageConstants.vsCMLanguageVB
                S_XMLCommentStart = "'''"
            Case CodeModelLanguageConstants.vsCMLanguageCSharp
                S_XMLCommentStart = "///"
        End Select

        ' Order matters. Top-level types must go first so their Globals header takes the first id.
        ' The namespace pass then closes the Globals child DIV when it writes its first header.
        MountFirstLevelCodeElements(stW, proj.CodeModel.CodeElements, proj.Name)
        MountAllNamespacesAndTheirChildren(stW, proj.CodeModel.CodeElements, proj.Name, True)

        stW.Write(TAGDIV)
        stW.Write(TAGBODY)
        stW.Write(TAGHTML)
        stW.Close()

        Return

    End Sub

    ''' <summary>
    ''' Recursively writes a header for each namespace and a link and page for each type inside one.
    ''' Because every new header closes the open child DIV, nested namespaces appear as siblings
    ''' with their full names. For example, namespace A with class C and inner namespace A.B with
    ''' class D gives header EL0 "A" holding C, then header EL1 "A.B" holding D. Types at the first
    ''' level are skipped here because MountFirstLevelCodeElements has already handled them.
    ''' </summary>
    Private Sub MountAllNamespacesAndTheirChildren(ByVal swf1 As StreamWriter, ByVal celXs As CodeElements, ByVal ProjectName As String, ByVal IsFirstLevel As Boolean)
        Dim cel As CodeElement
        Dim cns As CodeNamespace
        Dim lCelNum As Integer

        Dim cNewFilename As String = ""
        If celXs Is Nothing Then
            Return
        End If
        For lCelNum = 1 To celXs.Count

            'Get a handle on a code element in the collection
            cel = celXs.Item(lCelNum)
            Select Case cel.Kind
                Case vsCMElement.vsCMElementNamespace

                    ' Excludes generated My namespaces. "My.Resources" matches the first test and
                    ' "App.My.Settings" the second. A namespace named exactly "My" matches
                    ' neither.
                    If (cel.FullName.StartsWith("My.") OrElse cel.FullName.IndexOf(".My.") > 0) Then Continue For

                    ' True whenever a header has already been written, which means its
                    ' NamespaceChild DIV is still open.
                    If Not m_UniqueNSNodes <= 0 Then
                        Console.SetOut(swf1)
                        swf1.Write(TAGDIV)
                    End If

                    ' With m_UniqueNSNodes at 0, the id "EL0" is passed to gvResolveX2 from both
                    ' the image and the heading, and is also the child DIV's id. This is how a
                    ' header is tied to its children.
                    swf1.Write(NAMESPACEHDR, "../" & PLUS_JPG, ("EL" & m_UniqueNSNodes), "../", ("EL" & m_UniqueNSNodes), "../", cel.FullName, ("EL" & m_UniqueNSNodes))

                    cns = cel

                    ' Incremented after the write so the next header receives the next id.
                    m_UniqueNSNodes = m_UniqueNSNodes + 1

                    'Cycle through this namespace code elements and add to the namespace tree
                    MountAllNamespacesAndTheirChildren(swf1, cns.Members, ProjectName, (False))

                Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementInterface, vsCMElement.vsCMElementStruct
                    'Add the child element links to the namespace tree
                    'Add the link only if it's not a first level type.
                    If (Not IsFirstLevel) Then
                        ' The number is taken before the call. The type page and its member pages
                        ' consume further numbers, so sibling links are not consecutive.
                        m_UniqueID = m_UniqueID + 1
                        cNewFilename = "CWP" & m_UniqueID & ".HTM"
                        Dim celType As CodeType = cel
                        GenerateWebPageForCodeType(cNewFilename, ProjectName, celType)
                        ' Writing the type page redirected Console.Out, so it is pointed back at
                        ' the tree page.
                        Console.SetOut(swf1)
                        'Use non-JAVA based namespace navigation
                        swf1.Write(NAMESPACELINK, cNewFilename, cel.Name)
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Handles types declared outside any namespace. The first one writes a single "Globals" header
    ''' and counts it as a namespace node, so the later namespace pass closes its child DIV. Every
    ''' such type gets a page and a tree link. Namespaces are ignored here.
    ''' </summary>
    Private Sub MountFirstLevelCodeElements(ByVal swf1 As StreamWriter, ByVal celXs As CodeElements, ByVal ProjectName As String)
        Dim cel As CodeElement
        Dim lCelNum As Integer
        Dim cNewFilename As String = ""

        If celXs Is Nothing Then
            Return
        End If

        For lCelNum = 1 To celXs.Count

            'Get a handle on a code element in the collection
            cel = celXs.Item(lCelNum)
            Select Case cel.Kind
                Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementInterface, vsCMElement.vsCMElementStruct
                    'Add the child element links to the namespace tree
                    If Not m_bGlobalsAdded Then
                        swf1.Write(NAMESPACEHDR, "../" & PLUS_JPG, ("EL" & m_UniqueNSNodes), "../", ("EL" & m_UniqueNSNodes), "../", "Globals", ("EL" & m_UniqueNSNodes))
                        m_UniqueNSNodes = m_UniqueNSNodes + 1

                        m_bGlobalsAdded = True
                    End If

                    m_UniqueID = m_UniqueID + 1
                    cNewFilename = "CWP" & m_UniqueID & ".HTM"
                    Dim celType As CodeType = cel
                    GenerateWebPageForCodeType(cNewFilename, ProjectName, celType)
                    Console.SetOut(swf1)
                    'Use non-JAVA based namespace navigation
                    swf1.Write(NAMESPACELINK, cNewFilename, cel.Name)
            End Select
        Next

        ' The Globals child DIV stays open. The next namespace header or the final close in
        ' GenerateProjectInFrame1 closes it.
    End Sub

    ''' <summary>
    ''' Writes CWP2.HTM, the page the content frame shows first. It holds only the project name
    ''' heading and the decorative bars.
    ''' </summary>
    Private Sub GenerateProjectNamePage(ByVal ProjectName As String)
        Dim str1 As FileStream = New FileStream("CWP2.HTM", FileMode.Create)
        Dim stW As StreamWriter = New StreamWriter(str1)
        Console.SetOut(stW)

        'Write the HTML header stuff (Common to all of the html files)
        stW.Write(HTMLHEADER, ProjectName, "../")
        stW.Write(TAGHEAD)
        stW.Write(DIVBAR, "../", "")

        'Write the description information
        stW.Write(DESCRIPTION, ProjectName, "Project", "")
        stW.Write(GRAYBAR, "../", "../")

        stW.Write(TAGBODY)
        stW.Write(TAGHTML)
        stW.Close()
        Return

    End Sub

    ''' <summary>
    ''' Writes the page for a class, enum, interface or structure. The page shows the heading with
    ''' its summary, the access level, the first base type, the implemented interfaces for classes,
    ''' a member table and the remarks. Each function, property, variable or nested type gets its
    ''' own page before its row is written, so the page counter advances through the whole subtree.
    ''' </summary>
    Private Sub GenerateWebPageForCodeType(ByVal sFrameName As String, ByVal ProjectName As String, ByVal celttype As CodeType)
        'celttype Class, Enum, Interface, Struct
        'This sub generates the html listing for Class, Interface, Enum, Structure

        Dim Classtype As String = ""
        Dim AccessType As String = ""
        Dim celVar As CodeElement
        ' xmlStruct holds the type's own comment. xmlStructSummary is reused for each member, and
        ' ParseXMLCommentBlock clears it before every fill.
        Dim xmlStructSummary As New EXMLCommentsBlock()
        Dim xmlStruct As New EXMLCommentsBlock()

        Dim sChild As String = ""
        Dim sXMLComment As String = ""

        m_oStatus.SetText("Generating report for " & celttype.FullName)

        Select Case celttype.Kind
            Case vsCMElement.vsCMElementClass
                Classtype = "Class"
            Case vsCMElement.vsCMElementEnum
                Classtype = "Enum"
            Case vsCMElement.vsCMElementInterface
                Classtype = "Interface"
            Case vsCMElement.vsCMElementStruct
                Classtype = "Structure"
        End Select

        ' The default access maps to an empty label here, whereas the property and variable pages
        ' map it to "Public".
        Select Case celttype.Access
            Case vsCMAccess.vsCMAccessAssemblyOrFamily
                AccessType = "Assembly"
            Case vsCMAccess.vsCMAccessDefault
                AccessType = ""
            Case vsCMAccess.vsCMAccessPrivate
                AccessType = "Private"
            Case vsCMAccess.vsCMAccessProject
                AccessType = "Friend"
            Case vsCMAccess.vsCMAccessProjectOrProtected
                AccessType = "Protected Friend"
            Case vsCMAccess.vsCMAccessProtected
                AccessType = "Protected"
            Case vsCMAccess.vsCMAccessPublic
                AccessType = "Public"
        End Select

        sXMLComment = GetXMLCommentForCodeElement(celttype)
        ParseXMLCommentBlock(sXMLComment, xmlStruct)

        ' The file name is relative, so the page lands in the current project folder.
        Dim str1 As FileStream = New FileStream(sFrameName, FileMode.Create)
        Dim str2 As StreamWriter = New StreamWriter(str1)

        Console.SetOut(str2)

        'Write the HTML header stuff (Common to all of the html files)
        str2.Write(HTMLHEADER, celttype.Name, "../")
        str2.Write(TAGHEAD)
        str2.Write(DIVBAR, "../", "")

        ' The heading uses the simple name, so a nested type Inner in project Core shows as
        ' "Core.Inner".
        str2.Write(DESCRIPTION, ProjectName & "." & celttype.Name, Classtype, xmlStruct.Summary)
        str2.Write(GRAYBAR, "../", "../")

        str2.Write(DIVREMARK)
        str2.Write(SPANREMARKHDR, "Access:", AccessType)
        str2.Write(TAGDIV)

        ' Only the first base is shown; for example, a class inheriting Bar shows "Bar". With no
        ' bases an empty label is written. The DIV opened here stays open until the member section
        ' starts.
        str2.Write(DIVREMARK)
        If celttype.Bases.Count Then
            str2.Write(SPANREMARKHDR, "Base Classes:", celttype.Bases.Item(1).Name)
        Else
            str2.Write(SPANREMARKHDR, "", "")
        End If

        ' Only classes list interfaces. The names are joined with commas, for example
        ' "IDisposable, IComparable".
        If celttype.Kind = vsCMElement.vsCMElementClass Then
            Dim sIntlist As String = ""
            Dim celintX As CodeInterface
            Dim celclsX As CodeClass

            celclsX = celttype
            If celclsX.ImplementedInterfaces.Count > 0 Then
                sIntlist = ""
                For Each celintX In celclsX.ImplementedInterfaces
                    sIntlist = sIntlist & IIf(sIntlist.Length > 0, ", ", "") & celintX.Name
                Next

                If (sIntlist IsNot Nothing) AndAlso (sIntlist.Length > 0) Then
                    str2.Write(SPANREMARKHDR, "Implemented interfaces:", sIntlist)
                End If
            End If
        End If

        ' A nonzero member count is treated as True, so the table appears only when the type has
        ' members.
        If celttype.Members.Count Then
            str2.Write(TAGDIV)
            str2.Write(TABLEHEADER1, "#cccc66", "../graycorner.jpg")
            str2.Write(TABLEHEADERCOL, LITE_LABEL, WIDTH_DEFAULT, "Members")
            str2.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
            str2.Write(TABLELINK2)

            sChild = ""

            ' Every member's comment is parsed for its summary. Kinds not listed below leave
            ' sChild empty and produce no row.
            For Each celVar In celttype.Members
                sChild = ""

                'Get next element and its comment
                sXMLComment = GetXMLCommentForCodeElement(celVar)
                ParseXMLCommentBlock(sXMLComment, xmlStructSummary)

                Select Case celVar.Kind
                    Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementStruct, vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementInterface
                        m_UniqueID = m_UniqueID + 1
                        sChild = "CWP" & m_UniqueID & ".HTM"
                        Dim CeltypeX As CodeType = celVar
                        GenerateWebPageForCodeType(sChild, ProjectName, CeltypeX)
                    Case vsCMElement.vsCMElementFunction
                        m_UniqueID = m_UniqueID + 1
                        sChild = "CWP" & m_UniqueID & ".HTM"
                        GenerateCodeFunctionPage(ProjectName, sChild, celVar, xmlStructSummary, sXMLComment)
                    Case vsCMElement.vsCMElementProperty
                        m_UniqueID = m_UniqueID + 1
                        sChild = "CWP" & m_UniqueID & ".HTM"
                        GenerateCodePropertyPage(ProjectName, sChild, celVar, xmlStructSummary, sXMLComment)
                    Case vsCMElement.vsCMElementVariable
                        m_UniqueID = m_UniqueID + 1
                        sChild = "CWP" & m_UniqueID & ".HTM"
                        GenerateCodeVariablePage(ProjectName, sChild, celVar, xmlStructSummary)
                End Select

                ' The row links to the member page in CNTFRAME and shows the member's summary next
                ' to it.
                If sChild.Length > 0 Then
                    Console.SetOut(str2)
                    str2.Write(TABLELINK1)
                    str2.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, INDENT)
                    str2.Write(TABLELINKCOL, LITE_DESC)
                    str2.Write(LINKTARGET, sChild, celVar.Name)
                    str2.Write(TAGTD)
                    str2.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, xmlStructSummary.Summary)
                    str2.Write(TABLELINK2)
                End If
            Next
            str2.Write(TAGTABLE)
        End If

        ' A nonzero length counts as True, so the remarks block is written only when remarks
        ' exist.
        If (xmlStruct.Remarks.Length) Then
            str2.Write(DIVREMARKHDR, "Remarks:")
            str2.Write(DIVREMARK & xmlStruct.Remarks)
            str2.Write(TAGDIV)
        End If

        str2.Write(TAGBODY)
        str2.Write(TAGHTML)
        str2.Close()
    End Sub

    ''' <summary>
    ''' Writes a function page: the heading "Project.Parent.Name" with its summary, the unique
    ''' signature, a parameter table with descriptions taken from the raw comment, a return table,
    ''' the signatures of the other overloads and the remarks. Property accessors also come through
    ''' here with an empty comment block.
    ''' </summary>
    Private Sub GenerateCodeFunctionPage(ByVal ProjectName As String, ByVal fname As String, ByVal celX As CodeElement, _
        ByVal XMLComments As EXMLCommentsBlock, Optional ByVal sXMLComment As String = "")
        Dim cBaseType As String = ""

        Dim celfunc As CodeFunction
        Dim celVar As CodeElement
        Dim celparam As CodeParameter

        Dim str1 As New FileStream(fname, FileMode.Create)
        Dim str2 As New StreamWriter(str1)

        Dim lElIndex As Integer
        Dim lParentCount As Integer
        Dim pCelexts As CodeElements

        Dim sRetString As String = ""
        Dim sPrototype As String = ""
        Dim sArg As String = ""


        celfunc = celX
        ' The parameter is reused to hold the parent, whose name forms the middle part of the
        ' heading.
        celX = celfunc.Parent
        cBaseType = celX.Name

        Console.SetOut(str2)

        'Write the HTML header stuff (Common to all of the html files)
        str2.Write(HTMLHEADER, celfunc.Name, "../")
        str2.Write(TAGHEAD)
        str2.Write(DIVBAR, "../", "")

        str2.Write(DESCRIPTION, ProjectName & "." & cBaseType & "." & celfunc.Name, "Function", XMLComments.Summary)
        str2.Write(GRAYBAR, "../", "../")

        'Write Parameter list with return values
        str2.Write(DIVREMARK)
        ' A signature such as "M:NS.C.F(System.Int32)" is shown as "NS.C.F(System.Int32)". The
        ' overload list further down keeps the prefix.
        sPrototype = celfunc.Prototype(vsCMPrototype.vsCMPrototypeUniqueSignature)
        If sPrototype.StartsWith("M:") Then sPrototype = sPrototype.Substring(2)

        str2.Write(SPANREMARKHDR, sPrototype, "")
        str2.Write(TAGDIV)


        pCelexts = celfunc.Parameters

        If pCelexts.Count Then
            str2.Write(TABLEHEADER1, "#cccc66", "../graycorner.jpg")

            'Table Colum headers
            str2.Write(TABLEHEADERCOL, LITE_LABEL, "", "Type")
            str2.Write(TABLEHEADERCOL, LITE_LABEL, "", "Name")
            str2.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
            str2.Write(TABLELINK2)
        End If

        ' The index runs from 0, but the collection is 1-based, hence the +1 when fetching.
        For lElIndex = 0 To pCelexts.Count - 1
            celVar = pCelexts.Item(lElIndex + 1)
            celparam = celVar

            str2.Write(TABLELINK1)
            str2.Write(TABLELINKCOL, LITE_DESC)

            'Print The type of variable
            str2.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, celparam.Type.AsFullName)

            'Print the name of the parameter
            str2.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, celparam.Name)

            'Write the description
            str2.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, GetParamDescription(sXMLComment, celparam.Name))

            str2.Write(TABLELINK2)
        Next

        str2.Write(TAGTABLE)

        sRetString = celfunc.Type.AsString

        str2.Write(TABLEHEADER1, "#cccc66", "../graycorner.jpg")

        'Table Colum headers
        str2.Write(TABLEHEADERCOL, LITE_LABEL, "", "Return")
        str2.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
        str2.Write(TABLELINK2)

        str2.Write(TABLELINK1)
        str2.Write(TABLELINKCOL, LITE_DESC)

        'Print The type of variable
        str2.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, sRetString)
        str2.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, XMLComments.Returns)
        str2.Write(TABLELINK2)

        str2.Write(TAGTABLE)

        'Write out overloads, if this function has any

        'try to get number of overloads
        lParentCount = 0
        ' If reading the overload collection throws, the function is treated as having no
        ' overloads.
        Try
            lParentCount = celfunc.Overloads.Count
        Catch
            lParentCount = 0
        End Try

        If (lParentCount > 0) Then
            Dim sExcludeFunction As String
            sExcludeFunction = ""
            Dim cfunc As CodeFunction
            Dim celother As CodeElement

            sExcludeFunction = ""

            ' Every overload except this one, compared by reference, contributes its signature.
            ' The signatures are joined with a line break, and one that fails or is empty is
            ' skipped.
            For Each celother In celfunc.Overloads
                sPrototype = ""

                Try
                    cfunc = celother
                    If cfunc IsNot celfunc Then         'Skip itself
                        sPrototype = cfunc.Prototype(vsCMPrototype.vsCMPrototypeUniqueSignature)
                    End If

                Catch
                    sPrototype = ""
                End Try

                If sPrototype.Length > 0 Then
                    sExcludeFunction = sExcludeFunction & IIf(sExcludeFunction.Length > 0, "<BR>" & vbCrLf, "") & sPrototype
                End If
            Next

            If sExcludeFunction.Length Then
                str2.Write(DIVREMARKHDR, "Other overloads:")
                str2.Write(DIVREMARK & sExcludeFunction)
                str2.Write(TAGDIV)
            End If
        End If

        If (XMLComments.Remarks.Length) Then
            str2.Write(DIVREMARKHDR, "Remarks:")
            str2.Write(DIVREMARK + XMLComments.Remarks)
            str2.Write(TAGDIV)
        End If

        str2.Write(TAGBODY)
        str2.Write(TAGHTML)
        str2.Close()
    End Sub

    ''' <summary>
    ''' Writes a property page with access, type, an accessor table and remarks. Default access maps
    ''' to "Public", and both project access kinds map to "Project". A function page is written for
    ''' each accessor that exists, and a Get or Set row links to it.
    ''' </summary>
    Private Sub GenerateCodePropertyPage(ByVal ProjectName As String, ByVal fname As String, ByVal celX As CodeElement, _
        ByVal XMLComments As EXMLCommentsBlock, Optional ByVal sXMLComment As String = "")
        Dim celprop As CodeProperty
        Dim celAccessor As CodeFunction
        Dim struct As EXMLCommentsBlock

        Dim str1 As New FileStream(fname, FileMode.Create)
        Dim str2 As New StreamWriter(str1)

        Dim sType As String = ""

        Dim Access As String = ""
        Dim sTmp As String = ""
        Dim sBaseclass As String = ""

        celprop = celX

        Select Case celprop.Access
            Case vsCMAccess.vsCMAccessAssemblyOrFamily
                Access = "Assembly"
            Case vsCMAccess.vsCMAccessDefault
                Access = "Public"
            Case vsCMAccess.vsCMAccessPrivate
                Access = "Private"
            Case vsCMAccess.vsCMAccessProject
                Access = "Project"
            Case vsCMAccess.vsCMAccessProjectOrProtected
                Access = "Project"
            Case vsCMAccess.vsCMAccessProtected
                Access = "Protected"
            Case vsCMAccess.vsCMAccessPublic
                Access = "Public"
        End Select

        Console.SetOut(str2)

        'Write the HTML header stuff (Common to all of the html files)
        str2.Write(HTMLHEADER, celprop.FullName, "../")
        str2.Write(TAGHEAD)
        str2.Write(DIVBAR, "../", "")

        'Write the name of the Property
        str2.Write(DESCRIPTION, celprop.FullName, "Property", XMLComments.Summary)
        str2.Write(GRAYBAR, "../", "../")

        str2.Write(DIVREMARK)
        str2.Write(SPANREMARKHDR, "Access:", Access)
        str2.Write(TAGDIV)

        str2.Write(DIVREMARK)
        str2.Write(SPANREMARKHDR, "", "")
        str2.Write(TAGDIV)

        'Write the property return variable
        sType = celprop.Type.AsString
        str2.Write(TABLEHEADER1, "#cccc66", "../graycorner.jpg")

        'Table Colum headers
        str2.Write(TABLEHEADERCOL, LITE_LABEL, "width=206", "Type")
        str2.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
        str2.Write(TABLELINK2)

        str2.Write(TABLELINK1)
        str2.Write(TABLELINKCOL, LITE_DESC)


        'Print the type of the property
        str2.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, sType)

        'Write the description
        str2.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, "")
        str2.Write(TABLELINK2)

        str2.Write(TAGTABLE)

        str2.Write(TABLEHEADER1, "#cccc66", "../graycorner.jpg")
        str2.Write(TABLEHEADERCOL, LITE_LABEL, "width=206", "Accessors")
        str2.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")

        str2.Write(TABLELINK2)

        ' The local structure's strings start as Nothing. GenerateCodeFunctionPage reads
        ' Remarks.Length, so the fields are set to empty strings first to keep that call from
        ' failing.
        struct.Summary = ""
        struct.Remarks = ""
        struct.Returns = ""

        Try
            ' If reading the getter throws, the property is treated as having no getter.
            celAccessor = celprop.Getter
        Catch
            celAccessor = Nothing
        End Try

        If Not celAccessor Is Nothing Then
            ' The link below reuses m_UniqueID after the call. This matches the page only because
            ' GenerateCodeFunctionPage never changes the counter.
            m_UniqueID = m_UniqueID + 1
            GenerateCodeFunctionPage(ProjectName, "CWP" & m_UniqueID & ".HTM", celAccessor, struct, sXMLComment)
            str2.Write(TABLELINK1)
            str2.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, INDENT)
            str2.Write(TABLELINKCOL, LITE_DESC)
            str2.Write(LINKTARGET, "CWP" & m_UniqueID & ".HTM", "Get")
            str2.Write(TAGTD)
            str2.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, "")
            str2.Write(TABLELINK2)
        End If

        Try
            ' Handled like the getter. A failure to read the setter means no Set row.
            celAccessor = celprop.Setter
        Catch
            celAccessor = Nothing
        End Try

        If Not celAccessor Is Nothing Then
            m_UniqueID = m_UniqueID + 1
            GenerateCodeFunctionPage(ProjectName, "CWP" & m_UniqueID & ".HTM", celAccessor, struct, sXMLComment)
            str2.Write(TABLELINK1)
            str2.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, INDENT)
            str2.Write(TABLELINKCOL, LITE_DESC)
            str2.Write(LINKTARGET, "CWP" & m_UniqueID & ".HTM", "Set")
            str2.Write(TAGTD)
            str2.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, "")
            str2.Write(TABLELINK2)
        End If

        str2.Write(TAGTABLE)

        'Write the remarks
        If (XMLComments.Remarks.Length) Then
            str2.Write(DIVREMARKHDR, "Remarks:")
            str2.Write(DIVREMARK & XMLComments.Remarks)
            str2.Write(TAGDIV)
        End If

        str2.Write(TAGBODY)
        str2.Write(TAGHTML)
        str2.Close()

        Return

    End Sub

    ''' <summary>
    ''' Writes a variable page. The heading uses the prototype's type text as the kind label,
    ''' followed by access, a one-row type table and remarks. Default access maps to "Public".
    ''' </summary>
    Private Sub GenerateCodeVariablePage(ByVal ProjectName As String, ByVal fname As String, ByVal celX As CodeElement, _
        ByVal XMLComments As EXMLCommentsBlock)

        Dim celVar As CodeVariable
        Dim Str1 As New FileStream(fname, FileMode.Create)
        Dim str2 As New StreamWriter(Str1)
        Dim sType As String = ""
        Dim sBaseclass As String = ""
        Dim sAccess As String = ""
        Dim sTmp As String = ""

        celVar = celX
        Select Case celVar.Access
            Case vsCMAccess.vsCMAccessAssemblyOrFamily
                sAccess = "Assembly"
            Case vsCMAccess.vsCMAccessDefault
                sAccess = "Public"
            Case vsCMAccess.vsCMAccessPrivate
                sAccess = "Private"
            Case vsCMAccess.vsCMAccessProject
                sAccess = "Project"
            Case vsCMAccess.vsCMAccessProjectOrProtected
                sAccess = "Project"
            Case vsCMAccess.vsCMAccessProtected
                sAccess = "Protected"
            Case vsCMAccess.vsCMAccessPublic
                sAccess = "Public"
        End Select

        Console.SetOut(str2)

        'Write the HTML header stuff (Common to all of the html files)
        str2.Write(HTMLHEADER, celVar.Name, "../")
        str2.Write(TAGHEAD)
        str2.Write(DIVBAR, "../", "")

        'Write the name of the Variable
        str2.Write(DESCRIPTION, celVar.FullName, celVar.Prototype(vsCMPrototype.vsCMPrototypeType), XMLComments.Summary)
        str2.Write(GRAYBAR, "../", "../")
        str2.Write(DIVREMARK)
        str2.Write(SPANREMARKHDR, "Access:", sAccess)
        str2.Write(TAGDIV)

        str2.Write(DIVREMARK)
        str2.Write(SPANREMARKHDR, "", "")
        str2.Write(TAGDIV)

        'Write the variable type
        sType = celVar.Type.AsString
        str2.Write(TABLEHEADER1, "#cccc66", "../graycorner.jpg")

        'Table Colum headers
        str2.Write(TABLEHEADERCOL, LITE_LABEL, "width=206", "Type")
        str2.Write(TABLEHEADERCOL, LITE_LABEL, "", "Description")
        str2.Write(TABLELINK2)

        str2.Write(TABLELINK1)
        str2.Write(TABLELINKCOL, LITE_DESC)

        'Print the type of the variable
        str2.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, sType)

        'Write the description
        str2.Write(TABLEHEADERCOL, LITE_DESC, VALIGN_TOP, "")
        str2.Write(TABLELINK2)
        str2.Write(TAGTABLE)

        'Write the remarks
        If (XMLComments.Remarks.Length) Then
            str2.Write(DIVREMARKHDR, "Remarks:")
            str2.Write(DIVREMARK + XMLComments.Remarks)
            str2.Write(TAGDIV)
        End If

        str2.Write(TAGBODY)
        str2.Write(TAGHTML)
        str2.Close()
    End Sub

    ''' <summary>
    ''' Starts a page in the output root: the header with an empty prefix, an open BODY and the
    ''' banner titled "Code Comment Web Report".
    ''' </summary>
    Private Sub WriteHeader(ByVal stw As StreamWriter, ByVal slnName As String)
        stw.Write(HTMLHEADER, slnName, "")
        stw.Write(TAGHEAD)
        stw.Write("<BODY>")
        stw.Write(BANNER, DARK_BKGRD, "Code Comment Web Report")
    End Sub

    ''' <summary>
    ''' Returns the raw comment text for an element. Visual Basic comments are read from the source
    ''' lines above the element. For C#, the element's DocComment is used by kind, and any failure
    ''' gives an empty string. Other languages and other kinds also give an empty string.
    ''' m_sCurrProjLanguage must be set first.
    ''' </summary>
    Private Function GetXMLCommentForCodeElement(ByVal celX As CodeElement) As String
        Dim sXMLComment As String = ""
        Dim classX As CodeClass
        Dim enumX As CodeEnum
        Dim ifaceX As CodeInterface
        Dim structX As CodeStruct
        Dim celfunc As CodeFunction
        Dim cProp As CodeProperty
        Dim celVar As CodeVariable

        Select Case m_sCurrProjLanguage
            Case CodeModelLanguageConstants.vsCMLanguageVB
                sXMLComment = GetVBXMLComment(celX)
            Case CodeModelLanguageConstants.vsCMLanguageCSharp
                Select Case celX.Kind
                    Case vsCMElement.vsCMElementClass
                        Try
                            classX = celX
                            sXMLComment = classX.DocComment
                        Catch
                            sXMLComment = ""
                        End Try
                    Case vsCMElement.vsCMElementEnum
                        Try
                            enumX = celX
                            sXMLComment = enumX.DocComment
                        Catch
                            sXMLComment = ""
                        End Try
                    Case vsCMElement.vsCMElementInterface
                        Try
                            ifaceX = celX
                            sXMLComment = ifaceX.DocComment
                        Catch
                            sXMLComment = ""
                        End Try
                    Case vsCMElement.vsCMElementStruct
                        Try
                            structX = celX
                            sXMLComment = structX.DocComment
                        Catch
                            sXMLComment = ""
                        End Try
                    Case vsCMElement.vsCMElementFunction
                        Try
                            celfunc = celX
                            sXMLComment = celfunc.DocComment
                        Catch
                            sXMLComment = ""
                        End Try
                    Case vsCMElement.vsCMElementProperty
                        Try
                            cProp = celX
                            sXMLComment = cProp.DocComment
                        Catch
                            sXMLComment = ""
                        End Try
                    Case vsCMElement.vsCMElementVariable
                        Try
                            celVar = celX
                            sXMLComment = celVar.DocComment
                        Catch
                            sXMLComment = ""
                        End Try

                End Select

        End Select

        GetXMLCommentForCodeElement = sXMLComment
    End Function

    Private Function GetVBXMLComment(ByVal celX As CodeElement) As String
        Dim eptStart As EnvDTE.EditPoint
        Dim sLine As String = ""
        Dim IsXMLComment As Boolean
        Dim nXMLCommentBlockEnd As Integer
        Dim IsCommentBlock As Boolean
        Dim nCurrLine As Integer
        Dim nStartBlockLine As Integer
        Dim sXMLComment As String = ""

        If celX Is Nothing Then
            Return ""
        End If

        Try
            eptStart = SyvoRix.CodeSMART2008_2K5.Globals.Utils.GetStartPoint(celX).CreateEditPoint
        Catch
            eptStart = Nothing
        End Try

        If eptStart Is Nothing Then
            Return ""
        End If

        nStartBlockLine = 0
        nXMLCommentBlockEnd = 0

        'setting the IsXMLCommentBlock stops the code to look for the XML comment after
        'some XML comment block is found.
        nCurrLine = eptStart.Line
        IsCommentBlock = False
        IsXMLComment = (nCurrLine > 1)

        Do While IsXMLComment
            If nCurrLine = 1 Then Exit Do
            nCurrLine = nCurrLine - 1

            ' GetLines excludes its end line, so this reads exactly the line nCurrLine.
            sLine = eptStart.GetLines(nCurrLine, nCurrLine + 1).Trim()
            'This line is a XML Comment
            If IsInXMLComment(sLine) Then
                'If we were not looking for a comment block, then: 
                'we found an XMLComment block, therefore set IsCommentBlock       
                If IsCommentBlock = False Then
                    ' The first doc line found is the one nearest the element, so it is both the
                    ' end and the start of the block. Each further doc line above moves the start
                    ' up one.
                    IsCommentBlock = True
                    'The end of the CommentBlock has been found  
                    nStartBlockLine = nCurrLine
                    nXMLCommentBlockEnd = nCurrLine
                Else
                    'Continue looking for CommentBlocks (previous 'lines in module)
                    nStartBlockLine = nStartBlockLine - 1
                End If
            ElseIf IsInComment(sLine) Or sLine.Length = 0 Then
                If IsCommentBlock Then
                    'IsCommentBlock= True - we were parsing an XMLCommentBlock
                    'it's no longer an XMLCommentBlock at this time 
                    IsXMLComment = False
                End If
            Else
                IsXMLComment = False
            End If
        Loop


        If nStartBlockLine > 0 And nXMLCommentBlockEnd > 0 And nXMLCommentBlockEnd >= nStartBlockLine Then
            sXMLComment = eptStart.GetLines(nStartBlockLine, nXMLCommentBlockEnd + 1)
        Else
            sXMLComment = ""
        End If

        GetVBXMLComment = sXMLComment

    End Function

    ''' <summary>
    ''' Trims the line and treats it as a comment when it starts with a single quote or with "REM".
    ''' The match is case-sensitive.
    ''' </summary>
    Private Function IsInComment(ByVal Line As String) As Boolean
        Dim bIsInComment As Boolean = False

        Line = Line.Trim

        Try
            bIsInComment = (Line.StartsWith("'") OrElse Line.StartsWith("REM"))
        Catch
            bIsInComment = False
        End Try

        Return bIsInComment

    End Function

    ''' <summary>
    ''' Compares against the current project's prefix. The Try makes a Nothing line count as not a
    ''' doc comment.
    ''' </summary>
    Private Function IsInXMLComment(ByVal Line As String) As Boolean
        Dim bIsInXMLComment As Boolean = False

        Try
            bIsInXMLComment = Line.Trim.StartsWith(S_XMLCommentStart)
        Catch
            bIsInXMLComment = False
        End Try

        Return (bIsInXMLComment)
    End Function

    ''' <summary>
    ''' Extracts the text of the param tag for one parameter, accepting double or single quotes
    ''' around the name. For example, "''' &lt;param name="count"&gt;Number of items&lt;/param&gt;"
    ''' gives "Number of items". Para tags are removed, and line breaks inside become
    ''' "&lt;br&gt;&lt;br&gt;". An empty string is returned when there is no comment or no matching
    ''' tag.
    ''' </summary>
    Private Function GetParamDescription(ByVal XMLComment As String, ByVal ParamName As String) As String
        Dim nStart As Integer, nEnd As Integer
        Dim sReturn As String = ""

        If XMLComment Is Nothing OrElse XMLComment.Length = 0 Then Return ""

        sReturn = XMLComment.Replace(S_XMLCommentStart, "").Trim

        nStart = sReturn.IndexOf("<param name=""" & ParamName & """")
        If nStart = -1 Then
            nStart = sReturn.IndexOf("<param name='" & ParamName & "'")
        End If

        If nStart > -1 Then
            nEnd = sReturn.IndexOf("</param>", nStart)
            If nEnd > nStart Then
                ' Moves from the tag's start to its closing '>', so the content begins right after
                ' the name attribute.
                nStart = sReturn.IndexOf(">", nStart)
                If nStart < nEnd Then
                    sReturn = sReturn.Substring(nStart + 1, (nEnd - nStart - 1)).Trim
                    sReturn = sReturn.Replace("<para>", "")
                    sReturn = sReturn.Replace("</para>", "")
                    sReturn = sReturn.Trim

                    sReturn = sReturn.Replace(vbCrLf, "<br><br>")
                    Return sReturn
                End If
            End If
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Parsed summary, remarks and returns, already converted to HTML line breaks and ready to
    ''' insert into a page.
    ''' </summary>
    Private Structure EXMLCommentsBlock

        Public Summary As String
        Public Remarks As String
        Public Returns As String

    End Structure

    ''' <summary>
    ''' Clears the output, then fills each field from the first matching tag pair, with the prefix
    ''' removed and each non-empty line trimmed. Summary and remarks get "&lt;br&gt;" after every
    ''' line. For example, the lines "Adds two" and "numbers." become "Adds two&lt;br&gt;" CrLf
    ''' "numbers.&lt;br&gt;". Returns joins its lines with a break placed only between them.
    ''' </summary>
    Private Sub ParseXMLCommentBlock(ByVal XMLComment As String, ByRef XMLOutput As EXMLCommentsBlock)
        Dim i As Integer, nStartTagIndex As Integer, nEndTagIndex As Integer
        Dim sTemp As String = ""
        Dim sTmpTag As String = ""
        Dim sArr() As String

        XMLOutput.Summary = ""
        XMLOutput.Remarks = ""
        XMLOutput.Returns = ""

        If XMLComment Is Nothing OrElse _
            XMLComment.Length = 0 Then
            Return
        End If

        nStartTagIndex = XMLComment.IndexOf("<summary>")
        nEndTagIndex = XMLComment.IndexOf("</summary>")

        If nStartTagIndex > -1 AndAlso nEndTagIndex > -1 Then
            ' 9 is the length of "<summary>". "<remarks>" and "<returns>" are also 9 characters,
            ' which is why the same offset appears below. Only the first opening and first closing
            ' tag are used, and the closing tag is expected after the opening one.
            sTmpTag = XMLComment.Substring(nStartTagIndex + 9, nEndTagIndex - nStartTagIndex - 9)
            sTmpTag = sTmpTag.Replace(S_XMLCommentStart, "")
            ' The split uses both CR and LF as separators. A CrLf pair therefore yields an empty
            ' piece, which the length check below drops.
            sArr = sTmpTag.Split(vbCrLf.ToCharArray)
            For i = 0 To sArr.Length - 1
                sTemp = sArr(i).Trim()

                If sTemp.Length > 0 Then
                    XMLOutput.Summary = XMLOutput.Summary & sTemp & "<br>" & vbCrLf
                End If
            Next
            ' Trim removes only the final CrLf, so the last "<br>" remains.
            XMLOutput.Summary = XMLOutput.Summary.Trim()
        End If

        nStartTagIndex = XMLComment.IndexOf("<remarks>")
        nEndTagIndex = XMLComment.IndexOf("</remarks>")
        sTemp = ""

        If nStartTagIndex > -1 AndAlso nEndTagIndex > -1 Then
            sTmpTag = XMLComment.Substring(nStartTagIndex + 9, nEndTagIndex - nStartTagIndex - 9)
            sTmpTag = sTmpTag.Replace(S_XMLCommentStart, "")
            sArr = sTmpTag.Split(vbCrLf.ToCharArray)
            For i = 0 To sArr.Length - 1
                sTemp = sArr(i).Trim

                If sTemp.Length > 0 Then
                    XMLOutput.Remarks = XMLOutput.Remarks & sTemp & "<br>" & vbCrLf
                End If
            Next
            XMLOutput.Remarks = XMLOutput.Remarks.Trim()
        End If

        nStartTagIndex = XMLComment.IndexOf("<returns>")
        nEndTagIndex = XMLComment.IndexOf("</returns>")
        sTemp = ""

        If nStartTagIndex > -1 AndAlso nEndTagIndex > -1 Then
            sTmpTag = XMLComment.Substring(nStartTagIndex + 9, nEndTagIndex - nStartTagIndex - 9)
            sTmpTag = sTmpTag.Replace(S_XMLCommentStart, "")
            sArr = sTmpTag.Split(vbCrLf.ToCharArray)
            For i = 0 To sArr.Length - 1
                sTemp = sArr(i).Trim
                If sTemp.Length > 0 Then
                    ' The separator goes only between lines, so a single-line return value has no
                    ' break.
                    XMLOutput.Returns = XMLOutput.Returns & IIf(XMLOutput.Returns.Length > 0, "<br>" & vbCrLf, "") & sTemp
                End If
            Next
            XMLOutput.Returns = XMLOutput.Returns.Trim()
        End If
    End Sub

#End Region

#Region " Control Event Handler Methods "

    ''' <summary>
    ''' Opens a folder picker that starts at the current text and accepts only file-system folders.
    ''' An empty selection leaves the text unchanged, and errors are reported instead of thrown.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim oBrowse As CyvaTor.CBrowseForFolderExClass
        Dim sReturnPath As String = ""
        Dim exc As System.Exception

        Try
            oBrowse = New CyvaTor.CBrowseForFolderExClass

            With oBrowse
                .DialogTitle = "Select the report's destination folder"
                .Flags = CyvaTor.EBrowseForFolderFlags.eBrowseForFolderFlag_ReturnOnlyFSDirs _
                    Or CyvaTor.EBrowseForFolderFlags.eBrowseForFolderFlag_UseNewUI
                .HWndOwner = Handle.ToInt32()
                .InitialPath = SaveTextBox.Text
                If .Browse() Then
                    sReturnPath = .SelectedPath
                    If Not (sReturnPath Is Nothing) AndAlso sReturnPath.Length > 0 Then
                        SaveTextBox.Text = sReturnPath
                    End If
                End If
            End With
        Catch exc
            SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while changing the report's destination folder.", exc)
        End Try

        oBrowse = Nothing

    End Sub

    Private Sub SaveTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveTextBox.TextChanged
        ' OK stays disabled while the path is blank or whitespace.
        btnOK.Enabled = (SaveTextBox.Text.Trim.Length > 0)
    End Sub

#End Region

#Region " Controls' Hint Messages "

    ''' <summary>
    ''' Focus changes show the hint immediately. Mouse movement goes through the delayed timer
    ''' instead.
    ''' </summary>
    Private Sub BuildRadioButtons_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles BuildSolutionRadioButton.Enter, BuildProjectRadioButton.Enter
        lblHint.Text = sHintBuildRadioButtons
    End Sub

    Private Sub ProjectsListBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProjectsListBox.Enter
        lblHint.Text = sHintProjectsListBox
    End Sub

    Private Sub SaveTextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveTextBox.Enter
        lblHint.Text = sHintSaveTextBox
    End Sub

    Private Sub btnBrowse_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Enter
        lblHint.Text = sHintbtnBrowse
    End Sub

    Private Sub btnOK_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Enter
        lblHint.Text = sHintbtnOK
    End Sub

    Private Sub btnCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Enter
        lblHint.Text = sHintbtnCancel
    End Sub

    ''' <summary>
    ''' Errors are ignored. The base call raises Load, which restores the position, before the hint
    ''' strings are set. Passing -1, -1 skips the pointer-position check.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next
        MyBase.OnLoad(e)

        SetHintVariables()
        ClearDescription(-1, -1)

    End Sub

    Private Sub SetHintVariables()
        sHintBuildRadioButtons = "Use these options to specify whether web pages generating should be made for the entire solution or only for certain projects."
        sHintProjectsListBox = "Select the projects for which you want to build descriptive web pages."
        sHintSaveTextBox = "Enter here the path where the web page files will be saved."
        sHintbtnBrowse = "Click to browse for a folder where the web page files should be saved."
        sHintbtnOK = "Click to close this dialog and start the web pages build operation."
        sHintbtnCancel = "Click to cancel changes and close this dialog (no build will be done)."
    End Sub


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
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Ignores moves that report the same coordinates as the last one. When the requested hint
    ''' changes, the 500 ms timer restarts, so moving from btnOK to btnCancel shows the Cancel hint
    ''' half a second later. An empty hint ends in the default prompt. Because SynchronizingObject
    ''' is the form, Elapsed runs on the UI thread and can set lblHint.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        If Not ShowDescription(X, Y) Then
            Exit Sub
        End If

        If sHint <> sDelayedHint Then
            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.SynchronizingObject = Me

                oTmrDelayedHint.Interval = 500.0R
            End If

            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The timer is stopped so it fires once per request. An empty pending hint shows the general
    ''' prompt.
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
    ''' Returns True for the (-1, -1) sentinel without recording it. Otherwise it returns False when
    ''' the coordinates equal the last ones seen. The coordinates are relative to each control, so
    ''' the same X and Y on two different controls count as no movement.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static nLastX As Integer
        Static nLastY As Integer

        If X = -1 And Y = -1 Then
            Return True
        Else
            If nLastX = X And nLastY = Y Then
                Return False
            Else
                nLastX = X
                nLastY = Y
                Return True
            End If
        End If
    End Function


#End Region


    ''' <summary>
    ''' Runs from the base OnLoad call, before the hint strings are set. FormRestore needs the
    ''' settings and DTE passed to the constructor.
    ''' </summary>
    Private Sub BuildWebComments_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        m_oFormRestore = New SyvoRix.CodeSMART2008_2K5.Globals.FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)
    End Sub

    ''' <summary>
    ''' Moving over the form itself requests an empty hint, which the timer turns into the default
    ''' prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub
End Class

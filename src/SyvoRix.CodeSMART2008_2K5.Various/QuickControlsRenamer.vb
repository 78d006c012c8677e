' Runs a dialog that renames controls on the active Windows Forms designer from their Text
' property, then rewrites the old names in the form's code. RenameControls is the entry point: it
' finds the designer host and active document, shows the dialog modally, and acts only if Rename
' closed it. RenameControlsHelper renames each matching component inside one designer transaction
' and records each success as an "old:new" entry in m_colControlNames. RenameInCode then walks
' that list and replaces whole-word matches inside the form class. Dialog options persist under
' one per-user settings key, and hover and focus hints appear in lblHint.
Imports CyvaTor
Imports BelveTor
Imports EnvDTE
Imports System.ComponentModel
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility
Imports SyvoRix.CodeSMART2008_2K5.Various.SubsystemDesigner
Imports SyvoRix.CodeSMART2008_2K5.Standards
Imports DAO
Imports System.ComponentModel.Design.Serialization
Imports System.ComponentModel.Design
Imports System.Timers

Public Class QuickControlsRenamer


    ''' <summary>
    ''' Settings subkey under which every dialog option is read by LoadDialogSettings and written by
    ''' SaveDialogSettings.
    ''' </summary>
    Private Const S_REG_QUICK_CTL_REN_KEY As String = "Designer Tools\Bulk Controls Renamer"

    Private Const S_NO_CONTROLS As String = "The current designer doesn't contain any controls - cannot use this tool."

    Private m_dteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    Private m_oDbServer As DbServer
    Private m_oWorkspace As Workspace
    Private m_oFormRestore As FormRestore

    ''' <summary>
    ''' Set by RenameControls and then read by RenameControlsHelper, RenameAControl and
    ''' GetDesignerValidName, so those helpers must not run before it.
    ''' </summary>
    Private m_oDesignerHost As IDesignerHost
    ''' <summary>
    ''' File type of the active document, passed to NameBuilder so it can pick the standard control
    ''' name.
    ''' </summary>
    Private m_iFileType As EFileType
    Private m_oSupport As CSuppGlobal
    ''' <summary>
    ''' Set to True only by btnRename_Click; RenameControls clears it before ShowDialog, so closing
    ''' any other way does nothing.
    ''' </summary>
    Private m_bOK As Boolean
    Private m_wndActiveWindow As EnvDTE.Window
    ''' <summary>
    ''' Any value above zero makes Rename show a usage-limit warning before it proceeds.
    ''' </summary>
    Private m_iTimes As Integer
    ''' <summary>
    ''' Holds "old:new" pairs for the controls renamed in the current run; it exists only between
    ''' RenameControlsHelper and the end of RenameControls.
    ''' </summary>
    Private m_colControlNames As Collection


    ''' <summary>
    ''' Stores the IDE, settings and database objects that are later passed on to NameBuilder and
    ''' StandardsManager. The window argument is the designer window to work on.
    ''' </summary>
    Public Sub New(ByVal DteObject As EnvDTE.DTE, _
                  ByVal AddinObject As EnvDTE.AddIn, _
                  ByVal AppSettingsObject_HKCU As CAppSettings, _
                  ByVal AppSettingsObject_HKLM As CAppSettings, _
                  ByVal DbServerObject As DbServer, _
                  ByVal WorkspaceObject As Workspace, _
                  ByVal WindowObject As EnvDTE.Window, _
                  ByVal iTimes As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_iTimes = iTimes
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDbServer = DbServerObject
        m_oWorkspace = WorkspaceObject
        m_wndActiveWindow = WindowObject
        m_oSupport = New CSuppGlobal
        m_oSupport.InitHtmlHelp()

        ' Fills the type list and restores the saved options before the form is shown.
        LoadDialogSettings()
    End Sub

    ''' <summary>
    ''' Public entry point. It returns silently when no designer host or active document is
    ''' available, because lookup errors are swallowed. It warns when the designer holds nothing but
    ''' its root component. Renaming runs only after the user confirms with Rename.
    ''' </summary>
    Public Sub RenameControls()
        Dim docX As EnvDTE.Document = Nothing

        Try
            ' Any exception here leaves the host or the document as Nothing, and the two checks
            ' below then end the call.
            m_oDesignerHost = DesignerHelper.GetDesignerHost(m_wndActiveWindow)
            docX = m_dteMain.ActiveDocument
        Catch
        End Try

        If m_oDesignerHost Is Nothing Then Return
        If docX Is Nothing Then Return

        ' The container count includes the root form itself, so a count of 1 means there are no
        ' child controls to rename.
        If m_oDesignerHost.Container.Components.Count <= 1 Then
            MsgBox(S_NO_CONTROLS, MsgBoxStyle.Exclamation, "CodeSMART")
            Return
        End If

        ' The file type is worked out before the dialog opens, because RenameAControl needs it
        ' during renaming.
        Dim oDTESupport As New CDTESupport
        m_iFileType = oDTESupport.FileType(docX)
        oDTESupport = Nothing

        m_bOK = False
        ' Modal, so the code below waits until the dialog closes.
        ShowDialog()

        If Not m_bOK Then Return

        Try
            m_dteMain.StatusBar.Text = "Renaming controls..."

            ' A fresh list for each run; RenameAControl fills it and RenameInCode reads it, so the
            ' designer renames must come first.
            m_colControlNames = New Collection
            RenameControlsHelper()
            ' The root component's site name is used as the class name to look for in the code
            ' model.
            RenameInCode(docX, m_oDesignerHost.RootComponent.Site.Name)
        Catch
        Finally
            ' Runs even when renaming fails. Errors inside this block are swallowed, so the status
            ' bar always goes back to Ready.
            m_colControlNames = Nothing
            m_dteMain.StatusBar.Text = "Ready"
        End Try
    End Sub

    ''' <summary>
    ''' For each recorded rename, it searches from the form class start point to the class end
    ''' point. Each whole-word match inside the form class is replaced. A match in another class is
    ''' replaced unless that class declares a variable with the old name. All errors are swallowed.
    ''' </summary>
    Private Sub RenameInCode(ByVal docX As EnvDTE.Document, ByVal FormClassName As String)
        Dim bFound As Boolean
        Dim bRename As Boolean
        Dim cls As CodeClass = Nothing
        Dim oStartPoint As EditPoint
        Dim oEndPoint As EditPoint
        Dim ClassDefBeginEdPt As EditPoint
        Dim ClassDefEndEdPt As EditPoint

        Try
            Dim clsForm As CodeClass
            Dim iCtr, iCount As Integer
            Const S As String = ":"
            Dim sPartsX() As String
            Dim sOldName, sNewName As String
            Dim ceX As CodeElement

            ' Lets pending UI messages run after the designer renames, before the code model is
            ' read.
            System.Windows.Forms.Application.DoEvents()

            ' Returns Nothing when the document has no code model or no class with that name, and
            ' the method then stops without touching code.
            clsForm = GetFormClass(docX, FormClassName)

            If clsForm Is Nothing Then Return

            ' The two fixed copies below keep the class bounds, while oStartPoint and oEndPoint
            ' move during searching and are reset from them.
            oStartPoint = Globals.Utils.GetStartPoint(clsForm)

            oEndPoint = clsForm.EndPoint.CreateEditPoint
            ClassDefBeginEdPt = oStartPoint.CreateEditPoint
            ClassDefEndEdPt = oEndPoint.CreateEditPoint

            iCount = m_colControlNames.Count

            ' Nothing was renamed in the designer, so there is nothing to replace in code.
            If iCount <= 0 Then Return

            For iCtr = 1 To iCount

                ' Each rename starts with a fresh search range covering the whole class.
                oStartPoint.MoveToLineAndOffset(ClassDefBeginEdPt.Line, ClassDefBeginEdPt.LineCharOffset)
                oEndPoint.MoveToLineAndOffset(ClassDefEndEdPt.Line, ClassDefEndEdPt.LineCharOffset)

                ' Splits the "old:new" pair on its colon. For example, "Button1:btnSave_Changes"
                ' gives old "Button1" and new "btnSave_Changes". Identifiers contain no colon, so
                ' there are always exactly two parts.
                sPartsX = m_colControlNames.Item(iCtr).ToString.Split(CType(S, Char))
                sOldName = sPartsX.GetValue(0).ToString
                sNewName = sPartsX.GetValue(1).ToString

                bFound = False

                ' bFound becomes True only when no further match exists, so it acts as the loop's
                ' done flag.
                While bFound = False

                    ' When a match is found, the start point moves to its first character and
                    ' oEndPoint is set to its end, limited to the range that ends at oEndPoint.
                    If oStartPoint.FindPattern(sOldName, vsFindOptions.vsFindOptionsMatchWholeWord, oEndPoint) = False Then
                        bFound = True
                        Exit While
                    End If

                    'We've found a matching name inside our class, however,
                    'it may simply be in a class that comes after even after the
                    'line where the form class definiton ends in the code file.
                    If (oEndPoint.Line >= ClassDefEndEdPt.Line) Then
                        ' A match ending on or past the class's last line is treated as outside
                        ' the form class, so this name's search stops.
                        Exit While
                    End If

                    ' Defaults to no replacement; the checks below must opt in.
                    bRename = False
                    Try
                        'Using the supplied editPoint, search upwards for the containing class of that  EditPoint.
                        cls = Nothing
                        ' Finds the class that encloses the match. If there is none, it throws,
                        ' which is swallowed and leaves cls as Nothing.
                        cls = CType(oStartPoint.CodeElement(vsCMElement.vsCMElementClass), CodeClass)
                    Catch
                    End Try

                    ' Compared by reference, so only the exact CodeClass returned by GetFormClass
                    ' counts as the form class.
                    If cls Is Nothing Then
                        'Unable to find a containing class for the EditPoint.
                    ElseIf clsForm Is cls Then
                        'Name was found in the right class.
                        bRename = True
                    Else
                        'Match was found, but it was in the wrong class.
                        'Now check the CodeElements within the form class for a member name that matches.
                        bRename = True
                        ' Scans the members of the class holding the match; a field there with the
                        ' old name means the match refers to that field, so it is left alone.
                        For Each ceX In cls.Members
                            If ceX.Kind = vsCMElement.vsCMElementVariable And ceX.Name = sOldName Then
                                'An item with the same name as the found item exists in the form class.
                                bRename = False
                                Exit For
                            End If
                        Next
                    End If '-- (cls Is Nothing)

                    ' ReplacePattern is limited to the span from the match start to its end, so
                    ' only this one occurrence changes.
                    If bRename = True Then
                        'Replace the old name with the new name in this code pane window.
                        oStartPoint.ReplacePattern(oEndPoint, sOldName, sNewName, vsFindOptions.vsFindOptionsMatchWholeWord)
                    End If

                    'Set the start pointer to the end of the last find or replace.
                    oStartPoint.MoveToLineAndOffset(oEndPoint.Line, oEndPoint.LineCharOffset)
                    'Set the end pointer back to the end pointer of the class for the next find/replace.
                    oEndPoint.MoveToLineAndOffset(ClassDefEndEdPt.Line, ClassDefEndEdPt.LineCharOffset)


                End While

                'set the start pointer back to the beginning of the form class definiton.
                oStartPoint.MoveToLineAndOffset(ClassDefBeginEdPt.Line, ClassDefBeginEdPt.LineCharOffset)

                ' Resets the end point for the next rename; a new one is made if it has been
                ' released.
                If oEndPoint Is Nothing Then
                    oEndPoint = ClassDefEndEdPt.CreateEditPoint
                Else
                    oEndPoint.MoveToLineAndOffset(ClassDefEndEdPt.Line, ClassDefEndEdPt.LineCharOffset)
                End If

            Next

        Catch excError As Exception

        Finally
            ' Releases the edit points on every exit path.
            oStartPoint = Nothing
            oEndPoint = Nothing
            ClassDefBeginEdPt = Nothing
            ClassDefEndEdPt = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' Searches the document's code model for a class with the given name; any failure returns
    ''' Nothing.
    ''' </summary>
    Private Function GetFormClass(ByVal docX As EnvDTE.Document, ByVal FormClassName As String) As EnvDTE.CodeClass
        Try
            Return GetFormClassHelper(docX.ProjectItem.FileCodeModel.CodeElements, FormClassName)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Depth-first search through the elements, going into namespaces and returning the first class
    ''' whose name matches exactly; nested classes are not searched.
    ''' </summary>
    Private Function GetFormClassHelper(ByVal ceXs As EnvDTE.CodeElements, ByVal FormClassName As String) As EnvDTE.CodeClass
        Dim ceX As EnvDTE.CodeElement
        Dim clsForm As EnvDTE.CodeClass = Nothing

        For Each ceX In ceXs

            If ceX.Kind = EnvDTE.vsCMElement.vsCMElementNamespace Then
                clsForm = GetFormClassHelper(CType(ceX, EnvDTE.CodeNamespace).Members, FormClassName)
                If clsForm IsNot Nothing Then Exit For
            ElseIf ceX.Kind = EnvDTE.vsCMElement.vsCMElementClass And ceX.Name = FormClassName Then
                clsForm = CType(ceX, EnvDTE.CodeClass)
                Exit For
            Else
                'Do nothing
            End If

        Next

        Return clsForm

    End Function

    ''' <summary>
    ''' Saves the options even when renaming is then refused, so choices survive a failed attempt.
    ''' </summary>
    Private Sub btnRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRename.Click

        SaveDialogSettings()

        ' Stops when the active document cannot be made editable; m_bOK stays False, so
        ' RenameControls does nothing.
        If IdeSupport.InsureDocumentIsModifiable(m_dteMain, m_dteMain.ActiveDocument) = False Then
            MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "CodeSMART")
            Exit Sub
        End If

        Dim oSupp As New CSuppGlobal
        ' Only a warning; the rename still goes ahead.
        If m_iTimes > 0 Then
            oSupp.ShowWarning("This feature is available two times per session in the evaluation version.")
        End If

        ' Signals RenameControls to continue once the modal dialog returns.
        m_bOK = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            m_oSupport.htmlhelp.ShowTopic("htm\DesignerTools_BulkControlRenamer.htm")
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the naming standards manager and sets a per-user flag for the time it is open. The
    ''' flag is set to 1 before the manager opens and reset to 0 in Finally, so it never stays set
    ''' after an error.
    ''' </summary>
    Private Sub btnStandards_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStandards.Click
        Try
            Try ' give Naming Standards a hint (to show the designer options section by default)
                m_oAppSettings_HKCU.SaveSetting("Code Builders\Naming Standards", "ShowDesignerSection", 1)
            Catch
            End Try

            ' run Naming Standards manager to setup Element standards
            Dim SyvorixStandards As New StandardsManager(Me.m_dteMain, Me.m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_oWorkspace)
            ' Blocks until the manager closes, so the Finally reset happens after the user is
            ' done.
            SyvorixStandards.ShowManager()
        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while showing the Naming Standards Manager window.", ex)
        Finally
            Try ' clear the Naming Standards hint
                m_oAppSettings_HKCU.SaveSetting("Code Builders\Naming Standards", "ShowDesignerSection", 0)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Rename stays disabled unless at least one of the five options is checked.
    ''' </summary>
    Private Sub CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                                        Handles CheckBox1.CheckedChanged, _
                                                                CheckBox2.CheckedChanged, _
                                                                CheckBox3.CheckedChanged, _
                                                                CheckBox4.CheckedChanged, _
                                                                CheckBox5.CheckedChanged

        btnRename.Enabled = CheckBox1.Checked _
                            OrElse CheckBox2.Checked _
                            OrElse CheckBox3.Checked _
                            OrElse CheckBox4.Checked _
                            OrElse CheckBox5.Checked

        ' The word count box is usable only while the first-words option is on; the cast is
        ' guarded in case a sender is not a CheckBox.
        Try ' enable txtWords only if WordsCount checkbox is checked
            Dim curCheckbox As CheckBox = CType(sender, CheckBox)
            If curCheckbox.Name.Equals("CheckBox4") Then
                txtWords.Enabled = CheckBox4.Checked
            End If

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Fills the control type list and restores options from per-user settings; a missing option
    ''' defaults to 1, which means checked.
    ''' </summary>
    Private Sub LoadDialogSettings()
        Dim iWordsCount As Integer

        ' List1 is filled with six WinForms types, all checked. Only components whose class name
        ' matches a checked entry are renamed.
        With List1.Items
            .Clear()
            .Add("System.Windows.Forms.Button", True)
            .Add("System.Windows.Forms.CheckBox", True)
            .Add("System.Windows.Forms.GroupBox", True)
            .Add("System.Windows.Forms.Label", True)
            .Add("System.Windows.Forms.LinkLabel", True)
            .Add("System.Windows.Forms.RadioButton", True)
        End With

        List1.SelectedIndex = 0

        With m_oAppSettings_HKCU

            CheckBox1.Checked = CType(.GetSetting(S_REG_QUICK_CTL_REN_KEY, _
                                  "ConvertSpacesToUnderscore", 1), Boolean)

            CheckBox2.Checked = CType(.GetSetting(S_REG_QUICK_CTL_REN_KEY, _
                                  "ConvertDotsToUnderscore", 1), Boolean)

            CheckBox3.Checked = CType(.GetSetting(S_REG_QUICK_CTL_REN_KEY, _
                                  "ConvertCommasToUnderscore", 1), Boolean)

            CheckBox4.Checked = CType(.GetSetting(S_REG_QUICK_CTL_REN_KEY, _
                                  "UseOnlyFirstWords", 1), Boolean)

            CheckBox5.Checked = CType(.GetSetting(S_REG_QUICK_CTL_REN_KEY, _
                                  "TitleCase", 1), Boolean)

            ' The saved word count is taken only if it is between 1 and 10; anything else, such as
            ' 0 or 25, becomes 2.
            iWordsCount = CType(.GetSetting(S_REG_QUICK_CTL_REN_KEY, _
                                  "WordsCount", 2), Integer)

            If iWordsCount < 1 OrElse iWordsCount > 10 Then
                iWordsCount = 2
            End If

            txtWords.Text = iWordsCount.ToString
            txtWords.Enabled = CheckBox4.Checked

        End With


    End Sub

    ''' <summary>
    ''' Writes every option as 1 or 0, plus the word count, under the same key that
    ''' LoadDialogSettings reads.
    ''' </summary>
    Private Sub SaveDialogSettings()

        Dim iWordsCount As Integer = 0

        ' A non-numeric word count makes the cast fail; execution resumes with iWordsCount still
        ' 0, which is then reset to 2.
        On Error Resume Next
        iWordsCount = CType(txtWords.Text.Trim, Integer)

        ' Same 1 to 10 range as on load, so "15" is saved as 2.
        If iWordsCount < 1 OrElse iWordsCount > 10 Then
            iWordsCount = 2
        End If

        With m_oAppSettings_HKCU

            .SaveSetting(S_REG_QUICK_CTL_REN_KEY, _
                         "ConvertSpacesToUnderscore", _
                         IIf(CheckBox1.Checked, 1, 0))

            .SaveSetting(S_REG_QUICK_CTL_REN_KEY, _
                         "ConvertDotsToUnderscore", _
                         IIf(CheckBox2.Checked, 1, 0))

            .SaveSetting(S_REG_QUICK_CTL_REN_KEY, _
                         "ConvertCommasToUnderscore", _
                         IIf(CheckBox3.Checked, 1, 0))

            .SaveSetting(S_REG_QUICK_CTL_REN_KEY, _
                         "UseOnlyFirstWords", _
                         IIf(CheckBox4.Checked, 1, 0))

            .SaveSetting(S_REG_QUICK_CTL_REN_KEY, _
                         "WordsCount", _
                         iWordsCount)

            .SaveSetting(S_REG_QUICK_CTL_REN_KEY, _
                         "TitleCase", _
                         IIf(CheckBox5.Checked, 1, 0))

        End With

    End Sub

    ''' <summary>
    ''' Renames every checked-type component inside one designer transaction, so the whole bulk
    ''' rename can be undone as a single step.
    ''' </summary>
    Private Sub RenameControlsHelper()
        Dim transactX As DesignerTransaction = Nothing

        Try
            Dim IComponentX As IComponent
            Dim iCtr, iCount As Integer

            ' The transaction is committed in Finally even if renaming stops partway, keeping any
            ' renames already made.
            transactX = m_oDesignerHost.CreateTransaction("Rename Controls in Bulk")
            Try
                iCount = m_oDesignerHost.Container.Components.Count

                ' Visits container positions 1 through Count-1; the root component is skipped by
                ' identity wherever it appears.
                For iCtr = 1 To iCount - 1
                    IComponentX = m_oDesignerHost.Container.Components.Item(iCtr)

                    ' The form itself is never renamed.
                    If m_oDesignerHost.RootComponent Is IComponentX Then
                        'Skip
                    ElseIf IsControlInList(IComponentX) = True Then
                        RenameAControl(IComponentX)
                    End If

                Next
            Catch
            End Try

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while renaming the controls in bulk.", ex)
        Finally
            ' Commits only a transaction that was created and is still open.
            If transactX Is Nothing = False Then
                If transactX.Committed = False Then transactX.Commit()
                transactX = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds a name from the control's Text, applies naming standards, makes it valid for the
    ''' designer, and renames through the site or, failing that, the Name property. A successful
    ''' rename is recorded for RenameInCode.
    ''' </summary>
    Private Sub RenameAControl(ByVal CtlX As IComponent)
        Dim bok As Boolean
        Dim sText As String = ""
        Dim sNewName As String = ""
        Dim sOldName As String = ""
        Dim oDesignerHelper As DesignerHelper
        Dim ISiteX As ISite

        If CtlX Is Nothing Then
            Return
        End If

        Try
            oDesignerHelper = New DesignerHelper
            sText = oDesignerHelper.GetPropertyValue(CtlX, "Text")
            sOldName = oDesignerHelper.GetPropertyValue(CtlX, "Name")
            ' Empty Text, or Text with no letters, digits or underscores, gives an empty name, and
            ' the control is left unchanged.
            sNewName = MakeCtlName(sText).Trim()

            If sNewName.Length > 0 Then
                ' NameBuilder turns the base name into the standard name for this control type and
                ' file type.
                Dim oNameBuilder As New NameBuilder(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_oDbServer, m_oWorkspace)
                sNewName = oNameBuilder.GetStdControlName(sNewName, TypeDescriptor.GetClassName(CtlX), m_iFileType).Trim
                oNameBuilder = Nothing
            End If

            If sNewName.Trim.Length > 0 Then
                If sNewName.Equals(sOldName) = False Then
                    ' A name that differs only in case skips validation. Checking it could report
                    ' a clash with the control's own current name.
                    If sNewName.ToLower.Equals(sOldName.ToLower) = False Then
                        sNewName = GetDesignerValidName(sNewName).Trim
                    End If
                End If
            End If

            'The "Name" property in the designer is case in-sensitive.
            If sNewName.Trim.Length > 0 Then
                If sNewName.Equals(sOldName) = False Then
                    Try
                        ' Renaming through the site is tried first. It counts as success only if
                        ' the site then reports the new name.
                        ISiteX = CtlX.Site
                        If ISiteX Is Nothing = False Then
                            Try
                                'Try renaming it with the ISite
                                ISiteX.Name = sNewName
                                bok = ISiteX.Name.Equals(sNewName)
                            Catch

                            End Try
                        End If

                        'Try renaming it with the designer.
                        If bok = False Then bok = oDesignerHelper.SetPropertyValue(CtlX, "Name", sNewName, True)
                        ' Only confirmed renames are recorded, in the "old:new" form that
                        ' RenameInCode splits on the colon.
                        If bok = True Then
                            m_colControlNames.Add(sOldName & ":" & sNewName)
                        End If
                    Catch ex As Exception
                        Globals.Utils.ExceptionMessage("Exception while setting the '" & sOldName & "' control name", ex)
                    End Try
                Else
                    'The property name isn't changing - nothing to rename
                End If
            Else
                'Do nothing
            End If

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Compares the component's class name with each checked list entry, ignoring case. If the
    ''' class name cannot be read, the component is not renamed.
    ''' </summary>
    Private Function IsControlInList(ByVal ctlX As IComponent) As Boolean
        Dim bok As Boolean = False
        Dim sTypeName As String = ""
        Dim sListName As String = ""

        Try
            sTypeName = TypeDescriptor.GetClassName(ctlX)
        Catch
        End Try

        For Each sListName In List1.CheckedItems
            If sListName.ToLower.Equals(sTypeName.ToLower) Then
                bok = True
                Exit For
            End If

        Next

        Return bok
    End Function

    ''' <summary>
    ''' Builds a base name from Text. Letters, digits and underscores are kept. Space, dot and comma
    ''' separators become single underscores when their option is on. Every other character is
    ''' dropped. For example, "&amp;Save changes, now" with all options on and 2 words gives
    ''' "Save_Changes".
    ''' </summary>
    Private Function MakeCtlName(ByVal sText As String) As String
        Dim bDone As Boolean
        Dim bFirstChar As Boolean
        Dim iCode As Integer
        Dim iCtr, iMaxWords, iWordCount As Integer
        Dim sOutChar As String
        Dim sChar As String = ""
        Dim sLastChar As String
        Dim sChars As String = ""

        sLastChar = ""
        sOutChar = ""

        If sText.Trim.Length = 0 Then Return ""

        sChars = ""
        iWordCount = 0
        ' With the first-words option on, the word limit comes from txtWords. Non-numeric text
        ' keeps 2, and so does a value outside 1 to 100.
        If CheckBox4.Checked Then 'Use only the first n words

            iMaxWords = 2
            Try
                iMaxWords = CType(txtWords.Text, Integer)
            Catch
            End Try

            If iMaxWords <= 0 Or iMaxWords > 100 Then
                iMaxWords = 2
            End If
        Else
            ' Without the option, 100 words are allowed.
            iMaxWords = 100
        End If


        bFirstChar = True
        For iCtr = 1 To sText.Length

            sChar = sText.Substring(iCtr - 1, 1)
            iCode = Asc(sChar)
            sOutChar = ""

            ' ASCII codes 48-57, 65-90 and 97-122 are digits, capitals and lowercase letters;
            ' these plus underscore make up the name.
            If (iCode >= 48 And iCode <= 57) Or _
               (iCode >= 65 And iCode <= 90) Or _
               (iCode >= 97 And iCode <= 122) Or _
                sChar.Equals("_") Then

                ' The first kept character after a space, dot, comma or the start of Text begins a
                ' new word. Other dropped characters, such as "-", do not start a word, so
                ' "Save-As" gives "SaveAs".
                If bFirstChar = True Then
                    iWordCount = iWordCount + 1
                    ' When the limit is exceeded, building stops before this word is added.
                    ' Trailing separator underscores are removed by the TrimEnd below.
                    If iWordCount > iMaxWords Then
                        bDone = True
                        Exit For
                    End If

                    ' Title case only uppercases the first character of each word; the rest keep
                    ' their original case.
                    If CheckBox5.Checked = True Then
                        sOutChar = sChar.ToUpper
                    Else
                        sOutChar = sChar
                    End If
                    bFirstChar = False
                Else
                    'Continue the word
                    sOutChar = sChar
                End If


            ElseIf sChar.Equals(" ") Then
                'Space
                If CheckBox1.Checked = True And sLastChar.Equals("_") = False Then sOutChar = "_"
                ' A space ends the word whether or not it was turned into an underscore, so the
                ' word count still advances.
                bFirstChar = True
            ElseIf sChar.Equals(".") Then
                'Dot
                If CheckBox2.Checked = True And sLastChar.Equals("_") = False Then sOutChar = "_"
                bFirstChar = True
            ElseIf sChar.Equals(",") Then
                'Commas
                If CheckBox3.Checked = True And sLastChar.Equals("_") = False Then sOutChar = "_"
                bFirstChar = True
            ElseIf sChar.Equals("&") Or sChar.Equals("-") Then
                'Buttons and labels using hotkeys
                'Do nothing
            End If

            ' Dropped characters add an empty string here.
            sChars = sChars & sOutChar
            If bDone = True Then Exit For
            ' A suppressed underscore sets sLastChar to "", so in ", " the comma gives "_", the
            ' space gives nothing, and a third separator would add another "_".
            sLastChar = sOutChar

        Next

        ' Removes underscores left by trailing separators, such as the comma in the example above.
        Return sChars.TrimEnd(CChar("_"))

    End Function

    ''' <summary>
    ''' Returns the name unchanged if the designer's name creation service accepts it. Otherwise it
    ''' removes trailing digits and tries suffixes 1 to 100. It returns "" when all of those fail or
    ''' the service cannot be obtained.
    ''' </summary>
    Private Function GetDesignerValidName(ByVal TargetName As String) As String
        Dim sTmp As String = ""
        Dim cDigits() As Char = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c}
        Dim icount As Integer
        Dim nameCreationService As INameCreationService = Nothing

        Try
            ' Looks up the service type by its partial assembly name through the designer host.
            nameCreationService = CType(m_oDesignerHost.GetService(Type.GetType("System.ComponentModel.Design.Serialization.INameCreationService,System")), INameCreationService)
            If Not nameCreationService.IsValidName(TargetName) Then

                ' For example, a rejected "btnOK2" becomes the base "btnOK", and "btnOK1",
                ' "btnOK2" and so on are tried in that order.
                sTmp = TargetName.TrimEnd(cDigits)

                For icount = 1 To 100
                    If nameCreationService.IsValidName(sTmp & icount.ToString().Trim()) Then
                        Return sTmp & icount.ToString().Trim()
                    End If
                Next

            Else
                'Just make the new name
                Return TargetName
            End If

            nameCreationService = Nothing
        Catch
        End Try

        ' An empty result makes RenameAControl leave the control's name as it is.
        Return ""
    End Function

    ''' <summary>
    ''' MyBase.OnLoad raises Load, which restores the saved window position before the hint texts
    ''' are set up.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        On Error Resume Next

        MyBase.OnLoad(e)

        ' Fills the hint strings that the Enter and MouseMove handlers show.
        SetHintVariables()

        ClearDescription(-1, -1)

    End Sub

    ''' <summary>
    ''' Stops the hint timer before closing so Elapsed cannot fire on a closed form, then saves the
    ''' window position. Each step ignores its own errors.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        'stop hint timer
        If oTmrDelayedHint Is Nothing = False Then
            Try
                oTmrDelayedHint.Stop()
            Catch
            End Try
            oTmrDelayedHint = Nothing
        End If

        'save form's position
        Try
            ' m_oFormRestore is created in the Load handler; if Load never ran, this throws and is
            ' swallowed.
            m_oFormRestore.SavePosition(Me)
        Catch
        End Try

        m_oFormRestore = Nothing

        Try
            MyBase.OnClosing(e)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Keyboard focus shows the hint at once, while mouse hover goes through the delay below.
    ''' </summary>
    Private Sub txtWords_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWords.Enter
        lblHint.Text = sHinttxtWords
        ' Selecting all the text lets a typed number replace the old count.
        txtWords.SelectAll()
    End Sub

    Private Sub List1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.Enter
        lblHint.Text = sHintList1
    End Sub

    Private Sub CheckBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.Enter
        lblHint.Text = sHintCheckBox1
    End Sub

    Private Sub CheckBox2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.Enter
        lblHint.Text = sHintCheckBox2
    End Sub

    Private Sub CheckBox3_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.Enter
        lblHint.Text = sHintCheckBox3
    End Sub

    Private Sub CheckBox4_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox4.Enter
        lblHint.Text = sHintCheckBox4
    End Sub

    Private Sub CheckBox5_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox5.Enter
        lblHint.Text = sHintCheckBox5
    End Sub

    Private Sub btnRename_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRename.Enter
        lblHint.Text = sHintbtnRename
    End Sub

    Private Sub btnCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Enter
        lblHint.Text = sHintbtnCancel
    End Sub

    Private Sub btnHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Enter
        lblHint.Text = sHintbtnHelp
    End Sub

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

    '(the function and event below are for the delayed hint for the dialog options)
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' The hint text waiting to be shown when the timer fires; it is compared with new requests so
    ''' the timer restarts only when the hint changes.
    ''' </summary>
    Private sDelayedHint As String

    ' Delayed Hint default text
    Private sHinttxtWords As String
    Private sHintList1 As String
    Private sHintCheckBox1 As String
    Private sHintCheckBox2 As String
    Private sHintCheckBox3 As String
    Private sHintCheckBox4 As String
    Private sHintCheckBox5 As String
    Private sHintbtnRename As String
    Private sHintbtnCancel As String
    Private sHintbtnHelp As String
    Private sHintbtnStandards As String

    ''' <summary>
    ''' Sets the help text for each control; it must run before any Enter or MouseMove handler uses
    ''' these strings.
    ''' </summary>
    Private Sub SetHintVariables()
        sHinttxtWords = "Enter here the number of words from the control's 'Text' property used to generate the control's 'Name'."
        sHintList1 = "List of control types found on the active designer that can be renamed according to the defined naming standards."
        sHintCheckBox1 = "Check to convert space characters in the 'Text' property into underscores when generating the control name."
        sHintCheckBox2 = "Check to convert dot characters in the 'Text' property into underscores when generating the control name."
        sHintCheckBox3 = "Check to convert comma characters in the 'Text' property into underscores when generating the control name."
        sHintCheckBox4 = "Check to use a limited number of words from the 'Text' property when generating the control name."
        sHintCheckBox5 = "Check to make sure that every significant word in the generated name is capitalized."
        sHintbtnRename = "Click to close this dialog and start the control renaming operation."
        sHintbtnCancel = "Click to cancel changes and close this dialog."
        sHintbtnHelp = "Click to open this subsystem's online documentation."
        sHintbtnStandards = "Click to review the current naming standard options."
    End Sub

    ''' <summary>
    ''' Each hover handler passes the mouse coordinates and that control's hint to SetDelayedHint.
    ''' </summary>
    Private Sub txtWords_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtWords.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtWords)
    End Sub

    Private Sub List1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseMove
        SetDelayedHint(e.X, e.Y, sHintList1)
    End Sub

    Private Sub CheckBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckBox1.MouseMove
        SetDelayedHint(e.X, e.Y, sHintCheckBox1)
    End Sub

    Private Sub CheckBox2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckBox2.MouseMove
        SetDelayedHint(e.X, e.Y, sHintCheckBox2)
    End Sub

    Private Sub CheckBox3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckBox3.MouseMove
        SetDelayedHint(e.X, e.Y, sHintCheckBox3)
    End Sub

    Private Sub CheckBox4_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckBox4.MouseMove
        SetDelayedHint(e.X, e.Y, sHintCheckBox4)
    End Sub

    Private Sub CheckBox5_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckBox5.MouseMove
        SetDelayedHint(e.X, e.Y, sHintCheckBox5)
    End Sub

    Private Sub btnRename_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRename.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnRename)
    End Sub

    Private Sub btnCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnCancel)
    End Sub

    Private Sub btnHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnHelp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnHelp)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub

    ''' <summary>
    ''' Asks for an empty hint, which shows the default prompt once the delay runs out.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Shows a hint after 500 ms: movement to the same coordinates is ignored, and the timer
    ''' restarts only when the hint text changes. Repeated moves over one control therefore do not
    ''' keep postponing its hint.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        'Do not show the hint if it's the same control being hovered
        If ShowDescription(X, Y) = False Then
            ' Same coordinates as the previous call, so nothing is rescheduled.
            Exit Sub
        End If

        'Set up hint object if necessary
        If sHint <> sDelayedHint Then
            ' The timer is created once and reused; Stop then Start restarts the full 500 ms
            ' interval.
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                'Raise Elapsed on the dialog's UI thread.
                oTmrDelayedHint.SynchronizingObject = Me
                'Delay for 0.5 secs.
                oTmrDelayedHint.Interval = 500
            End If

            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub

    ''' <summary>
    ''' Runs on the dialog's thread because of SynchronizingObject. It fires once per request: an
    ''' empty hint shows the default prompt, any other hint shows that text.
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
    ''' Returns False only when the coordinates match the previous call. The pair (-1, -1) always
    ''' returns True without being stored.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        ' Static locals keep the last coordinates between calls on this form.
        Static iLastX As Integer
        Static iLastY As Integer

        If X = -1 And Y = -1 Then
            Return True
        End If

        ' Coordinates are relative to whichever control raised the event, so equal values from two
        ' different controls also count as the same position.
        If iLastX = X And iLastY = Y Then
            Return False
        End If

        iLastX = X
        iLastY = Y

        Return True
    End Function

    ''' <summary>
    ''' Creates the position helper that OnClosing later uses to save the window position.
    ''' </summary>
    Private Sub QuickControlsRenamer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)
    End Sub

    ''' <summary>
    ''' Moving over the form's empty area asks for the default prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

End Class

' Runs a modal dialog that renames the controls on the active form designer, deriving each new
' name from the control's Text property, and then replays the renames across the form's class
' code. RenameControls checks for a designer host and a document, shows the dialog, and acts only
' if btnRename_Click set m_bOK. RenameControlsHelper then renames each qualifying component inside
' one designer transaction and records every success as an "old:new" string in m_colControlNames.
' RenameInCode reads that list to replace whole-word occurrences in the form class. Dialog options
' persist through the HKCU settings object, and the remaining handlers drive a delayed hint label
' fed by a timer.
Public Partial Class QuickControlsRenamer

    ' Member variables and constants
    Private Const S_REG_QUICK_CTL_REN_KEY As String = "Designer Tools\Bulk Controls Renamer"
    Private Const S_NO_CONTROLS As String = "The current designer doesn't contain any controls - cannot use this tool."
    Private m_dteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    ''' <summary>
    ''' The HKCU settings object is used for this dialog's own options, its window position and the
    ''' naming standards flag; the HKLM object is only passed on to the standards classes.
    ''' </summary>
    Private m_oAppSettings_HKCU As SolvaRen.CAppSettings
    Private m_oAppSettings_HKLM As SolvaRen.CAppSettings
    Private m_oDbServer As Globals.DbServer
    Private m_oWorkspace As DAO.Workspace
    ''' <summary>
    ''' Restores the window position in the constructor and saves it in OnClosing, after which it is
    ''' set to Nothing.
    ''' </summary>
    Private m_oFormRestore As Globals.FormRestore
    ''' <summary>
    ''' Set by RenameControls and used afterwards by the renaming, code replay and name validation
    ''' steps.
    ''' </summary>
    Private m_oDesignerHost As System.ComponentModel.Design.IDesignerHost
    Private m_iFileType As SolvaRen.EFileType
    Private m_oSupport As SolvaRen.CSuppGlobal
    ''' <summary>
    ''' Stays False unless the Rename button closes the dialog, so closing by Cancel or the window
    ''' frame skips the renaming.
    ''' </summary>
    Private m_bOK As Boolean
    Private m_wndActiveWindow As EnvDTE.Window
    ''' <summary>
    ''' Only tested for being greater than zero, which makes the Rename button show an extra
    ''' warning.
    ''' </summary>
    Private m_iTimes As Integer
    ''' <summary>
    ''' Holds "old:new" pairs for successful renames. It exists only while RenameControls is
    ''' running, so RenameAControl and RenameInCode must not run outside that window.
    ''' </summary>
    Private m_colControlNames As Collection
    ''' <summary>
    ''' The hint waiting for the timer; SetDelayedHint compares against it so the timer restarts
    ''' only when the hint text actually changes.
    ''' </summary>
    Private sDelayedHint As String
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
    ''' Created lazily by SetDelayedHint. WithEvents attaches its Elapsed handler when it is
    ''' assigned and detaches it when the field is set to Nothing.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

#Region "Initialization"

    ' Initialize the dialog
    Public Sub New(ByVal DteObject As EnvDTE.DTE, _
                   ByVal AddinObject As EnvDTE.AddIn, _
                   ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, _
                   ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, _
                   ByVal DbServerObject As Globals.DbServer, _
                   ByVal WorkspaceObject As DAO.Workspace, _
                   ByVal WindowObject As EnvDTE.Window, _
                   ByVal iTimes As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_iTimes = iTimes
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDbServer = DbServerObject
        m_oWorkspace = WorkspaceObject
        m_wndActiveWindow = WindowObject
        ' Add any initialization after the InitializeComponent() call.
        m_oFormRestore = New Globals.FormRestore(m_oAppSettings_HKCU, m_dteMain)
        ' Position is restored before the dialog is shown; OnClosing saves it back through the
        ' same object.
        m_oFormRestore.GetPosition(Me)
        m_oSupport = New SolvaRen.CSuppGlobal
        m_oSupport.InitHtmlHelp()
        ' Must follow InitializeComponent because it fills List1, the check boxes and txtWords,
        ' which do not exist before then.
        Call LoadDialogSettings()

    End Sub

#End Region

#Region "Control renaming code"

    ' Launch the dialog
    Public Sub RenameControls()

        ' Fetches the designer host and the active document inside a Try; if either call fails,
        ' the value stays Nothing and the method ends without a message.
        Dim docActive As EnvDTE.Document

        Try

            ' Get the designer services for the active window
            m_oDesignerHost = SubsystemDesigner.DesignerHelper.GetDesignerHost(m_wndActiveWindow)
            docActive = m_dteMain.ActiveDocument

        Catch ex As Exception
            ' control exception
        End Try

        ' Run only if the current designer is accessible
        If Not (m_oDesignerHost Is Nothing OrElse _
                docActive Is Nothing) Then

            ' The count includes the root component (the form itself), so a designer with only the
            ' form has a count of 1 and gets the "no controls" message.
            If m_oDesignerHost.Container.Components.Count > 1 Then

                ' Get the file type enum
                Dim oDteSupport As New SolvaRen.CDTESupport
                ' The file type is stored for RenameAControl, which passes it to the naming
                ' standards builder.
                m_iFileType = oDteSupport.FileType(docActive)
                oDteSupport = Nothing

                ' Setup the dialog and show it
                m_bOK = False
                ' Blocks until the dialog closes; m_bOK tells which button closed it.
                Me.ShowDialog()

                ' Convert the controls in the selected designer
                If m_bOK Then
                    Try
                        ' Start the work
                        m_dteMain.StatusBar.Text = "Renaming controls..."
                        ' A fresh collection is created for each run, so RenameInCode replays only
                        ' the renames made in this run.
                        m_colControlNames = New Collection()
                        Call RenameControlsHelper()
                        ' The designer renames run first, because the code replay needs their
                        ' recorded pairs and the root component's site name, which identifies the
                        ' form class in the code model.
                        Call RenameInCode(docActive, m_oDesignerHost.RootComponent.Site.Name)
                    Catch
                        ' control exception
                    Finally
                        ' Cleared in Finally, so a failure in either step still drops the pairs
                        ' and resets the status bar.
                        m_colControlNames = Nothing
                        m_dteMain.StatusBar.Text = "Ready"
                    End Try
                End If
            Else
                MsgBox(S_NO_CONTROLS, MsgBoxStyle.Exclamation, "CodeSMART")
            End If
        End If
    End Sub

    ''' <summary>
    ''' For each recorded pair, searches the form class text for the old name as a whole word and
    ''' replaces it with the new name. A match counts only when its enclosing class is the form
    ''' class, or a nested class that does not declare a variable of that same name.
    ''' </summary>
    Private Sub RenameInCode(ByVal docX As EnvDTE.Document, _
                             ByVal FormClassName As String)
        Dim oStartPoint As EnvDTE.EditPoint
        Dim oEndPoint As EnvDTE.EditPoint
        Dim ClassDefBeginEdPt As EnvDTE.EditPoint
        Dim ClassDefEndEdPt As EnvDTE.EditPoint
        Try
            ' Lets pending window messages be processed before the code model is read.
            System.Windows.Forms.Application.DoEvents()
            ' Returns Nothing when the document has no code model or no class with this name; the
            ' whole replay is then skipped.
            Dim cc As EnvDTE.CodeClass = GetFormClass(docX, FormClassName)

            If Not cc Is Nothing Then
                oStartPoint = cc.StartPoint.CreateEditPoint
                oEndPoint = cc.EndPoint.CreateEditPoint
                ' These two copies keep the class boundaries fixed, while oStartPoint and
                ' oEndPoint are moved by every search.
                ClassDefBeginEdPt = oStartPoint.CreateEditPoint
                ClassDefEndEdPt = oEndPoint.CreateEditPoint
                Dim l1, l2, i As Integer
                Dim sNames() As String
                Dim sOldName As String
                Dim sNewName As String
                Dim cl As EnvDTE.CodeClass
                Dim ce As EnvDTE.CodeElement
                Dim bError As Boolean
                Dim bOK As Boolean

                ' With no successful renames the collection is empty and no text is searched.
                l2 = m_colControlNames.Count
                If l2 > 0 Then
                    For i = 1 To l2

                        ' Each pair searches again from the start of the class, so renames are
                        ' independent of the order of the collection.
                        oStartPoint.MoveToLineAndOffset(ClassDefBeginEdPt.Line, ClassDefBeginEdPt.LineCharOffset)
                        oEndPoint.MoveToLineAndOffset(ClassDefEndEdPt.Line, ClassDefEndEdPt.LineCharOffset)

                        ' Example: the entry "Button1:btnSave" gives sOldName "Button1" and
                        ' sNewName "btnSave"; whole-word matching means "Button10" is not touched.
                        sNames = m_colControlNames.Item(i).ToString.Split(":"c)
                        sOldName = sNames.GetValue(0).ToString
                        sNewName = sNames.GetValue(1).ToString

                        bError = False
                        ' Despite its name, bError only ends the search loop: it is set when no
                        ' further match exists or when a match reaches the class's last line.
                        While Not bError

                            ' On success FindPattern moves oStartPoint to the start of the match
                            ' and overwrites oEndPoint with its end, which is why oEndPoint is
                            ' reset after each hit.
                            If oStartPoint.FindPattern(sOldName, EnvDTE.vsFindOptions.vsFindOptionsMatchWholeWord, oEndPoint) Then

                                ' The search is not limited to the class, so a match on or past
                                ' the line of the class end stops processing this name.
                                If oEndPoint.Line >= ClassDefEndEdPt.Line Then
                                    ' premature find - skip
                                    bError = True

                                Else

                                    bOK = False
                                    Try
                                        cl = Nothing
                                        ' Asking for the enclosing class can throw when the match
                                        ' lies outside any class; cl then stays Nothing and the
                                        ' match is skipped.
                                        cl = oStartPoint.CodeElement(EnvDTE.vsCMElement.vsCMElementClass)
                                    Catch
                                    End Try
                                    If Not cl Is Nothing Then
                                        ' A match directly in the form class is always renamed.
                                        If cc Is cl Then
                                            bOK = True
                                        Else
                                            ' In a nested class the match is renamed unless that
                                            ' class declares a field of the same name, which would
                                            ' make the text refer to that field and not the
                                            ' control.
                                            bOK = True
                                            For Each ce In cl.Members
                                                If ce.Kind = EnvDTE.vsCMElement.vsCMElementVariable And ce.Name = sOldName Then
                                                    bOK = False
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    End If

                                    If bOK Then
                                        ' Rename in code
                                        oStartPoint.ReplacePattern(oEndPoint, sOldName, sNewName, EnvDTE.vsFindOptions.vsFindOptionsMatchWholeWord)
                                    End If

                                    ' The next search starts where this match ended, so a replaced
                                    ' name is not found again. The end point goes back to the
                                    ' class end for the next FindPattern.
                                    oStartPoint.MoveToLineAndOffset(oEndPoint.Line, oEndPoint.LineCharOffset)
                                    oEndPoint.MoveToLineAndOffset(ClassDefEndEdPt.Line, ClassDefEndEdPt.LineCharOffset)

                                End If
                            Else
                                ' Done with the current string - exit the loop
                                bError = True
                            End If

                        End While

                        ' Reset the end point
                        oStartPoint.MoveToLineAndOffset(ClassDefBeginEdPt.Line, ClassDefBeginEdPt.LineCharOffset)
                        ' A fresh end point is cloned from the saved class end if the search left
                        ' none.
                        If oEndPoint Is Nothing Then
                            oEndPoint = ClassDefEndEdPt.CreateEditPoint()
                        Else
                            oEndPoint.MoveToLineAndOffset(ClassDefEndEdPt.Line, ClassDefEndEdPt.LineCharOffset)
                        End If

                    Next i
                End If
            End If

        Catch ex As Exception
        Finally
            ' The edit points are released even when a code model call throws; those exceptions
            ' are swallowed, leaving the designer renames in place.
            oStartPoint = Nothing
            oEndPoint = Nothing
            ClassDefBeginEdPt = Nothing
            ClassDefEndEdPt = Nothing
        End Try
  
    End Sub

    Private Function GetFormClass(ByVal docX As EnvDTE.Document, _
                                  ByVal FormClassName As String) As EnvDTE.CodeClass
        Try
            ' Any failure, such as a document without a project item or code model, returns
            ' Nothing, which RenameInCode treats as nothing to replay.
            Return GetFormClassHelper(docX.ProjectItem.FileCodeModel.CodeElements, FormClassName)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Depth-first search: namespaces are entered recursively, while a class only matches at the
    ''' current level, so classes nested inside classes are never examined.
    ''' </summary>
    Private Function GetFormClassHelper(ByVal ceXs As EnvDTE.CodeElements, _
                                        ByVal FormClassName As String) As EnvDTE.CodeClass

        Dim cc As EnvDTE.CodeClass = Nothing
        Dim ce As EnvDTE.CodeElement

        For Each ce In ceXs

            If ce.Kind = EnvDTE.vsCMElement.vsCMElementNamespace Then

                cc = GetFormClassHelper(DirectCast(ce, EnvDTE.CodeNamespace).Members, FormClassName)
                ' A hit inside a namespace ends the outer loop too, so the first matching class in
                ' document order wins.
                If Not cc Is Nothing Then
                    Exit For
                End If

            Else

                If ce.Kind = EnvDTE.vsCMElement.vsCMElementClass And ce.Name = FormClassName Then
                    cc = DirectCast(ce, EnvDTE.CodeClass)
                    Exit For
                End If

            End If
        Next
        Return cc

    End Function
    ' Initiate the rename process

    Private Sub btnRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRename.Click
        ' Save the current settings
        SaveDialogSettings()

        ' Prepare the designer text
        If Not (SyvoRix.Utility.IdeSupport.InsureDocumentIsModifiable(m_dteMain, m_dteMain.ActiveDocument)) Then
            ' Settings were already saved above, so they persist even when the document cannot be
            ' made editable; the dialog then stays open and m_bOK remains False.
            MsgBox(Globals.Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
            Exit Sub
        End If

        ' Advise the user if running the eval version
        Dim oSupp As New SolvaRen.CSuppGlobal
        ' The message is shown whenever m_iTimes is positive; no counting happens here.
        If m_iTimes > 0 Then
            oSupp.ShowWarning("This feature is available two times per session in the evaluation version.")
        End If

        ' Close the dialog
        m_bOK = True
        ' Setting m_bOK before Close is what makes RenameControls proceed once ShowDialog returns.
        Me.Close()
    End Sub
    ' Cancel operation

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Close the dialog
        Me.Close()
    End Sub
    ' Launch online help

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        Try
            m_oSupport.htmlhelp.ShowTopic("htm\DesignerTools_BulkControlRenamer.htm")

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub
    ' Show the managers window

    Private Sub btnStandards_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        Try

            ' Set the control to show the designer applicable
            ' part of the control groups schema
            Try
                ' Failures writing the flag are ignored so the manager still opens.
                m_oAppSettings_HKCU.SaveSetting("Code Builders\Naming Standards", _
                                                "ShowDesignerSection", 1)
            Catch
            End Try

            ' Display the naming standards manager
            Dim StandardsForm As New Standards.StandardsManager(m_dteMain, _
                                                                m_addinMain, _
                                                                m_oAppSettings_HKCU, _
                                                                m_oAppSettings_HKLM, _
                                                                m_oDbServer, _
                                                                m_oWorkspace)
            StandardsForm.ShowManager()

        Catch ex As Exception
            Globals.Utils.ExceptionMessage("Exception while displaying the Naming Standards Manager window.", ex)

        Finally
            ' Reset the manager view flag in the standards namespace group
            Try
                ' Done in Finally so the flag goes back to 0 even when creating or showing the
                ' manager throws.
                m_oAppSettings_HKCU.SaveSetting("Code Builders\Naming Standards", _
                                                "ShowDesignerSection", 0)
            Catch
            End Try

        End Try
    End Sub

#End Region

#Region "Event handlers"

    ' Enable/disable controls according to control selection
    Private Sub CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged, CheckBox4.CheckedChanged, CheckBox3.CheckedChanged, CheckBox2.CheckedChanged, CheckBox1.CheckedChanged

        ' Enable or disable command buttons
        btnRename.Enabled = (CheckBox1.Checked = True OrElse CheckBox2.Checked = True OrElse CheckBox3.Checked = True OrElse CheckBox4.Checked = True OrElse CheckBox5.Checked = True)
        ' The Rename button is enabled only while at least one of the five options is checked. The
        ' word-count box follows CheckBox4 alone, since that option is the only one that uses it.
        Try
            Dim oCheckBox As System.Windows.Forms.CheckBox = CType(sender, System.Windows.Forms.CheckBox)
            If oCheckBox.Name.Equals("CheckBox4") Then
                Me.txtWords.Enabled = CheckBox4.Checked
            End If

        Catch ex As Exception
            ' control exception
        End Try
    End Sub

    ' Load the dialog settings
    Private Sub LoadDialogSettings()

        ' List of controls to be renames is standard with this tool
        With List1.Items
            ' List1 is rebuilt with all six types checked each time, so the type selection is
            ' never read from or saved to settings.
            .Clear()
            .Add("System.Windows.Forms.Button", True)
            .Add("System.Windows.Forms.CheckBox", True)
            .Add("System.Windows.Forms.GroupBox", True)
            .Add("System.Windows.Forms.Label", True)
            .Add("System.Windows.Forms.LinkLabel", True)
            .Add("System.Windows.Forms.RadioButton", True)
        End With
        ' Setting a check box here fires CheckBox_CheckedChanged, which updates the Rename button
        ' state as the settings load.
        List1.SelectedIndex = 0

        Dim oAS As SolvaRen.CAppSettings

        oAS = m_oAppSettings_HKCU
        ' Each option defaults to 1 (checked) when no stored value exists.
        CheckBox1.Checked = CType(oAS.GetSetting(S_REG_QUICK_CTL_REN_KEY, "ConvertSpacesToUnderscore", 1), Boolean)
        CheckBox2.Checked = CType(oAS.GetSetting(S_REG_QUICK_CTL_REN_KEY, "ConvertDotsToUnderscore", 1), Boolean)
        CheckBox3.Checked = CType(oAS.GetSetting(S_REG_QUICK_CTL_REN_KEY, "ConvertCommasToUnderscore", 1), Boolean)
        CheckBox4.Checked = CType(oAS.GetSetting(S_REG_QUICK_CTL_REN_KEY, "UseOnlyFirstWords", 1), Boolean)
        CheckBox5.Checked = CType(oAS.GetSetting(S_REG_QUICK_CTL_REN_KEY, "TitleCase", 1), Boolean)
        Dim iVal As Integer = CType(oAS.GetSetting(S_REG_QUICK_CTL_REN_KEY, "WordsCount", 2), Integer)
        ' Out-of-range stored counts fall back to 2; for example, a stored 0 or 15 is shown as 2.
        If iVal < 1 OrElse iVal > 10 Then iVal = 2
        ' return the word count to the text control
        txtWords.Text = iVal.ToString

        ' Enable/disable text control
        txtWords.Enabled = CheckBox4.Checked
        oAS = Nothing

    End Sub

    ' Save the dialog settings
    Private Sub SaveDialogSettings()
        ' Writes every option back to HKCU, checked boxes as 1 and unchecked as 0.
        Dim iVal As Integer = 0

        ' Word count in name
        On Error Resume Next
        ' On Error Resume Next covers a non-numeric entry: the conversion fails, iVal stays 0 and
        ' the range check turns it into 2. For example, "abc" saves 2 and " 3 " saves 3.
        iVal = CType(txtWords.Text.Trim, Integer)
        If iVal < 1 OrElse iVal > 10 Then iVal = 2

        ' Save
        With m_oAppSettings_HKCU
            .SaveSetting(S_REG_QUICK_CTL_REN_KEY, "ConvertSpacesToUnderscore", IIf(CheckBox1.Checked = True, 1, 0))
            .SaveSetting(S_REG_QUICK_CTL_REN_KEY, "ConvertDotsToUnderscore", IIf(CheckBox2.Checked = True, 1, 0))
            .SaveSetting(S_REG_QUICK_CTL_REN_KEY, "ConvertCommasToUnderscore", IIf(CheckBox3.Checked = True, 1, 0))
            .SaveSetting(S_REG_QUICK_CTL_REN_KEY, "UseOnlyFirstWords", IIf(CheckBox4.Checked = True, 1, 0))
            .SaveSetting(S_REG_QUICK_CTL_REN_KEY, "WordsCount", iVal)
            .SaveSetting(S_REG_QUICK_CTL_REN_KEY, "TitleCase", IIf(CheckBox5.Checked = True, 1, 0))
        End With
    End Sub

#End Region

#Region "Private methods"

    ' Perform the conversions
    Private Sub RenameControlsHelper()
        ' Renames every qualifying component inside one designer transaction, so the batch is
        ' committed as a single unit.
        Dim oTransaction As System.ComponentModel.Design.DesignerTransaction
        Dim i As Integer
        Dim iCount As Integer
        Dim oComp As System.ComponentModel.IComponent

        Try
            ' Begin designer work
            oTransaction = m_oDesignerHost.CreateTransaction("Rename Controls in Bulk")

            Try

                ' Each component after the first in the container is visited. The root component
                ' is excluded, and so is any type not checked in List1.
                iCount = m_oDesignerHost.Container.Components.Count
                For i = 1 To iCount - 1

                    oComp = m_oDesignerHost.Container.Components(i)

                    ' Send the current focused control for update
                    If (Not m_oDesignerHost.RootComponent Is oComp) AndAlso IsControlInList(oComp) Then
                        ' Errors from individual components are swallowed by the inner Try, so the
                        ' loop continues and the transaction is still committed with the renames
                        ' that succeeded.
                        RenameAControl(oComp)
                    End If
                Next

            Catch
                ' control exception
            End Try

        Catch ex As Exception
            ' Only failures outside the loop, such as creating the transaction, reach this
            ' message.
            Globals.Utils.ExceptionMessage("Exception while renaming the controls in bulk.", ex)

        Finally
            oTransaction.Commit()
            oTransaction = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds a name from the control's Text, passes it through the naming standards builder, makes
    ''' it acceptable to the designer, applies it, and records "old:new" for RenameInCode. An empty
    ''' result at any stage leaves the control unchanged.
    ''' </summary>
    Private Sub RenameAControl(ByVal CtlX As System.ComponentModel.IComponent)
        If CtlX Is Nothing Then Exit Sub

        Dim sOldText As String = ""
        Dim sNewName As String = ""
        Dim sOldName As String = ""
        Dim oDesigner As Various.SubsystemDesigner.DesignerHelper

        Try

            ' Get the control text
            oDesigner = New Various.SubsystemDesigner.DesignerHelper
            ' Text and Name are read through DesignerHelper; all failures in this method are
            ' swallowed by the outer Try.
            sOldText = oDesigner.GetPropertyValue(CtlX, "Text")
            sOldName = oDesigner.GetPropertyValue(CtlX, "Name")

            ' Make a standard name from the control text
            sNewName = MakeCtlName(sOldText).Trim
            ' Text that yields no usable characters, such as "..." or an empty caption, produces
            ' an empty base name, and no rename happens.
            If sNewName.Length > 0 Then

                ' Build the class name part
                Dim NameMaker As Standards.NameBuilder
                ' The builder receives the base name, the component's full class name and the file
                ' type saved by RenameControls.
                NameMaker = New Standards.NameBuilder(m_dteMain, m_addinMain, _
                                                      m_oAppSettings_HKCU, m_oAppSettings_HKLM, _
                                                      m_oDbServer, m_oWorkspace)

                ' Get the standard name
                sNewName = NameMaker.GetStdControlName(sNewName, ComponentModel.TypeDescriptor.GetClassName(CtlX), m_iFileType).Trim
                NameMaker = Nothing
            End If

            ' Make a final designer-compatible name for the control
            If sNewName.Trim.Length > 0 AndAlso Not sNewName.Equals(sOldName) AndAlso Not sNewName.ToLower.Equals(sOldName.ToLower) Then
                ' Validation is skipped when the new name equals the old one ignoring case. For
                ' example, old "btnsave" and new "btnSave" goes straight to the rename, which
                ' still runs because the exact comparison below differs.
                sNewName = GetDesignerValidName(sNewName).Trim
            End If

            ' Set the new name and register it with the
            ' dictionary list
            If sNewName.Trim.Length > 0 AndAlso Not sNewName.Equals(sOldName) Then
                Try
                    ' The site rename is tried first and verified by reading the name back;
                    ' SetPropertyValue is the fallback when the site is missing, throws or keeps
                    ' the old name.
                    Dim DTEsite As System.ComponentModel.ISite = CtlX.Site
                    Dim renamed As Boolean = False
                    If DTEsite IsNot Nothing Then
                        Try
                            ' set the name via the component site
                            DTEsite.Name = sNewName
                            renamed = DTEsite.Name.Equals(sNewName)
                        Catch
                            ' control exception
                        End Try
                    End If
                    ' set the name via the component model utility methods
                    If renamed = False Then renamed = oDesigner.SetPropertyValue(CtlX, "Name", sNewName)

                    If renamed Then
                        ' Only confirmed renames are recorded, so the code replay never changes a
                        ' name the designer did not accept.
                        m_colControlNames.Add(sOldName & ":" & sNewName)
                    End If

                Catch ex As Exception
                    Globals.Utils.ExceptionMessage("Exception while setting the '" & sOldName & "' control name", ex)
                End Try
            End If

        Catch
            ' control exception
        End Try
    End Sub

    ' Returns whether the control is in the list of controls
    ' to be renamed
    Private Function IsControlInList(ByVal ctlX As System.ComponentModel.IComponent) As Boolean
        ' Matches the component's full class name case-insensitively against the checked entries
        ' in List1. A subclass of Button reports its own class name, so it does not match
        ' "System.Windows.Forms.Button".
        Dim sType As String = ""
        Dim sTypeOrg As String = ""
        Dim bRet As Boolean = False

        Try
            ' If the class name cannot be read, sTypeOrg stays empty and the control is not
            ' renamed.
            sTypeOrg = ComponentModel.TypeDescriptor.GetClassName(ctlX)
        Catch
            ' control exception
        End Try

        For Each sType In List1.CheckedItems
            If sType.ToLower.Equals(sTypeOrg.ToLower) Then
                bRet = True
                Exit For
            End If
        Next

        Return bRet
    End Function

    ' Return a decent control name from
    ' the control's Text property value
    Private Function MakeCtlName(ByVal sText As String) As String

        ' Converts a caption into an identifier: letters, digits and underscores are kept, space,
        ' dot and comma can become underscores and always start a new word, "&", "-" and all other
        ' characters are dropped without starting a word, and output stops at the first word over
        ' the limit.
        Dim sChar As String = ""
        Dim sLastChar As String = ""
        Dim sNewChar As String = ""
        Dim sRet As String = ""
        Dim sRetReal As String
        Dim bFirstChar As Boolean = True
        Dim i As Integer
        Dim AscCode As Integer
        Dim bWordSkip As Boolean
        Dim iWordCount As Integer
        Dim iCurrentWord As Integer

        ' Whitespace-only captions return an empty string, which makes RenameAControl skip the
        ' control.
        If sText.Trim.Length = 0 Then Return ""

        ' Create the new string based on the sext string
        sRet = ""
        iCurrentWord = 0
        ' With the limit on, the count comes from txtWords, and an invalid or out-of-range value
        ' becomes 2. With it off, 100 words act as no practical limit.
        If CheckBox4.Checked Then
            iWordCount = 2
            Try
                iWordCount = CType(txtWords.Text, Integer)
            Catch
                ' control exception
            End Try
            ' The accepted range here is 1 to 100, wider than the 1 to 10 enforced when loading
            ' and saving settings.
            If iWordCount <= 0 Or iWordCount > 100 Then iWordCount = 2
        Else
            iWordCount = 100
        End If
        bFirstChar = True
        ' Example with all options checked and a limit of 2: "&Save file as" drops "&", gives
        ' "Save", "_", "File", "_", and stops at "as" as the third word. The trimmed result is
        ' "Save_File".
        For i = 1 To sText.Length
            sChar = sText.Substring(i - 1, 1)
            AscCode = Asc(sChar)
            sNewChar = ""
            ' The ASCII ranges are digits 0 to 9, uppercase A to Z and lowercase a to z.
            If (AscCode >= 48 And AscCode <= 57) Or (AscCode >= 65 And AscCode <= 90) Or (AscCode >= 97 And AscCode <= 122) Or sChar.Equals("_") Then
                ' This is a valid character
                If bFirstChar Then
                    ' Advance the first word
                    iCurrentWord += 1

                    ' Skip input string if word count is over the limit
                    If iCurrentWord > iWordCount Then
                        ' The word over the limit contributes nothing; the loop exits after this
                        ' character.
                        bWordSkip = True
                    Else
                        ' check to see if we need to capitalize the first character of the word
                        If CheckBox5.Checked Then
                            sNewChar = sChar.ToUpper
                        Else
                            sNewChar = sChar
                        End If
                        ' Only the first valid character of a word can be capitalized; the rest
                        ' are copied as typed.
                        bFirstChar = False
                    End If
                Else
                    sNewChar = sChar
                End If
            ElseIf sChar.Equals(" ") Then
                ' With CheckBox1 off, a space adds nothing but still starts a new word, so "Save
                ' file" with title case becomes "SaveFile".
                If CheckBox1.Checked And Not sLastChar.Equals("_") Then
                    sNewChar = "_"
                End If
                ' sLastChar holds the previous output, which is empty when a character produced
                ' nothing, so the underscore check only blocks an underscore directly after
                ' another one.
                bFirstChar = True
            ElseIf sChar.Equals(".") Then
                If CheckBox2.Checked And Not sLastChar.Equals("_") Then
                    sNewChar = "_"
                End If
                bFirstChar = True
            ElseIf sChar.Equals(",") Then
                If CheckBox3.Checked And Not sLastChar.Equals("_") Then
                    sNewChar = "_"
                End If
                bFirstChar = True
            ElseIf sChar.Equals("&") Or sChar.Equals("-") Then
                ' ignore these characters in the output string
            Else
                ' Assume that all other characters are illegal - ignore them
            End If

            ' Advance the output string
            sRet = sRet & sNewChar

            ' Skip input string if word count is over the limit
            If bWordSkip Then Exit For

            ' Set for the next character
            sLastChar = sNewChar
        Next

        ' Remove redundant control name parts
        sRetReal = sRet.TrimEnd("_"c)

        ' Trailing underscores are removed, so "Save As..." becomes "Save_As" and not "Save_As_"
        ' with a trailing underscore.
        Return sRetReal

    End Function

    ' Return the first valid unused name for the control
    Private Function GetDesignerValidName(ByVal TargetName As String) As String
        ' Asks the designer's name creation service whether the name is valid; if not, it strips
        ' trailing digits and tries suffixes 1 to 100, returning the first valid one.
        Dim sFirstValid As String
        Dim chDigits() As Char = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c}
        Dim sTemp As String = ""
        Dim INCS As System.ComponentModel.Design.Serialization.INameCreationService = Nothing
        Dim i As Integer

        Try

            ' The service type is resolved from its assembly-qualified name; if the service is
            ' unavailable, the calls below throw and the method returns an empty string.
            INCS = CType(m_oDesignerHost.GetService(System.Type.GetType("System.ComponentModel.Design.Serialization.INameCreationService,System")), System.ComponentModel.Design.Serialization.INameCreationService)
            If Not INCS.IsValidName(TargetName) Then

                ' The target name is not valid -> append an incremental
                ' index value to it until we find a valid one
                sTemp = TargetName.TrimEnd(chDigits)
                ' Example: "btnSave2" rejected gives the stem "btnSave", then "btnSave1",
                ' "btnSave2" and so on are tried in order.
                For i = 1 To 100
                    If INCS.IsValidName(sTemp & CType(i, String).Trim) Then
                        sFirstValid = sTemp & CType(i, String).Trim
                        Exit For
                    End If
                Next

            Else

                ' The name is valid - return it
                sFirstValid = TargetName
            End If
            INCS = Nothing

        Catch ex As Exception
            ' An empty result tells RenameAControl not to rename.
            sFirstValid = ""
        End Try

        Return sFirstValid
    End Function

#End Region

#Region "Hints"

    ' Handle form load
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Errors are ignored so that hint setup can never stop the dialog from loading.
        On Error Resume Next
        MyBase.OnLoad(e)
        ' The hint strings must be set before any Enter or MouseMove handler reads them.
        Call SetHintVariables()
        ' The coordinates -1, -1 bypass the mouse-position filter in ShowDescription.
        Call ClearDescription(-1, -1)
    End Sub

    ' Keep resources under control
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' Stop the timers here
        If Not oTmrDelayedHint Is Nothing Then
            Try
                ' Stopping first prevents an Elapsed event from writing to the label of a closing
                ' form.
                oTmrDelayedHint.Stop()
            Catch
                ' control exception
            End Try
            ' Setting the WithEvents field to Nothing also detaches its Elapsed handler.
            oTmrDelayedHint = Nothing
        End If

        ' save window position/state
        Try
            m_oFormRestore.SavePosition(Me)
        Catch
            ' control exception
        Finally
            m_oFormRestore = Nothing
        End Try

        ' Close with parent
        Try
            ' Base OnClosing runs last, after the timer is stopped and the position saved.
            MyBase.OnClosing(e)
        Catch
            ' control exception
        End Try
    End Sub
    ' control txtWords - Setting the status bar description on enter 

    Private Sub txtWords_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWords.Enter
        ' Keyboard focus shows its hint at once, while mouse movement goes through the delayed
        ' timer.
        lblHint.Text = sHinttxtWords
        ' Selecting the whole count lets a typed digit replace the previous value.
        txtWords.SelectAll()
    End Sub
    ' control List1 - Setting the status bar description on enter 

    Private Sub List1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.Enter
        lblHint.Text = sHintList1
    End Sub
    ' control CheckBox1 - Setting the status bar description on enter 

    Private Sub CheckBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.Enter
        lblHint.Text = sHintCheckBox1
    End Sub
    ' control CheckBox2 - Setting the status bar description on enter 

    Private Sub CheckBox2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.Enter
        lblHint.Text = sHintCheckBox2
    End Sub
    ' control CheckBox3 - Setting the status bar description on enter 

    Private Sub CheckBox3_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.Enter
        lblHint.Text = sHintCheckBox3
    End Sub
    ' control CheckBox4 - Setting the status bar description on enter 

    Private Sub CheckBox4_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox4.Enter
        lblHint.Text = sHintCheckBox4
    End Sub
    ' control CheckBox5 - Setting the status bar description on enter 

    Private Sub CheckBox5_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox5.Enter
        lblHint.Text = sHintCheckBox5
    End Sub
    ' control btnRename - Setting the status bar description on enter 

    Private Sub btnRename_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRename.Enter
        lblHint.Text = sHintbtnRename
    End Sub
    ' control btnCancel - Setting the status bar description on enter 

    Private Sub btnCancel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Enter
        lblHint.Text = sHintbtnCancel
    End Sub
    ' control btnHelp - Setting the status bar description on enter 

    Private Sub btnHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Enter
        lblHint.Text = sHintbtnHelp
    End Sub
    ' control btnStandards - Setting the status bar description on enter 

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub
    ' Assign the description text to the status bar descriptions

    Private Sub SetHintVariables()
        ' Each string is shown by both the Enter handler and the MouseMove handler of its control.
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
    ''' All MouseMove handlers pass coordinates relative to their own control, and ShowDescription
    ''' compares them with the last position from any control.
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

    ' Clear the description bar
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' Passes no hint, so after the delay the label shows the default text.
        SetDelayedHint(X, Y)
    End Sub
    ' start the timer that will update the description box

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' Nothing happens unless the mouse actually moved, which filters out repeated MouseMove
        ' events at the same spot.
        If Not ShowDescription(X, Y) Then Exit Sub

        ' Initialize or restart the timer that will update
        ' the description box
        If sHint <> sDelayedHint Then

            ' set the new description
            sDelayedHint = sHint

            ' start the counter
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                ' 500 ms delay: moving from CheckBox1 to CheckBox2 within that time restarts the
                ' countdown, so only the CheckBox2 hint appears.
                oTmrDelayedHint.Interval = 500
                ' With the form as synchronizing object, Elapsed is raised on the UI thread, which
                ' lets the handler set lblHint.Text directly.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop followed by Start restarts the countdown from zero when the timer is already
            ' running.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()

        End If
    End Sub
    ' change the description if enough time elapsed 

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping on the first tick makes the timer act as a one-shot delay.
        oTmrDelayedHint.Stop()
        ' An empty pending hint, as sent by the form's own MouseMove, restores the general
        ' instruction text.
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
    End Sub
    ' Return whether the mouse position changed

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        ' Static locals keep the last coordinates between calls and are shared by every caller in
        ' this form.
        Static mouseLastX As Integer
        Static mouseLastY As Integer

        ' The pair -1, -1 always passes, so callers can force an update regardless of the stored
        ' position.
        If X = -1 And Y = -1 Then Return True

        If mouseLastX = X And mouseLastY = Y Then
            Return False
        Else
            mouseLastX = X
            mouseLastY = Y
            Return True
        End If
    End Function

    ''' <summary>
    ''' Moving over the form's empty area clears the hint to the default text after the delay.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Call ClearDescription(e.X, e.Y)
    End Sub

#End Region

End Class

#Region "Imports statements"

Imports EnvDTE
Imports EnvDTE80
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices.Marshal
Imports System.Diagnostics.Debug
Imports SyvoRix.CodeSMART10.Utility.IdeSupport
Imports SyvoRix.CodeSMART10.Globals
Imports DraraRen

#End Region

''' <summary>
''' Modal dialog that collects the renaming options, then renames controls on the active form
''' designer in one undoable transaction. Callers create it with the IDE objects and call
''' RenameControls, which shows it.
''' </summary>
Public Class QuickControlsRenamer

#Region "Constant declarations"

    '/Constant that indicates the key in registry where the settings are stored
    Private Const S_REG_QUICK_CTL_REN_KEY As String = "Designer Tools\Bulk Controls Renamer"

    ''' <summary>
    ''' Shown when the container holds at most one component. The root component is counted, so a
    ''' count of 1 means a form with no controls.
    ''' </summary>
    Private Const S_NO_CONTROLS As String = "The current designer doesn't contain any controls - cannot use this tool."

#End Region

#Region "Member variables"

    '/Main DTE object, passed to this dialog by the Main Addin
    Private m_dteMain As DTE2

    '/Main Addin object, passed to this dialog by the Main Addin
    Private m_addinMain As AddIn

    '/Application settings objects, passed to this dialog by the Main Addin
    Private m_oAppSettings_HKCU As CAppSettings

    '/Application settings objects, passed to this dialog by the Main Addin
    Private m_oAppSettings_HKLM As CAppSettings

    '/Database Server object, passed to this dialog by the Subsytem's Control class
    Private m_oDbServer As DbServer

    '/Database Workspace object, passed to this dialog by the Subsytem's Control class
    Private m_oWorkspace As DAO.Workspace

    '/Object used for saving the position of this window
    Private m_oFormRestore As FormRestore

#Region "New In Version 3.0"

    '/Local variables that will hold current designer's host services
    Private m_oDesignerHost As System.ComponentModel.Design.IDesignerHost

    '/ Enum used to determine the type of file
    Private m_iFileType As EFileType

    '//The Support object, used for getting settings
    Private m_oSupport As CSuppGlobal

    '/Flag telling us if the dialog's controls should be initialized with values
    '/from the registration database
    Private m_bOK As Boolean

    '/Variable that will hold a reference to the designer document window
    Private m_wndActiveWindow As EnvDTE.Window

    '/Constant that indicates the maximum number of times the control renaming operation
    '/may be performed
    Private m_iTimes As Integer

    '/Collection that will hold the list of all the renamed controls
    Private m_colControlNames As Collection

    '//Hint-related declarations and initialization
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    ''' <summary>
    ''' The hint waiting for the timer; new requests are compared with it to avoid needless
    ''' restarts.
    ''' </summary>
    Private sDelayedHint As String

    ''' <summary>
    ''' These start empty and are filled by SetHintVariables when the form loads.
    ''' </summary>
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

#End Region

#End Region

#Region "Constructor"

    Public Sub New( _
       ByVal DteObject As DTE2, _
       ByVal AddinObject As AddIn, _
       ByVal AppSettingsObject_HKCU As CAppSettings, _
       ByVal AppSettingsObject_HKLM As CAppSettings, _
       ByVal DbServerObject As DbServer, _
       ByVal WorkspaceObject As DAO.Workspace, _
       ByVal WindowObject As EnvDTE.Window, _
       ByVal iTimes As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        'Save the parameters that are to be used by this dialog
        m_iTimes = iTimes
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDbServer = DbServerObject
        m_oWorkspace = WorkspaceObject
        m_wndActiveWindow = WindowObject

        '//Initialize the Support object
        m_oSupport = New CSuppGlobalClass
        ' btnHelp_Click uses the help object, so it is initialized here before the dialog can be
        ' shown.
        m_oSupport.InitHtmlHelp()

        '//Initialize dialog variables
        Call LoadDialogSettings()

    End Sub

#End Region

#Region "Public methods"

    ''' <summary>
    ''' Gets the designer host and the active document, shows this dialog modally and renames
    ''' controls only if the user confirmed. Exits quietly if either object cannot be obtained.
    ''' </summary>
    Public Sub RenameControls()

        'Set a reference to the designer host service, and a reference to the current document
        Dim DocX As EnvDTE.Document = Nothing
        Try
            ' Failures are swallowed here; the Nothing check below then ends the run quietly.
            m_oDesignerHost = SubsystemDesigner.DesignerHelper.GetDesignerHost(m_wndActiveWindow)
            DocX = m_dteMain.ActiveDocument
        Catch
        End Try

        'Check if we really got the required objects
        If m_oDesignerHost Is Nothing Or DocX Is Nothing Then Exit Sub

        'Make sure there are at least two components on the designer (buttons and lists please)
        If m_oDesignerHost.Container.Components.Count <= 1 _
        Then
            'No controls inside this designer, so there is nothing to rename
            MsgBox(S_NO_CONTROLS, MsgBoxStyle.Exclamation, "CodeSMART")
            Exit Sub
        End If

        'Get the type of the currently shown file from this designer window
        Dim supportX As CDTESupport
        supportX = New CDTESupportClass
        ' The file type is passed to NameBuilder for every control renamed.
        m_iFileType = supportX.FileType(DocX)
        supportX = Nothing

        'Show the dialog so the user can choose which controls should be renamed
        m_bOK = False
        ' m_bOK is the only result used and the DialogResult is ignored. It becomes True only in
        ' btnRename_Click, after the document was confirmed as modifiable.
        Me.ShowDialog()

        'Only proceed if the return status code from the dialog demonstrates the
        'user wants to continue
        If m_bOK Then
            ' Errors while renaming are swallowed, and the status bar goes back to "Ready" in
            ' every case.
            Try
                'Rename relevant controls hosted by the current designer
                m_dteMain.StatusBar.Text = "Renaming controls..."
                '//Make sure we re-generate the collection that holds the list of renamed controls
                m_colControlNames = New Collection
                Call RenameControlsHelper()
                Call RenameInCode(DocX, m_oDesignerHost.RootComponent.Site.Name)
            Catch
            Finally
                '//Release the allocated object
                m_colControlNames = Nothing
                m_dteMain.StatusBar.Text = "Ready"
            End Try
        End If

    End Sub

#End Region

#Region "Private methods"

    Private Sub RenameInCode(ByVal docX As Document, ByVal FormClassName As String)

        Dim ceX As CodeClass, ceXX As CodeClass = Nothing
        Dim pX As EnvDTE.EditPoint, pXX As EnvDTE.EditPoint, ClassDefBeginEdPt As EnvDTE.EditPoint, ClassDefEndEdPt As EnvDTE.EditPoint
        Dim i As Integer, iCount As Integer
        Dim sValue As String, sNewValue As String

        '/Main error handler for this subroutine - catch any unexpected errors
        Try

            '//Let windows queue be non-busy, so it won't interfere with the current's
            '//thread execution
            System.Windows.Forms.Application.DoEvents()

            '***************************************************************************
            '/Replace the default naming convention via a FIND and REPLACE.  This code
            '/finds the first use of each pattern and replaces it on the collection.
            '/This ensures that when multiple renames are done for the same form all
            '/references are renamed.
            '****************************************************************************

            'Get a reference to the Form Class from the class Name
            '/form class can be hidden deep in a namespace at an
            '/arbitrary tree depth, so search recursively
            ceX = GetFormClass(docX, FormClassName)

            If ceX Is Nothing Then Exit Sub

            'Get the start and end points for the class; Dim your EditPoints
            pX = Utils.GetStartPoint(ceX)
            pXX = ceX.EndPoint.CreateEditPoint
            ClassDefBeginEdPt = pX.CreateEditPoint()
            ClassDefEndEdPt = pXX.CreateEditPoint()

            'Get number of names in collection
            iCount = m_colControlNames.Count
            If iCount <= 0 Then Exit Sub

            'For each name in the variable collection, get the first occurance
            'and replace it.
            With m_colControlNames
                For i = 1 To iCount
                    'Reset the looping points back to the saved location.
                    pX.MoveToLineAndOffset(ClassDefBeginEdPt.Line, ClassDefBeginEdPt.LineCharOffset)
                    pXX.MoveToLineAndOffset(ClassDefEndEdPt.Line, ClassDefEndEdPt.LineCharOffset)

                    'Split values from name collection into strings
                    Dim ControlNames() As String = m_colControlNames.Item(i).ToString.Split(":")
                    sValue = ControlNames.GetValue(0).ToString
                    sNewValue = ControlNames.GetValue(1).ToString

                    'Flag for replacement of names
                    Dim doReplace As Boolean
                    Dim done As Boolean = False

                    'Do this loop until all instances of the control name are changed
                    'or until the end of the class is reached.
                    While Not done
                        'Use Find Pattern to get the point of the match
                        If pX.FindPattern(sValue, vsFindOptions.vsFindOptionsMatchWholeWord, pXX) Then
                            'Determine if name is in the correct class
                            If pXX.Line >= ClassDefEndEdPt.Line Then
                                Exit While
                            End If

                            'set replace to 'false' each time through loop
                            doReplace = False

                            'Get the class that contains the name
                            Try
                                ceXX = Nothing
                                ceXX = pX.CodeElement(EnvDTE.vsCMElement.vsCMElementClass)
                            Catch
                            End Try

                            If ceXX IsNot Nothing Then
                                'If name is in the top class -- no problem
                                'will be replaced no matter what
                                If ceX Is ceXX Then
                                    doReplace = True
                                Else
                                    'Name is not in top class.  Check if it is in a
                                    'class that is declared in a class that is not
                                    'the top class.  If it is, add a flag and replace
                                    'if not a flag and dont replace
                                    doReplace = True
                                    For Each member As CodeElement In ceXX.Members
                                        If member.Kind = vsCMElement.vsCMElementVariable _
                                        And member.Name = sValue Then
                                            'Name was found in a class other than top class
                                            'set replace to false
                                            doReplace = False
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                            If doReplace Then
                                'Replace string
                                pX.ReplacePattern(pXX, sValue, sNewValue, vsFindOptions.vsFindOptionsMatchWholeWord)
                            End If
                            'Move end point to startpoint
                            pX.MoveToLineAndOffset(pXX.Line, pXX.LineCharOffset)
                            pXX.MoveToLineAndOffset(ClassDefEndEdPt.Line, ClassDefEndEdPt.LineCharOffset)

                        Else 'No more replacements
                            done = True
                            Exit While
                        End If
                    End While

                    'Reset startpoint to beginning of class
                    pX.MoveToLineAndOffset(ClassDefBeginEdPt.Line, ClassDefBeginEdPt.LineCharOffset)

                    'Reset end point to end of class
                    If pXX Is Nothing Then
                        pXX = ClassDefEndEdPt.CreateEditPoint()
                    Else
                        pXX.MoveToLineAndOffset(ClassDefEndEdPt.Line, ClassDefEndEdPt.LineCharOffset)
                    End If

                Next
            End With

        Catch ex As Exception

        Finally
            pX = Nothing
            pXX = Nothing
            ClassDefBeginEdPt = Nothing
            ClassDefEndEdPt = Nothing
        End Try

    End Sub

    Private Function GetFormClass(ByVal docX As Document, ByVal FormClassName As String) As CodeClass
        Try : Return GetFormClassHelper(docX.ProjectItem.FileCodeModel.CodeElements, FormClassName)
        Catch : Return Nothing : End Try
    End Function

    Private Function GetFormClassHelper(ByVal ceXs As CodeElements, ByVal FormClassName As String) As CodeClass
        Dim funcReturn As CodeClass = Nothing
        For Each cX As CodeElement In ceXs
            If cX.Kind = vsCMElement.vsCMElementNamespace Then
                funcReturn = GetFormClassHelper(CType(cX, CodeNamespace).Members, FormClassName)
                If funcReturn IsNot Nothing Then Exit For
            ElseIf cX.Kind = vsCMElement.vsCMElementClass And cX.Name = FormClassName Then
                funcReturn = CType(cX, CodeClass)
                Exit For
            End If
        Next
        Return funcReturn
    End Function

    ''' <summary>
    ''' Settings are saved before the modifiability check, so they persist even when the rename is
    ''' refused and the dialog stays open.
    ''' </summary>
    Private Sub btnRename_Click( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles btnRename.Click

        '//Save the dialog's settings
        Call SaveDialogSettings()

        '/Make sure the file to be changed is writeable
        If Not InsureDocumentIsModifiable(m_dteMain, m_dteMain.ActiveDocument) _
        Then
            MsgBox(Utils.STANDARD_SCC_MESSAGE, MsgBoxStyle.Exclamation, "CodeSMART")
            Exit Sub
        End If

        'If we got here, it means the file exists and is writeable and the user
        'agreed to rename the controls
        m_bOK = True
        Me.Close()

    End Sub

    Private Sub btnCancel_Click( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles btnCancel.Click

        'No need to save our settings, since user doesn't want to continue
        Me.Close()

    End Sub

    Private Sub btnHelp_Click( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles btnHelp.Click

        Try
            m_oSupport.htmlhelp.ShowTopic("htm\DesignerTools_BulkControlRenamer.htm")
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try

    End Sub


    Private Sub btnStandards_Click( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles btnStandards.Click

        '//Tell the Standards Manager window what page to show
        Try : m_oAppSettings_HKCU.SaveSetting( _
              "Code Builders\Naming Standards", _
              "ShowDesignerSection", _
              1)
        Catch
        End Try

        Try

            '/Show the Standards Manager window - this dialog will be modal
            Dim sm As New Standards.StandardsManager( _
               m_dteMain, _
               m_addinMain, _
               m_oAppSettings_HKCU, _
               m_oAppSettings_HKLM, _
               m_oDbServer, _
               m_oWorkspace)
            sm.ShowManager()

        Catch ex As Exception

            Utils.ExceptionMessage("Exception while showing the Naming Standards Manager window.", ex)

        Finally
            '//Tell the naming Standards what page to show also for subsequent calls
            Try : m_oAppSettings_HKCU.SaveSetting( _
               "Code Builders\Naming Standards", _
               "ShowDesignerSection", _
               0)
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Begin is enabled only while at least one option is checked. This also runs when
    ''' LoadDialogSettings sets the boxes from the constructor.
    ''' </summary>
    Private Sub CheckBox_CheckedChanged( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles CheckBox5.CheckedChanged, _
            CheckBox4.CheckedChanged, _
            CheckBox3.CheckedChanged, _
            CheckBox2.CheckedChanged, _
            CheckBox1.CheckedChanged

        btnRename.Enabled = _
           CheckBox1.Checked Or
           CheckBox2.Checked Or
           CheckBox3.Checked Or
           CheckBox4.Checked Or
           CheckBox5.Checked

        'Enable/disable the words count box
        Try
            ' Only CheckBox4 drives txtWords; the other boxes leave it as it is.
            If CType(sender, CheckBox).Name.Equals("CheckBox4") Then _
                  txtWords.Enabled = CheckBox4.Checked
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Runs from the constructor, so saved values are in place before the dialog is shown. Missing
    ''' settings default to every option on and 2 words, and every listed type starts checked.
    ''' </summary>
    Private Sub LoadDialogSettings()

        Dim oAppSettings As CAppSettings
        Dim iTemp As Integer

        oAppSettings = m_oAppSettings_HKCU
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
        CheckBox1.Checked = _
           CBool(oAppSettings.GetSetting( _
              S_REG_QUICK_CTL_REN_KEY, _
              "ConvertSpacesToUnderscore", _
              1))
        CheckBox2.Checked = _
           CBool(oAppSettings.GetSetting( _
              S_REG_QUICK_CTL_REN_KEY, _
              "ConvertDotsToUnderscore", _
              1))
        CheckBox3.Checked = _
           CBool(oAppSettings.GetSetting( _
              S_REG_QUICK_CTL_REN_KEY, _
              "ConvertCommasToUnderscore", _
              1))
        CheckBox4.Checked = _
           CBool(oAppSettings.GetSetting( _
              S_REG_QUICK_CTL_REN_KEY, _
              "UseOnlyFirstWords", _
              1))
        CheckBox5.Checked = _
           CBool(oAppSettings.GetSetting( _
              S_REG_QUICK_CTL_REN_KEY, _
              "TitleCase", _
              1))
        iTemp = CInt(oAppSettings.GetSetting( _
                        S_REG_QUICK_CTL_REN_KEY, _
                        "WordsCount", _
                        2))
        ' A word count outside 1 to 10, e.g. 0 or 25, falls back to 2.
        If iTemp < 1 Or iTemp > 10 Then iTemp = 2
        txtWords.Text = iTemp.ToString()
        txtWords.Enabled = CheckBox4.Checked
        oAppSettings = Nothing

    End Sub

    Private Sub SaveDialogSettings()

        Dim oAppSettings As CAppSettings
        Dim lCount As Integer = 0

        ' Text such as "abc" makes CInt fail, so lCount stays 0 and the clamp below turns it into
        ' 2. A failing SaveSetting is skipped silently too.
        On Error Resume Next
        lCount = CInt(txtWords.Text.Trim)
        If lCount < 1 Or lCount > 10 Then lCount = 2

        oAppSettings = m_oAppSettings_HKCU
        With oAppSettings
            ' Booleans are stored as 1/0 to match the CBool reads in LoadDialogSettings.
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
               lCount)
            .SaveSetting(S_REG_QUICK_CTL_REN_KEY, _
               "TitleCase", _
               IIf(CheckBox5.Checked, 1, 0))
        End With

        oAppSettings = Nothing

    End Sub

    ''' <summary>
    ''' Renames every component of a checked type except the root inside one designer transaction,
    ''' so a single Undo reverts the whole batch.
    ''' </summary>
    Private Sub RenameControlsHelper()

        Dim oDT As System.ComponentModel.Design.DesignerTransaction = Nothing
        With m_oDesignerHost
            '//Create the designer transaction, so a simple UNDO operation can undo
            '//multiple recent changes (all the transformations)
            Try

                oDT = .CreateTransaction("Rename Controls in Bulk")

                ' This handler swallows errors, so a failure ends the loop while the renames done
                ' so far are still committed in Finally.
                Try
                    'Rename all the controls on the designer; skip the designer itself (item 0 too)
                    Dim oCtlX As System.ComponentModel.IComponent
                    Dim i As Integer

                    '//Process all controls but the root one and Me, and also make sure this
                    '//control type is in the list provided by the user
                    For i = 1 To .Container.Components.Count - 1
                        ' Index 0 is skipped by the loop; the RootComponent check still guards
                        ' against the root at any other index.
                        oCtlX = .Container.Components.Item(i)
                        '//Make sure we don't touch root component
                        If .RootComponent IsNot oCtlX Then
                            '//Make sure this control type is in the list provided by the
                            '//user
                            If IsControlInList(oCtlX) Then _
                               RenameAControl(oCtlX)
                        End If
                    Next
                Catch
                End Try

            Catch ex As Exception

                Utils.ExceptionMessage("Exception while renaming the controls in bulk.", ex)

            Finally
                If oDT IsNot Nothing Then
                    ' Commit runs on every path, including after errors; the transaction is never
                    ' cancelled here.
                    If Not oDT.Committed Then oDT.Commit()
                End If
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Builds a new name from the control's Text and applies it. Any failure leaves the control
    ''' unchanged. m_colControlNames must exist, because successful renames are added to it.
    ''' </summary>
    Private Sub RenameAControl(ByVal CtlX As System.ComponentModel.IComponent)

        Dim bRetCode As Boolean
        Dim sCaption As String = ""
        Dim sCtlName As String = ""
        Dim sNewName As String = ""

        If CtlX IsNot Nothing Then
            Try
                Dim dhX As New SubsystemDesigner.DesignerHelper
                'Get the text property from the control currently handled
                sCaption = dhX.GetPropertyValue(CtlX, "Text")
                sCtlName = dhX.GetPropertyValue(CtlX, "Name")

                ' An empty result skips NameBuilder and leaves the control unrenamed.
                sNewName = MakeCtlName(sCaption).Trim
                If sNewName.Length > 0 Then _
                   sNewName = (New Standards.NameBuilder( _
                                  m_dteMain, _
                                  m_addinMain, _
                                  m_oAppSettings_HKCU, _
                                  m_oAppSettings_HKLM, _
                                  m_oDbServer, _
                                  m_oWorkspace)). _
                                 GetStdControlName( _
                                    sNewName, _
                                    ComponentModel.TypeDescriptor.GetClassName(CtlX), _
                                    m_iFileType).Trim

                'If something left, go ahead
                If sNewName.Trim.Length > 0 Then
                    'Make sure to not rename to the same name
                    If Not sNewName.Equals(sCtlName) And
                        Not sNewName.ToLower.Equals(sCtlName.ToLower) Then
                        ' This may return "" when no accepted variant exists, which also skips the
                        ' rename.
                        sNewName = GetDesignerValidName(sNewName).Trim
                    End If
                End If

                'Make sure to not rename to the same name
                'If it is determined that we're renaming to the same name, then do nothing
                If sNewName.Trim.Length > 0 Then
                    If Not sNewName.Equals(sCtlName) Then
                        'Set the value on the control name property
                        Try
                            'Let's first try to use the site reference for renaming... This
                            'will update the associated MSBuild INI file
                            Dim siteX As System.ComponentModel.ISite = CtlX.Site
                            If siteX IsNot Nothing Then
                                Try
                                    siteX.Name = sNewName
                                    ' The rename counts as done only if the site reports exactly
                                    ' the requested name; otherwise the property route below is
                                    ' tried.
                                    bRetCode = siteX.Name.Equals(sNewName)
                                Catch
                                End Try
                            End If

                            'If the renaming action with ISite reference failed,
                            'use the Property Browser style setting of the property
                            If Not bRetCode Then
                                ' The return value of this call decides whether the rename is
                                ' recorded.
                                bRetCode = dhX.SetPropertyValue(CtlX, "Name", sNewName, True)
                            End If

                            'If successful, add this to the list
                            If bRetCode Then
                                ' Stored as "old:new", and only for renames that took effect.
                                m_colControlNames.Add(sCtlName & ":" & sNewName)
                            End If

                        Catch ex As Exception
                            Utils.ExceptionMessage("Exception while setting the '" & sCtlName & "' control name", ex)
                        End Try
                    End If
                End If

            Catch
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Matches the exact full type name, ignoring case, against the checked entries, so a type
    ''' derived from Button does not match. If the type name cannot be read, sName stays "" and
    ''' nothing matches.
    ''' </summary>
    Private Function IsControlInList(ByVal ctlX As System.ComponentModel.IComponent) As Boolean

        Dim funcReturn As Boolean
        Dim sName As String = ""

        funcReturn = False
        Try : sName = ComponentModel.TypeDescriptor.GetClassName(ctlX)
        Catch : End Try
        For Each s As String In List1.CheckedItems
            If s.ToLower.Equals(sName.ToLower) Then
                funcReturn = True
                Exit For
            End If
        Next
        Return funcReturn

    End Function

    ''' <summary>
    ''' Turns a caption into the raw name body according to the dialog options; trailing underscores
    ''' are removed at the end.
    ''' </summary>
    Private Function MakeCtlName(ByVal sText As String) As String

        Dim funcReturn As String
        Dim i As Integer
        Dim sChar As String = ""
        Dim lAscC As Integer
        Dim sNewName As String = ""
        Dim sPrevChar As String = ""
        Dim sCurrChar As String = ""
        Dim bIsFirstChar As Boolean
        Dim bStopNow As Boolean
        Dim lVowelCount As Integer

        ' Blank or whitespace-only text yields "", which makes RenameAControl leave the control
        ' alone.
        If sText.Trim.Length = 0 Then
            funcReturn = ""

        Else
            sNewName = ""
            lVowelCount = 0

            'Determine how many words (=first letters of each word) should
            'be considered for generating the name
            Dim nMaxWordCount As Integer
            ' With the option off, the cap of 100 words acts as no limit.
            If CheckBox4.Checked Then

                nMaxWordCount = 2
                Try : nMaxWordCount = CInt(txtWords.Text)
                Catch : End Try
                ' This range is 1 to 100, wider than the 1 to 10 enforced when loading and saving.
                ' Text that is not a number keeps the default of 2.
                If nMaxWordCount <= 0 Or
                   nMaxWordCount > 100 Then nMaxWordCount = 2

            Else : nMaxWordCount = 100
            End If

            bIsFirstChar = True
            ' Each word start (a letter, digit or underscore at the beginning or after a
            ' separator) counts toward nMaxWordCount. The first start beyond the limit ends the
            ' scan and adds nothing. Example with spaces, title case and 2 words on: "save as
            ' file" builds "Save_As_", which is trimmed to "Save_As".
            For i = 1 To sText.Length

                sChar = sText.Substring(i - 1, 1)
                lAscC = Asc(sChar)
                sCurrChar = ""

                ' Only ASCII letters, digits and the underscore pass. Accented letters, symbols
                ' and other punctuation are dropped, and unlike the separators below they do not
                ' start a new word.
                If lAscC >= 48 And lAscC <= 57 Or
                   lAscC >= 65 And lAscC <= 90 Or
                   lAscC >= 97 And lAscC <= 122 Or
                   sChar.Equals("_") Then

                    'Underscores, letters and numbers are fine
                    If bIsFirstChar Then

                        lVowelCount = lVowelCount + 1
                        If lVowelCount > nMaxWordCount Then
                            ' sCurrChar is still empty here, so nothing of the extra word is
                            ' appended before the loop exits.
                            bStopNow = True
                        Else
                            'First letter must be capitalized
                            If CheckBox5.Checked Then
                                ' Only the first character of a word is uppercased and the rest
                                ' keep their case, so "sAVE" becomes "SAVE".
                                sCurrChar = sChar.ToUpper
                            Else
                                sCurrChar = sChar
                            End If
                            bIsFirstChar = False
                        End If

                    Else
                        'We don't care about the rest of the chars if TitleCase is
                        'not set
                        sCurrChar = sChar

                    End If

                ElseIf sChar.Equals(" ") Then
                    ' A separator always begins a new word, even when its option is off; it then
                    ' just vanishes, so "save as" becomes "SaveAs" with title case on. An
                    ' underscore is never emitted right after another one.
                    If CheckBox1.Checked And Not sPrevChar.Equals("_") Then _
                       sCurrChar = "_"
                    bIsFirstChar = True

                ElseIf sChar.Equals(".") Then
                    If CheckBox2.Checked And Not sPrevChar.Equals("_") Then _
                       sCurrChar = "_"
                    bIsFirstChar = True

                ElseIf sChar.Equals(",") Then
                    If CheckBox3.Checked And Not sPrevChar.Equals("_") Then _
                       sCurrChar = "_"
                    bIsFirstChar = True

                ElseIf sChar.Equals("&") Or sChar.Equals("-") Then
                    '//Do nothing here
                End If

                'Add any found chars to the name built
                sNewName = sNewName & sCurrChar

                'Stop looping?
                If bStopNow Then Exit For

                'Save prev char
                sPrevChar = sCurrChar

            Next

            'Clean the name before quitting (make sure we don't have underscore at
            'the end of the name)
            'Do not allow underscores at the end of the name
            funcReturn = sNewName.TrimEnd("_")

        End If
        Return funcReturn

    End Function

    ''' <summary>
    ''' Returns TargetName if the designer's INameCreationService accepts it. Otherwise it strips
    ''' trailing digits and tries the suffixes 1 to 100, e.g. "btnSave2" is tried as "btnSave1",
    ''' "btnSave2" and so on. Returns "" if no variant is accepted or if anything throws, including
    ''' when the service is missing.
    ''' </summary>
    Private Function GetDesignerValidName(ByVal TargetName As String) As String

        Dim S As String = ""
        Dim cA As Char() = New Char() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
        Dim iLen As Integer
        Dim svcNameCreate As System.ComponentModel.Design.Serialization.INameCreationService = Nothing

        Try
            '//Use this instead (use a numbered suffix if name is already in use)
            svcNameCreate = _
               CType(m_oDesignerHost.GetService( _
                        Type.GetType( _
                           "System.ComponentModel.Design.Serialization.INameCreationService,System")), _
                     System.ComponentModel.Design.Serialization.INameCreationService)

            '//First check if the name is valid
            If Not svcNameCreate.IsValidName(TargetName) Then

                ' All trailing digits go, e.g. "lbl12" becomes "lbl" before numbering.
                S = TargetName.TrimEnd(cA)
                For iLen = 1 To 100

                    'Test validity of the name on the service provider
                    If svcNameCreate.IsValidName(S & CStr(iLen).Trim) Then _
                       Return S & CStr(iLen).Trim

                Next

                'If we got here, it means we failed to identify a non-conflicting name,
                'so do not allow this name
                'Always release allocated Objects
                svcNameCreate = Nothing
                GetDesignerValidName = ""

            Else
                GetDesignerValidName = TargetName
            End If

        Catch
            GetDesignerValidName = ""
        End Try

    End Function


    ''' <summary>
    ''' On Error Resume Next keeps a failure in the hint setup from aborting the load.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        'Force MS to trap errors within this event
        On Error Resume Next
        MyBase.OnLoad(e)
        '//Needed for Me.Hints
        Call SetHintVariables()
        Call ClearDescription(-1, -1)

    End Sub

#Region "Overrides"

    Protected Overrides Sub OnClosing( _
       ByVal e As System.ComponentModel.CancelEventArgs)

        ' The timer is stopped before closing so no further Elapsed is queued for the label.
        If oTmrDelayedHint IsNot Nothing Then
            Try : oTmrDelayedHint.Stop()
            Catch : End Try
            oTmrDelayedHint = Nothing
        End If

        ' m_oFormRestore is created in Load; if it is missing, this call throws and the error is
        ' ignored.
        Try
            'Save the position of this window
            m_oFormRestore.SavePosition(Me)
        Catch
            '//MSDN - Don't throw any exceptions in this event
        Finally
            m_oFormRestore = Nothing
        End Try

        Try : MyBase.OnClosing(e)
        Catch
            '//MSDN - Don't throw any exceptions in this event
        End Try

    End Sub

#End Region

#Region "Hint related changes for the QuickControlsRenamer dialog"

    Private Sub txtWords_Enter( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles txtWords.Enter
        lblHint.Text = sHinttxtWords
        ' Selecting all lets typing replace the current count.
        txtWords.SelectAll()
    End Sub

    Private Sub List1_Enter( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles List1.Enter
        lblHint.Text = sHintList1
    End Sub

    Private Sub CheckBox1_Enter( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles CheckBox1.Enter
        lblHint.Text = sHintCheckBox1
    End Sub

    Private Sub CheckBox2_Enter( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles CheckBox2.Enter
        lblHint.Text = sHintCheckBox2
    End Sub

    Private Sub CheckBox3_Enter( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles CheckBox3.Enter
        lblHint.Text = sHintCheckBox3
    End Sub

    Private Sub CheckBox4_Enter( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles CheckBox4.Enter
        lblHint.Text = sHintCheckBox4
    End Sub

    Private Sub CheckBox5_Enter( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles CheckBox5.Enter
        lblHint.Text = sHintCheckBox5
    End Sub


    Private Sub btnRename_Enter( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles btnRename.Enter
        lblHint.Text = sHintbtnRename
    End Sub

    Private Sub btnCancel_Enter( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles btnCancel.Enter
        lblHint.Text = sHintbtnCancel
    End Sub

    Private Sub btnHelp_Enter( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles btnHelp.Enter
        lblHint.Text = sHintbtnHelp
    End Sub


    Private Sub btnStandards_Enter( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) _
    Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

#Region "Hint-related code"

    '/Generic hint setter
    '//This part will delay the hint setting

    Private Sub SetHintVariables()

        'Quick controls renamer dialog
        sHinttxtWords = "Enter here the number of words from the control's 'Text' property " & _
           "used to generate the control's 'Name'."
        sHintList1 = "List of control types found on the active designer that can be renamed " & _
           "according to the defined naming standards."
        sHintCheckBox1 = "Check to convert space characters in the 'Text' property into underscores " & _
           "when generating the control name."
        sHintCheckBox2 = "Check to convert dot characters in the 'Text' property into underscores " & _
           "when generating the control name."
        sHintCheckBox3 = "Check to convert comma characters in the 'Text' property into underscores " & _
           "when generating the control name."
        sHintCheckBox4 = "Check to use a limited number of words from the 'Text' property " & _
           "when generating the control name."
        sHintCheckBox5 = "Check to make sure that every significant word in the generated name " & _
           "is capitalized."
        sHintbtnRename = "Click to close this dialog and start the control renaming operation."
        sHintbtnCancel = "Click to cancel changes and close this dialog."
        sHintbtnHelp = "Click to open this subsystem's online documentation."
        sHintbtnStandards = "Click to review the current naming standard options."

    End Sub


    '//MOUSE MOVE events setting method calls for the form
    Private Sub txtWords_MouseMove( _
       ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles txtWords.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHinttxtWords)
    End Sub

    Private Sub List1_MouseMove( _
       ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles List1.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintList1)
    End Sub

    Private Sub CheckBox1_MouseMove( _
       ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles CheckBox1.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintCheckBox1)
    End Sub

    Private Sub CheckBox2_MouseMove( _
       ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles CheckBox2.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintCheckBox2)
    End Sub

    Private Sub CheckBox3_MouseMove( _
       ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles CheckBox3.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintCheckBox3)
    End Sub

    Private Sub CheckBox4_MouseMove( _
       ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles CheckBox4.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintCheckBox4)
    End Sub

    Private Sub CheckBox5_MouseMove( _
       ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles CheckBox5.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintCheckBox5)
    End Sub

    Private Sub btnRename_MouseMove( _
       ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles btnRename.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintbtnRename)
    End Sub

    Private Sub btnCancel_MouseMove( _
       ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles btnCancel.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintbtnCancel)
    End Sub


    Private Sub btnHelp_MouseMove( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles btnHelp.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintbtnHelp)
    End Sub

    Private Sub btnStandards_MouseMove( _
         ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles btnStandards.MouseMove
        Call SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub


    '//Hint setting wrapper for the less-frequent hint setter
    Private Sub ClearDescription( _
       ByVal X As Integer, _
       ByVal Y As Integer)

        ' Passes no hint, which brings back the default prompt after the delay.
        Call SetDelayedHint(X, Y)

    End Sub

    ''' <summary>
    ''' Restarts a 500 ms countdown only when the hint differs from the pending one. The label
    ''' changes when the timer fires, so passing quickly over controls does not flicker.
    ''' </summary>
    Private Sub SetDelayedHint( _
       ByVal X As Integer, _
       ByVal Y As Integer, _
       Optional ByVal sHint As String = "")

        If ShowDescription(X, Y) Then
            If sHint <> sDelayedHint Then
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New System.Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    oTmrDelayedHint.SynchronizingObject = Me
                End If

                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If

    End Sub

    Private Sub oTmrDelayedHint_Elapsed( _
       ByVal sender As Object, _
       ByVal e As System.Timers.ElapsedEventArgs) _
    Handles oTmrDelayedHint.Elapsed

        'Forces the description to be set from a delayed source
        On Error Resume Next
        ' Stopped at once so the timer fires only once per request.
        oTmrDelayedHint.Stop()
        ' An empty hint, as sent by ClearDescription, restores the default prompt.
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If

    End Sub

    Private lCurrentX As Integer
    Private lCurrentY As Integer
    ''' <summary>
    ''' (-1, -1) always allows an update. Otherwise a repeat of the last coordinates is ignored,
    ''' which filters MouseMove events raised without real movement.
    ''' </summary>
    Private Function ShowDescription( _
       Optional ByVal X As Integer = -1, _
       Optional ByVal Y As Integer = -1) As Boolean

        'Returns true/false if a description should be set
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf lCurrentX = X And lCurrentY = Y Then
            ShowDescription = False
        Else
            lCurrentX = X
            lCurrentY = Y
            ShowDescription = True
        End If

    End Function


#End Region

#End Region

    Private Sub QuickControlsRenamer_Load( _
       ByVal sender As Object, _
       ByVal e As System.EventArgs) Handles MyBase.Load

        'Set the current instance of FormRestore
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        ' Restores the saved window position; StartPosition is Manual, so this placement is kept.
        m_oFormRestore.GetPosition(Me)

    End Sub

    Private Sub Me_MouseMove( _
       ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles MyBase.MouseMove

        ' Moving over the form's background queues the default prompt.
        Call Me.ClearDescription(e.X, e.Y)

    End Sub

#End Region

End Class

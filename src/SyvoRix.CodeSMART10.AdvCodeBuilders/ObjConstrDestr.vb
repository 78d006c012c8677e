' CodeSMART 10's copy of the 2K5 edition's (087) object construction and destruction builder: AdvCodeBuildersEngine starts it and no file of this part held it.
Imports EnvDTE
Imports DraraRen
Imports DAO
Imports SyvoRix.CodeSMART10.Globals
Imports System.Windows.Forms

''' <summary>
''' Dialog that lets the user choose which construction and destruction members to generate for the
''' type at the caret. It then builds the text with a language-specific nested generator and inserts
''' it at the end of that type's body inside one undo step. The choices persist through the HKCU
''' settings object under S_REG_KEY. Control hints in lblHint are shown after a 500 ms delay by a
''' timer.
''' </summary>
Friend Class ObjConstrDestr
    Inherits Form

    'Private variables
    Private Const S_CONSTR_SUMMARY As String = "TODO: Describe this constructor here"
    ''' <summary>
    ''' Shared by both nested generators, which as nested classes can read these private constants.
    ''' The Finalize summary is emitted either as an XML comment or as a plain comment.
    ''' </summary>
    Private Const S_DESTR_SUMMARY As String = "This method will be automatically called by the .NET garbage" & vbNewLine & _
                                              "collector *sometime*"
    Private Const S_ADD_DESTRCODE As String = "Add object (undeterministic) destruction code here"
    Private Const S_ADD_DISPOSECODE As String = "Add object disposal code here"
    Private Const S_ADD_INITCODE As String = "If appropriate, add custom parameters to this constructor and" & vbNewLine & _
                                             "then add here the corresponding extra fields initialization code"
    Private Const S_DISPOSE_REMARKS As String = "This method will *not* be called automatically. You will have" & vbNewLine & _
                                                "to place an explicit call to it (either directly or through" & vbNewLine & _
                                                "IDisposable) in your code when you want to execute the cleanup" & vbNewLine & _
                                                "it performs."
    ''' <summary>
    ''' Subkey under which every option of this dialog is read in Init and written in
    ''' SaveControlsStatus and OnClosing.
    ''' </summary>
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\ObjectConstruction"
    Private m_dteMain As DTE
    Private m_addinMain As AddIn
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    Private m_oDBServer As DbServer
    Private m_Workspace As Workspace
    Private m_oFormRestore As FormRestore
    ''' <summary>
    ''' Set to True only by cmdInsert_Click. GenerateCode reads it after ShowDialog returns to
    ''' decide whether anything is generated.
    ''' </summary>
    Private m_bOK As Boolean
    ''' <summary>
    ''' Count passed in by the caller of Init. A positive value makes cmdInsert_Click show a notice
    ''' before closing.
    ''' </summary>
    Private m_iTimes As Integer
    ''' <summary>
    ''' Document of the insertion point, filled through CheckInsertionPoint. It is later used to
    ''' move the caret to the start of the inserted text.
    ''' </summary>
    Private m_TextDoc As TextDocument
    ''' <summary>
    ''' Type that receives the generated members. Its Name supplies the C# constructor and finalizer
    ''' names, and its body end point is where the text goes.
    ''' </summary>
    Private m_CodeType As CodeType
    Private m_eLanguageType As ELanguageType
    ''' <summary>
    ''' Holds the help session started in Init and used by cmdHelp_Click.
    ''' </summary>
    Private m_oSupp As CSuppGlobal = New CSuppGlobal

    ''' <summary>
    ''' Builds the controls only. No settings or target type exist until Init is called.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " VB.NET Specific Code Generator "

    ''' <summary>
    ''' Produces VB text from the five option flags captured at construction. Each Get method
    ''' returns an empty string when its flag is off, so GetCode only has to concatenate the three
    ''' parts.
    ''' </summary>
    Private Class CGenerateVBCode

        'Private variables
        Private bConstructor As Boolean
        Private bBase As Boolean
        Private iNumber As Integer
        Private bFinalize As Boolean
        Private bDispose As Boolean

        Public Sub New(ByVal bbConstructor As Boolean, ByVal bbBase As Boolean, ByVal iiNumber As Integer, _
                       ByVal bbFinalize As Boolean, ByVal bbDispose As Boolean)

            bConstructor = bbConstructor
            bBase = bbBase
            iNumber = iiNumber
            bFinalize = bbFinalize
            bDispose = bbDispose

        End Sub

        ''' <summary>
        ''' Concatenates constructors, then Finalize, then Dispose, in that fixed order. It
        ''' optionally wraps the whole block in a region labelled "Object construction/destruction"
        ''' with no indent, and always ends with one extra newline.
        ''' </summary>
        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean) As String

            Dim sResult As String

            sResult = GetConstructorCode(GenerateXmlComments) & _
                      GetFinalizeCode(GenerateXmlComments) & _
                      GetDisposeCode(GenerateXmlComments)
            If EncloseInRegion = True Then sResult = Globals_Local.ApplyRegion(sResult, "Object construction/destruction", _
                                                                               ELanguageType.eltVBasic, "")
            sResult &= vbNewLine
            Return sResult

        End Function

        Private Function GetConstructorCode(ByVal GenerateXmlComments As Boolean) As String

            Dim sResult As String
            Dim i As Integer

            sResult = ""
            If bConstructor = False Then Return sResult
            ' With iNumber 0 or less the loop body never runs and the result stays empty, even
            ' when bConstructor is True.
            For i = 1 To iNumber
                sResult &= vbNewLine & _
                           CStr(IIf(GenerateXmlComments = True, Utils.GetXmlComment(S_CONSTR_SUMMARY, "", True), "")) & _
                           "Public Sub New()" & _
                            vbNewLine & _
                            CStr(IIf(bBase = True, vbNewLine & "MyBase.New()" & vbNewLine, "")) & _
                            vbNewLine & _
                            Utils.GetStdComment("TODO: " & S_ADD_INITCODE, True) & vbNewLine & _
                            "End Sub" & vbNewLine
            Next
            Return sResult

        End Function

        ''' <summary>
        ''' Emits an overriding Finalize. Unlike the constructor, it always carries a header: an XML
        ''' summary when requested, otherwise the same text as a plain comment.
        ''' </summary>
        Private Function GetFinalizeCode(ByVal GenerateXmlComments As Boolean) As String

            Dim sResult As String

            sResult = ""
            If bFinalize = False Then Return sResult
            sResult = vbNewLine & CStr(IIf(GenerateXmlComments = True, _
                                      Utils.GetXmlComment(S_DESTR_SUMMARY, "", True), Utils.GetStdComment(S_DESTR_SUMMARY, True))) & _
                      "Protected Overrides Sub Finalize()" & vbNewLine & vbNewLine & _
                      Utils.GetStdComment("TODO: " & S_ADD_DESTRCODE, True) & vbNewLine & _
                      "End Sub" & vbNewLine
            Return sResult

        End Function

        ''' <summary>
        ''' Emits a Dispose that implements IDisposable.Dispose. The interface itself is added
        ''' separately by GenerateCode when the type lacks it.
        ''' </summary>
        Private Function GetDisposeCode(ByVal GenerateXmlComments As Boolean) As String

            Dim sResult As String

            sResult = ""
            If bDispose = False Then Return sResult
            ' The XML form puts the remarks text in the second argument under a fixed summary,
            ' while the plain form emits only the remarks.
            sResult = vbNewLine & CStr(IIf(GenerateXmlComments = True, _
                                      Utils.GetXmlComment("Inherited from IDisposable", S_DISPOSE_REMARKS, True), _
                                      Utils.GetStdComment(S_DISPOSE_REMARKS, True))) & _
                      "Public Sub Dispose() _" & vbNewLine & _
                      "       Implements IDisposable.Dispose" & vbNewLine & _
                      vbNewLine & CStr(IIf(bFinalize = True, "System.GC.SuppressFinalize(Me)" & vbNewLine & vbNewLine, "")) & _
                      Utils.GetStdComment("TODO: " & S_ADD_DISPOSECODE, True) & vbNewLine & _
                      "End Sub" & vbNewLine
            Return sResult

        End Function

    End Class

#End Region

#Region " C# Specific Code Generator "

    ''' <summary>
    ''' C# counterpart of CGenerateVBCode with the same flags. It also needs the class name, because
    ''' C# constructors and finalizers are named after the type, and the indent string for the
    ''' region lines.
    ''' </summary>
    Private Class CGenerateCSCode

        'Private variables
        Private sClassName As String = ""
        Private bConstructor As Boolean
        Private bBase As Boolean
        Private iNumber As Integer
        Private bFinalize As Boolean
        Private bDispose As Boolean
        ''' <summary>
        ''' Indent obtained from Globals_Local.GetCSIndent for the target type. It is passed only to
        ''' ApplyRegion, and SmartFormat in GenerateCode indents the members themselves.
        ''' </summary>
        Private sCSIndent As String = ""

        Public Sub New(ByVal ClassName As String, ByVal bbConstructor As Boolean, ByVal bbBase As Boolean, _
                       ByVal iiNumber As Integer, ByVal bbFinalize As Boolean, ByVal bbDispose As Boolean, ByVal CSIndent As String)

            sClassName = ClassName
            bConstructor = bbConstructor
            bBase = bbBase
            iNumber = iiNumber
            bFinalize = bbFinalize
            bDispose = bbDispose
            sCSIndent = CSIndent

        End Sub

        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal GenerateXmlComments As Boolean) As String

            Dim sResult As String

            sResult = GetConstructorCode(GenerateXmlComments) & _
                      GetFinalizeCode(GenerateXmlComments) & _
                      GetDisposeCode(GenerateXmlComments)
            If EncloseInRegion = True Then sResult = Globals_Local.ApplyRegion(sResult, "Object construction/destruction", _
                                                                               ELanguageType.eltCSharp, sCSIndent)
            sResult &= vbNewLine
            Return sResult

        End Function

        Private Function GetConstructorCode(ByVal GenerateXmlComments As Boolean) As String

            Dim sResult As String
            Dim i As Integer

            sResult = ""
            If bConstructor = False Then Return sResult
            For i = 1 To iNumber
                sResult &= vbNewLine & _
                           CStr(IIf(GenerateXmlComments = True, Utils.GetXmlComment(S_CONSTR_SUMMARY, "", False), "")) & _
                           "public " & sClassName & "()" & CStr(IIf(bBase = True, " : base()", "")) & _
                            vbNewLine & _
                            "{" & vbNewLine & _
                            Utils.GetStdComment("TODO: " & S_ADD_INITCODE, False) & _
                            "}" & vbNewLine
            Next
            Return sResult

        End Function

        Private Function GetFinalizeCode(ByVal GenerateXmlComments As Boolean) As String

            Dim sResult As String

            sResult = ""
            If bFinalize = False Then Return sResult
            sResult = vbNewLine & CStr(IIf(GenerateXmlComments = True, _
                                      Utils.GetXmlComment(S_DESTR_SUMMARY, "", False), Utils.GetStdComment(S_DESTR_SUMMARY, False))) & _
                      "~" & sClassName & "()" & vbNewLine & _
                      "{" & vbNewLine & _
                      Utils.GetStdComment("TODO: " & S_ADD_DESTRCODE, False) & vbNewLine & _
                      "}" & vbNewLine
            Return sResult

        End Function

        Private Function GetDisposeCode(ByVal GenerateXmlComments As Boolean) As String

            Dim sResult As String

            sResult = ""
            If bDispose = False Then Return sResult
            ' Dispose is emitted as a plain public method. The IDisposable interface is attached
            ' to the class by GenerateCode through AddInterfaceCS.
            sResult = vbNewLine & CStr(IIf(GenerateXmlComments = True, _
                                      Utils.GetXmlComment("Inherited from IDisposable", S_DISPOSE_REMARKS, False), _
                                      Utils.GetStdComment(S_DISPOSE_REMARKS, False))) & _
                      "public void Dispose()" & vbNewLine & _
                      "{" & vbNewLine & _
                      CStr(IIf(bFinalize = True, "System.GC.SuppressFinalize(this);" & vbNewLine & vbNewLine, "")) & _
                      Utils.GetStdComment("TODO: " & S_ADD_DISPOSECODE, False) & _
                      "}" & vbNewLine
            Return sResult

        End Function

    End Class

#End Region

    ''' <summary>
    ''' Init must run before GenerateCode, since GenerateCode relies on the active type, text
    ''' document and HKCU settings object that Init stores. Init returns True only when the caret is
    ''' inside a valid type. Taking the Exit Function path leaves the Boolean default, so it returns
    ''' False.
    ''' </summary>
    Public Function Init(ByVal DteObject As DTE, ByVal AddinObject As AddIn, _
                         ByVal AppSettingsObject_HKCU As CAppSettings, ByVal AppSettingsObject_HKLM As CAppSettings, _
                         ByVal oDBServer As DbServer, ByVal oWorkspace As Workspace, _
                         ByVal iTimes As Integer) As Boolean

        Dim oMember As CodeType = Nothing
        Dim ocs As CodeNamespace = Nothing

        m_iTimes = iTimes

        'Save the parameters
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDBServer = oDBServer
        m_Workspace = oWorkspace

        'Init the Html Help settings for this session
        m_oSupp.InitHtmlHelp()

        'Check for valid insertion point
        If Globals_Local.CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oMember, ocs, True, True, False) = False Then Exit Function
        ' Enums, modules, structures and interfaces are rejected. Only the remaining kinds, such
        ' as classes, reach the generators.
        Select Case oMember.Kind
            Case vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementModule, vsCMElement.vsCMElementStruct, vsCMElement.vsCMElementInterface
                MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
                Return False
        End Select
        m_CodeType = oMember

        'Load saved options
        With m_oAppSettings_HKCU
            ckbConstructor.Checked = CBool(.GetSetting(S_REG_KEY, "AddConstructors", 1))
            ' A stored value that cannot be converted, or that the numeric control rejects as out
            ' of range, falls back to 1.
            Try : dmnNumber.Value = CDec(.GetSetting(S_REG_KEY, "NoOfConstructors", 1))
            Catch : dmnNumber.Value = 1 : End Try
            ckbBase.Checked = CBool(.GetSetting(S_REG_KEY, "CallBaseTypeConstructor", 1))
            ckbFinalize.Checked = CBool(.GetSetting(S_REG_KEY, "Finalize", 1))
            ckbDispose.Checked = CBool(.GetSetting(S_REG_KEY, "Dispose", 1))
            chkGenerateComments.Checked = CBool(.GetSetting(S_REG_KEY, "GenerateXMLComments", 1))
            chkEncloseTheInsertedTextInARegion.Checked = CBool(.GetSetting(S_REG_KEY, "EncloseInRegion", 1))
        End With

        Return True

    End Function

    ''' <summary>
    ''' Runs the whole flow in a fixed order. It refreshes the Insert button, adapts the region
    ''' caption to the language, and shows the dialog modally. Only if Insert was pressed does it
    ''' save the options, build the text and insert it.
    ''' </summary>
    Public Sub GenerateCode(ByVal eeLanguageType As ELanguageType)

        Dim sCode As String
        Dim o As CGenerateVBCode
        Dim c As CGenerateCSCode

        m_eLanguageType = eeLanguageType
        ' Called before the dialog opens so the Insert button matches the option values loaded by
        ' Init.
        UpdateInsert()
        Select Case eeLanguageType
            Case ELanguageType.eltVBasic : chkEncloseTheInsertedTextInARegion.Text = _
                    "&Enclose generated code between #Region / #End Region"
            Case ELanguageType.eltCSharp : chkEncloseTheInsertedTextInARegion.Text = _
                    "&Enclose generated code between #region / #endregion"
        End Select
        ' ShowDialog blocks until cmdInsert_Click or cmdCancel_Click closes the form. OnClosing
        ' has already saved the settings by the time it returns.
        ShowDialog()
        If m_bOK = False Then Exit Sub

        'Save current options
        SaveControlsStatus()

        'Generate the code for the requested language
        sCode = ""
        Select Case eeLanguageType
            Case ELanguageType.eltVBasic
                o = New CGenerateVBCode(ckbConstructor.Checked, ckbBase.Checked, CInt(dmnNumber.Value), _
                                        ckbFinalize.Checked, ckbDispose.Checked)
                sCode = o.GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked)
            Case ELanguageType.eltCSharp
                ' The C# generator needs the type name and the indent computed for the target
                ' type. The VB generator needs neither.
                c = New CGenerateCSCode(m_CodeType.Name, ckbConstructor.Checked, ckbBase.Checked, _
                                        CInt(dmnNumber.Value), ckbFinalize.Checked, ckbDispose.Checked, _
                                        Globals_Local.GetCSIndent(m_CodeType, Nothing))
                sCode = c.GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked)
            Case ELanguageType.eltCPP
                sCode = ""
        End Select

        'Insert code at destination

        'Do not throw any exceptions to Visual Studio. Just exit gracefully
        Dim ep1 As EditPoint = Nothing
        Dim ep As EditPoint = Nothing
        Dim iLine As Integer

        Try

            'Open undo context
            m_dteMain.UndoContext.Open("Implement object construction and destruction for: " & m_CodeType.Name, False)

            'Insert the code
            Select Case m_eLanguageType

                Case ELanguageType.eltCSharp

                    ' The interface is added only when Dispose is requested and TypeHasInterface
                    ' does not already find IDisposable, which avoids declaring it twice. The cast
                    ' assumes the target is a CodeClass; Init has already rejected structs and
                    ' interfaces.
                    If ckbDispose.Checked = True AndAlso Globals_Local.TypeHasInterface(m_CodeType, "IDisposable", True, False) = False Then Globals_Local.AddInterfaceCS(CType(m_CodeType, CodeClass), "IDisposable")
                    ' The body end point is the last line of the class body. Recording its line
                    ' before inserting marks where the new text will begin.
                    ep1 = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint()
                    iLine = ep1.Line
                    ' A separate edit point performs the insertion, so ep1 keeps the start
                    ' reference while ep advances past the inserted text. Together they delimit
                    ' the range that SmartFormat later works on.
                    ep = ep1.CreateEditPoint()
                    ep.StartOfLine()
                    ep.Insert(sCode)

                Case ELanguageType.eltVBasic

                    ' In VB, an Implements line must sit at the top of the type body, so it is
                    ' inserted at the first body line. Because it goes above the end point, it
                    ' does not shift the range captured afterwards.
                    If ckbDispose.Checked = True AndAlso Globals_Local.TypeHasInterface(m_CodeType, "IDisposable", True, False) = False Then
                        ep1 = Globals_Local.VBGetFirstBodyLine(m_CodeType)
                        ep1.StartOfLine()
                        ep1.Insert("Implements System.IDisposable" & System.Environment.NewLine)
                    End If
                    ' ep1 is re-created here because the Implements branch reused it for a
                    ' different position.
                    ep1 = m_CodeType.GetEndPoint(vsCMPart.vsCMPartBody).CreateEditPoint()
                    iLine = ep1.Line
                    ep = ep1.CreateEditPoint()
                    ep.StartOfLine()
                    ep.Insert(sCode)

                ' For C++ nothing is inserted and ep1 stays Nothing, so the formatting step throws
                ' and the Catch reports it and ends the method. The undo context is still closed.
                Case ELanguageType.eltCPP

            End Select

            'Indent the code
            ep1.MoveToLineAndOffset(iLine, 1)
            ep1.SmartFormat(ep)

            'Place cursor at the beginning of the inserted text
            Dim tsSelection As TextSelection
            tsSelection = m_TextDoc.Selection
            ' Leaves the caret at the first inserted line, and TryToShow scrolls so that line
            ' appears centered in the editor.
            tsSelection.MoveToLineAndOffset(iLine, 1, False)
            tsSelection.ActivePoint.TryToShow(vsPaneShowHow.vsPaneShowCentered)

        Catch ex As Exception

            'Do not throw exceptions to Visual Studio
            Utils.ExceptionMessage("Exception while inserting the generated code.", ex)
            Exit Sub

        Finally

            'Close the undo context
            m_dteMain.UndoContext.Close()

        End Try

    End Sub

    'Change the state of other controls if Constructor is checked/unchecked
    Private Sub ckbConstructor_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ckbConstructor.CheckedChanged

        ' Base-call and count controls only matter for constructors, so they are disabled along
        ' with the constructor option.
        ckbBase.Enabled = ckbConstructor.Checked
        lblNumber.Enabled = ckbConstructor.Checked
        dmnNumber.Enabled = ckbConstructor.Checked
        UpdateInsert()

    End Sub

    'Exit
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click

        'Exit without doing anything
        m_bOK = False
        Me.Close()

    End Sub

    'Insert code and exit
    Private Sub cmdInsert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInsert.Click

        Dim oSupp As CSuppGlobal = New CSuppGlobal
        If m_iTimes > 0 Then oSupp.ShowWarning("This feature is available two times per session in the evaluation version.")
        m_bOK = True
        Me.Close()

    End Sub

    'Activate/Deactivate insert
    Private Sub UpdateInsert()

        ' Insert stays enabled while at least one member would be generated. For example, with
        ' constructors checked but a count of 0, and Finalize and Dispose unchecked, the
        ' expression is False and the button is disabled.
        cmdInsert.Enabled = (ckbConstructor.Checked = True And Not (dmnNumber.Value = 0)) Or _
                             ckbFinalize.Checked = True Or _
                            ckbDispose.Checked = True

    End Sub

    'Changed Finalize
    Private Sub ckbFinalize_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ckbFinalize.CheckedChanged
        UpdateInsert()
    End Sub

    'Changed Dispose
    Private Sub ckbDispose_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ckbDispose.CheckedChanged
        UpdateInsert()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click

        'Show help
        Try
            ' Uses the help session that Init started through m_oSupp.InitHtmlHelp. Without Init,
            ' the call is expected to fail and be reported by the Catch.
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_ObjConstruction.htm")
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try

    End Sub

    Private Sub dmnNumber_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles dmnNumber.Enter
        ' Focus shows the hint at once rather than through the delayed timer. Selecting all the
        ' text lets typed digits replace the current count.
        lblHint.Text = sHintdmnNumber
        dmnNumber.Select(0, dmnNumber.Text.Length)
    End Sub

    ''' <summary>
    ''' Writes the options to the HKCU settings object after an accepted dialog, using the same keys
    ''' that Init reads back on the next run.
    ''' </summary>
    Private Sub SaveControlsStatus()

        With m_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "AddConstructors", IIf(ckbConstructor.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "NoOfConstructors", dmnNumber.Value)
            .SaveSetting(S_REG_KEY, "CallBaseTypeConstructor", IIf(ckbBase.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Finalize", IIf(ckbFinalize.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "Dispose", IIf(ckbDispose.Checked = True, 1, 0))
            .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked = True, 1, 0))
        End With

    End Sub

#Region " Form Overrides "

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Errors raised here are skipped. That includes errors from the Load handler that
        ' MyBase.OnLoad runs to restore the form position.
        On Error Resume Next
        MyBase.OnLoad(e)
        ' Hint texts must be filled before any hint can appear. ClearDescription(-1, -1) then
        ' always passes ShowDescription and queues the default prompt.
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' The timer is stopped and released first, so no pending Elapsed event can write to
        ' lblHint after the form starts closing.
        If Not oTmrDelayedHint Is Nothing Then
            Try
                oTmrDelayedHint.Stop()
            Catch
            End Try
            oTmrDelayedHint = Nothing
        End If

        'Save last position
        Try
            m_oFormRestore.SavePosition(Me)
        Catch
        End Try
        ' Releasing the FormRestore object means each showing relies on ObjConstrDestr_Load to
        ' create a new one.
        m_oFormRestore = Nothing

        'Store last parameters
        If Not m_oAppSettings_HKCU Is Nothing Then
            ' Every option is saved on any close, whether through Insert, Cancel or the window
            ' frame. A failed write is ignored so closing is never blocked.
            With m_oAppSettings_HKCU
                Try
                    .SaveSetting(S_REG_KEY, "AddConstructors", IIf(ckbConstructor.Checked = True, 1, 0))
                    .SaveSetting(S_REG_KEY, "NoOfConstructors", dmnNumber.Value)
                    .SaveSetting(S_REG_KEY, "CallBaseTypeConstructor", IIf(ckbBase.Checked = True, 1, 0))
                    .SaveSetting(S_REG_KEY, "Finalize", IIf(ckbFinalize.Checked = True, 1, 0))
                    .SaveSetting(S_REG_KEY, "Dispose", IIf(ckbDispose.Checked = True, 1, 0))
                    .SaveSetting(S_REG_KEY, "GenerateXMLComments", IIf(chkGenerateComments.Checked = True, 1, 0))
                    .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked = True, 1, 0))
                Catch
                End Try
            End With
        End If

        Try
            MyBase.OnClosing(e)
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region " Dynamic Help "

    ''' <summary>
    ''' Hint texts, filled by SetHintVariables when the form loads. The Enter handlers show them
    ''' immediately, and the MouseMove handlers show them through SetDelayedHint.
    ''' </summary>
    Private sHintdmnNumber As String
    Private sHintckbConstructor As String
    Private sHintckbFinalize As String
    Private sHintckbDispose As String
    Private sHintchkGenerateComments As String
    Private sHintchkEncloseTheInsertedTextInARegion As String
    Private sHintcmdHelp As String
    Private sHintcmdCancel As String
    Private sHintcmdInsert As String
    Private sHintckbBase As String
    Private sHintbtnStandards As String

    Private Sub ckbConstructor_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles ckbConstructor.Enter
        lblHint.Text = sHintckbConstructor
    End Sub
    Private Sub ckbFinalize_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles ckbFinalize.Enter
        lblHint.Text = sHintckbFinalize
    End Sub
    Private Sub ckbDispose_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles ckbDispose.Enter
        lblHint.Text = sHintckbDispose
    End Sub
    Private Sub chkGenerateComments_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub
    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub
    Private Sub cmdHelp_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Enter
        lblHint.Text = sHintcmdHelp
    End Sub
    Private Sub cmdCancel_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Enter
        lblHint.Text = sHintcmdCancel
    End Sub
    Private Sub cmdInsert_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInsert.Enter
        lblHint.Text = sHintcmdInsert
    End Sub
    Private Sub ckbBase_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles ckbBase.Enter
        lblHint.Text = sHintckbBase
    End Sub
    Private Sub btnStandards_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStandards.Click
        Try
            Dim oSM As Standards.StandardsManager
            oSM = New Standards.StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, _
                                                 m_oAppSettings_HKLM, m_oDBServer, m_Workspace)
            oSM.ShowManager()
            oSM = Nothing
        Catch ex As Exception
            Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try
    End Sub
    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles btnStandards.Enter
        lblHint.Text = sHintbtnStandards
    End Sub

    ''' <summary>
    ''' WithEvents lets oTmrDelayedHint_Elapsed handle the timer. The timer is created lazily by
    ''' SetDelayedHint and discarded in OnClosing.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Hint waiting to be shown when the timer elapses. Comparing against it keeps repeated moves
    ''' over the same control from restarting the delay.
    ''' </summary>
    Private sDelayedHint As String

    Private Sub SetHintVariables()

        sHintdmnNumber = "Enter here the number of basic constructor" & _
                         " methods that you want to provide for the active type."
        sHintckbConstructor = "Check this option if you want to provide basic constructor methods for the active type."
        sHintckbFinalize = "Check this option if you want the active type to implement the 'Finalize' method."
        sHintckbDispose = "Check this option if you want the active type to implement the 'Dispose' method."
        sHintchkGenerateComments = "Check this option if you want to also have XML" & _
                                   " descriptive comments generated by CodeSMART."
        sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."
        sHintcmdHelp = "Click to open this subsystem's online documentation."
        sHintcmdCancel = "Click to cancel changes and close this dialog."
        sHintcmdInsert = "Click to close this dialog and insert the generated code into the active document window."
        sHintckbBase = "Check this option if you want each constructor to call the corresponding base type constructor."
        sHintbtnStandards = "Click to review the current naming standards used when generating the code."

    End Sub
    Private Sub dmnNumber_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dmnNumber.MouseMove
        SetDelayedHint(e.X, e.Y, sHintdmnNumber)
    End Sub
    Private Sub ckbConstructor_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbConstructor.MouseMove
        SetDelayedHint(e.X, e.Y, sHintckbConstructor)
    End Sub
    Private Sub ckbFinalize_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbFinalize.MouseMove
        SetDelayedHint(e.X, e.Y, sHintckbFinalize)
    End Sub
    Private Sub ckbDispose_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbDispose.MouseMove
        SetDelayedHint(e.X, e.Y, sHintckbDispose)
    End Sub
    Private Sub chkGenerateComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateComments.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkGenerateComments)
    End Sub
    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEncloseTheInsertedTextInARegion.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEncloseTheInsertedTextInARegion)
    End Sub
    Private Sub cmdHelp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdHelp.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdHelp)
    End Sub
    Private Sub cmdCancel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCancel.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdCancel)
    End Sub
    Private Sub cmdInsert_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdInsert.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdInsert)
    End Sub
    Private Sub ckbBase_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ckbBase.MouseMove
        SetDelayedHint(e.X, e.Y, sHintckbBase)
    End Sub
    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Restarts a 500 ms countdown only when the requested hint differs from the pending one.
    ''' Moving across a control therefore shows its text half a second after entering it. Staying on
    ''' the same control does not reset the wait.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, _
                               Optional ByVal sHint As String = "Select or move your mouse over a setting to see a quick explanation here.")


        If ShowDescription(X, Y) = False Then Exit Sub
        If sHint <> sDelayedHint Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' Setting SynchronizingObject to the form makes Elapsed run on the UI thread,
                ' where lblHint can be updated.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping on the first tick makes each countdown fire once.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            lblHint.Text = sDelayedHint
        Else
            lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        End If
    End Sub

    ''' <summary>
    ''' Filters out MouseMove events that repeat the last position. The last position is kept in
    ''' Static locals that belong to this form instance. The pair (-1, -1) always returns True and
    ''' leaves the stored position unchanged, so the default prompt can be forced from OnLoad.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        Static X_old As Integer
        Static Y_old As Integer

        If X = -1 And Y = -1 Then
            'Show description
            Return True
        ElseIf X_old = X And Y_old = Y Then
            'Nothing
            Return False
        Else
            X_old = X
            Y_old = Y
            'Show description
            Return True
        End If

    End Function

    Private Sub ObjConstrDestr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The FormRestore object is created here rather than in Init, because OnClosing discards
        ' it after saving the position.
        m_oFormRestore = New FormRestore(m_oAppSettings_HKCU, m_dteMain)
        m_oFormRestore.GetPosition(Me)
    End Sub

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Moving over the form surface outside the controls returns the hint area to the default
        ' prompt.
        ClearDescription(e.X, e.Y)
    End Sub

#End Region

End Class

' Expands a word typed in the Visual Studio editor into a stored code snippet, using per-language
' alias tables read from a DAO database. Construction first reads the trigger and enable settings.
' It then upgrades the "Languages" table when needed and fills m_items, keyed by language ID, with
' each language's file extensions and its map from alias to "MacroID_Code". At edit time a caller
' runs GetLastWordEx first, which records the word left of the caret, its position, its
' indentation and a cache for the comment check. GetAutoTextBodyIfAny, HiglightLastAT and the
' FormatCodeString methods then read that shared state, so calling them out of order uses a stale
' or empty word. The tooltip service and the marker engine show and clear a hint over the word,
' and ShowManager opens the management window.
Imports DraraRen
Imports WelmeVia
Imports EnvDTE
Imports EnvDTE80
Imports SyvoRix.CodeSMART10.Utility
Imports SyvoRix.VS10X.CS10Support
Imports SyvoRix.VS10X.Common.Xout
Imports Microsoft.VisualStudio.TextManager.Interop
Imports SyvoRix.CodeSMART10.Standards
Imports System.Text.RegularExpressions

Namespace SubsystemAutoText

Partial Public Class AutoText

    ''' <summary>
    ''' The flag matches the seek parameter of ShowManager; the only place that raises this event,
    ''' the OpenManagerAsked handler, passes True.
    ''' </summary>
    Public Delegate Sub ShowAutoTextManagerEventHandler(ByVal seek as Boolean)
    Public Event ShowAutoTextManager As ShowAutoTextManagerEventHandler

#Region " Class Data "

    ''' <summary>
    ''' Settings section holding the EnableAutoText, AllowInComments and UseShiftTab values read by
    ''' LoadAutoTextKeys.
    ''' </summary>
    Private Const S_AUTOTEXT_REG_KEY As String = "AutoText"
    ''' <summary>
    ''' Separates the macro ID from the snippet body in each alias value. The ID is cut at the first
    ''' "_", so the body may contain underscores but the ID may not; "12_Dim x_y" splits into 12 and
    ''' "Dim x_y".
    ''' </summary>
    Private Const S_SEP As String = "_"

    Private m_dteMain As DTE2
    Private m_addinMain As AddIn
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oAppSettings_HKLM As CAppSettings
    Private m_oDbServer As Globals.DbServer
    Private m_oWorkspace As DAO.Workspace
    Private m_codeEngine As CCodeEngine
    ''' <summary>
    ''' Zero-based index where the captured word starts within the text left of the caret.
    ''' GetLastWordEx resets it to 0 on every call.
    ''' </summary>
    Private m_iWordCharOffset As Integer
    ''' <summary>
    ''' Highest column index used in m_AutoTextKeys; the entries fill columns 1 to 15.
    ''' </summary>
    Private Const KEYS_COUNT As Integer = 15
    ''' <summary>
    ''' Row 1 holds a trigger character and row 2 holds "1" or "0" for whether that trigger is on.
    ''' Index 0 in both dimensions is allocated but left empty.
    ''' </summary>
    Private m_AutoTextKeys(,) As String
    ''' <summary>
    ''' Whitespace appended after every CRLF of a formatted snippet, so that continuation lines line
    ''' up under the column where the alias started.
    ''' </summary>
    Private m_sIndentChars As String = ""
    ''' <summary>
    ''' Word captured by GetLastWordEx; an empty value means no expansion is possible.
    ''' </summary>
    Private m_sLastWord As String = ""
    ''' <summary>
    ''' One-based line and column of the first character of m_sLastWord, together with the document
    ''' it was found in. HiglightLastAT uses these to place its marker.
    ''' </summary>
    Private m_iLastWordStartLine As Integer
    Private m_iLastWordStartCol As Integer
    Private m_tdLastWord As TextDocument
    Private m_oUtils As New SyvoRix.CodeSMART10.Utility.Utils

#End Region

    ''' <summary>
    ''' Stores the host objects before loading anything, because both loaders depend on them.
    ''' LoadAutoTextKeys reads the HKCU settings. LoadAutoTextItems opens the database, upgrades it
    ''' if needed, and rebuilds m_items.
    ''' </summary>
    Public Sub New(ByVal DteObject As DTE2, _
                   ByVal AddinObject As AddIn, _
                   ByVal AppSettingsObject_HKCU As CAppSettings, _
                   ByVal AppSettingsObject_HKLM As CAppSettings, _
                   ByVal DbServerObject As Globals.DbServer, _
                   ByVal WorkspaceObject As DAO.Workspace, _
                   ByVal oCodeEngine As CCodeEngine)

        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_oDbServer = DbServerObject
        m_oWorkspace = WorkspaceObject
        m_codeEngine = oCodeEngine

        ' Shared helper that maps an EnvDTE TextDocument to the IVsTextView required by the
        ' tooltip service.
        _envDteToVsip = VtenGoodies.EnvDteToVsip.Instance

        LoadAutoTextKeys()
        LoadAutoTextItems()

    End Sub

    ''' <summary>
    ''' On Error Resume Next lets shutdown continue past any failure. Nothing here reloads m_items,
    ''' so alias lookups made after shutdown find no languages.
    ''' </summary>
    Public Sub Shutdown()
        On Error Resume Next

        m_oUtils = Nothing
        m_items = Nothing

    End Sub


#Region " AutoText ToolTip support "

    Private _envDteToVsip As VtenGoodies.EnvDteToVsip

    ''' <summary>
    ''' The word shown in the tooltip, kept apart from m_sLastWord. ShowManager(seek:=True) uses it
    ''' to open the manager on that alias.
    ''' </summary>
    Private _lastWord As String


    ''' <summary>
    ''' Fetched lazily from the host's service provider. It is declared WithEvents so that its
    ''' OpenManagerAsked event reaches the handler below.
    ''' </summary>
    Private WithEvents _autoTextTTController As AutoTextTTControllerService = Nothing

    ''' <summary>
    ''' Resolves the controller, the active text document and its view in that order, logging and
    ''' returning at the first one that is missing. The empty Catch swallows any other failure, for
    ''' example a missing ActiveDocument, without logging.
    ''' </summary>
    Public Sub ShowTipWindow(ByVal TipText As String, ByVal LastWord As String, ByVal CodeWindowHandle As Int32)
        Try
            If _autoTextTTController Is Nothing Then
                _GetAutoTextTTControllerService()
            End If
            If _autoTextTTController Is Nothing Then
                LogExc("AutoText.ShowTipWindow: _autoTextTTController is null", Nothing)
                Exit Sub
            End If

            Dim activeTextDocument As TextDocument = TryCast(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)

            If activeTextDocument Is Nothing Then
                LogExc("AutoText.ShowTipWindow: activeTextDocument is null", Nothing)
                Exit Sub
            End If

            Dim vstextView As IVsTextView = _envDteToVsip.GetVsTextView(activeTextDocument)
            If vstextView Is Nothing Then
                LogExc("AutoText.ShowTipWindow: vstextView is null", Nothing)
                Exit Sub
            End If
            ' Saved before the tip is shown, so that a request to open the manager from the tip
            ' can seek this word.
            _lastWord = LastWord
            ' The Boolean passed to ShowTT is simply the current UseShiftTab setting.
            If m_bUseShiftTab Then
                _autoTextTTController.ShowTT(vstextView,TipText,True)
            Else
                _autoTextTTController.ShowTT(vstextView, TipText, False)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Casts the DTE object to the OLE service provider interface, wraps it in a managed
    ''' ServiceProvider, and asks for the service registered under SID_AutoTextTTControllerService.
    ''' Once the result is non-null it is cached in _autoTextTTController and returned without a new
    ''' query. Failures are logged and leave Nothing, so each caller checks the field again.
    ''' </summary>
    Private Function _GetAutoTextTTControllerService() As AutoTextTTControllerService
        If _autoTextTTController Is Nothing Then
            Try
                Dim sp As IServiceProvider = Nothing
                Dim oleSp As Microsoft.VisualStudio.OLE.Interop.IServiceProvider = Nothing
                oleSp = CType(m_dteMain, Microsoft.VisualStudio.OLE.Interop.IServiceProvider)
                If oleSp IsNot Nothing Then
                    sp = New Microsoft.VisualStudio.Shell.ServiceProvider(oleSp)

                    If sp IsNot Nothing Then
                        _autoTextTTController = TryCast(sp.GetService(GetType(SID_AutoTextTTControllerService)), AutoTextTTControllerService)
                    End If
                End If
            Catch ex As Exception
                LogExc("Problem in _GetAutoTextTTControllerService", ex)
            End Try
        End If
        Return _autoTextTTController
    End Function


    ''' <summary>
    ''' Hides the tip and its highlight first, then asks subscribers to open the manager on the
    ''' stored word.
    ''' </summary>
    Private Sub _autoTextTTController_OpenManagerAsked(sender as object, e As EventArgs) _
    Handles _autoTextTTController.OpenManagerAsked
        HideTipWindow()
        RaiseEvent ShowAutoTextManager(True)
    End Sub

    ''' <summary>
    ''' Mirrors ShowTipWindow but hides the tip and then clears the marker highlight. When the view
    ''' cannot be resolved it returns quietly, and the highlight stays in place.
    ''' </summary>
    Public Sub HideTipWindow()
        Try
            If _autoTextTTController Is Nothing Then
                _GetAutoTextTTControllerService()
            End If

            If _autoTextTTController Is Nothing Then
                LogExc("AutoText.ShowTipWindow: _autoTextTTController is null", Nothing)
                Exit Sub
            End If

            Dim activeTextDocument As TextDocument = TryCast(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)

            If activeTextDocument Is Nothing Then
                LogExc("AutoText.HideTipWindow: activeTextDocument is null", Nothing)
                Exit Sub
            End If

            Dim vstextView As IVsTextView = _envDteToVsip.GetVsTextView(activeTextDocument)
            If vstextView Is Nothing Then
                Exit Sub
            End If

            _autoTextTTController.HideTT(vstextView)
            ClearHighlights()
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Created on first use in HiglightLastAT. m_bMarked becomes True after the first highlight, so
    ''' ClearHighlights only touches the engine once it exists.
    ''' </summary>
    Private WithEvents m_oMarkerServerEngine As SyvoRix.CodeSMART10.MarkerServer.Engine = Nothing
    Private m_bMarked As Boolean = False

#End Region

    Public Property LastWord() As String
        Get
            Return m_sLastWord
        End Get
        Set(ByVal Value As String)
            m_sLastWord = Value
        End Set
    End Property

    Public ReadOnly Property WordCharOffset() As Integer
        Get
            Return m_iWordCharOffset
        End Get
    End Property

    ''' <summary>
    ''' Snapshot of the text left of the caret, with its line and offset, taken by GetLastWordEx.
    ''' InComment uses it later, and it is filled only while expansion is blocked inside comments.
    ''' </summary>
    Private m_cacheLineString As String = ""
    Private m_cacheLine As Integer
    Private m_cacheOffset As Integer

    ''' <summary>
    ''' Returns the snippet body for m_sLastWord in this document's language and sets MacroID, or
    ''' returns "" with MacroID 0. It depends on GetLastWordEx having run first, both for the word
    ''' and for the comment cache. The Static locals keep the previous word, output and ID across
    ''' calls.
    ''' </summary>
    Public Function GetAutoTextBodyIfAny(ByVal DocX As EnvDTE.Document, ByRef MacroID As Integer) As String

        Dim iLine As Integer
        Dim sOut As String
        Dim sFileExt As String = ""
        Dim sAlias As String = ""

        Static sLastInputWord As String = ""
        Static sLastOutput As String = ""
        Static iLastLine As Integer
        Static sLastFileExt As String = ""
        Static iLastMacroID As Integer

        ' Zero is what the caller sees whenever no alias applies.
        MacroID = 0
        If m_sLastWord.Length = 0 Then
            sOut = ""

        Else
            ' An empty extension, for example a document with no project item name, gives no
            ' expansion.
            sFileExt = GetFileExtension(DocX).ToLower
            If sFileExt.Length = 0 Then
                sOut = ""
            ElseIf sLastInputWord = m_sLastWord AndAlso sLastFileExt = sFileExt Then
                MacroID = iLastMacroID
                sOut = sLastOutput
            Else
                Try
                    sAlias = ""
                    ' Only the first language whose extension set contains the extension is
                    ' searched. A missing alias makes the Hashtable indexer return Nothing, and
                    ' the ToString call throws; the empty Catch then leaves sAlias as "" and also
                    ' ends the loop.
                    For Each item As LangItem In m_items.Values
                        If item.Extensions.Contains(sFileExt) Then
                            sAlias = item.Aliases(m_sLastWord.ToLower).ToString
                            Exit For
                        End If
                    Next
                Catch
                End Try
                If sAlias.Length = 0 Then
                    sOut = ""
                ElseIf Not m_bEnabledInComments AndAlso InComment(DocX, m_cacheLineString, m_cacheLine, m_cacheOffset) Then
                    sOut = ""
                Else
                    ' For the stored value "12_Dim x", IndexOf("_") is 2, so the ID is "12" and
                    ' the body starts at index 3, giving "Dim x".
                    MacroID = CInt(sAlias.Substring(0, sAlias.IndexOf(S_SEP)))
                    iLastMacroID = MacroID
                    sLastOutput = sAlias.Substring(sAlias.IndexOf(S_SEP) + 1)
                    iLastLine = iLine
                    sLastInputWord = m_sLastWord
                    sOut = sLastOutput
                End If
                
            End If

        End If

        Return sOut

    End Function


    Public Sub ClearHighlights()
        If m_bMarked Then
            m_oMarkerServerEngine.ClearAllMarkers()
        End If
    End Sub

    Public Sub HiglightLastAT()
        If m_oMarkerServerEngine Is Nothing Then
            m_oMarkerServerEngine = New SyvoRix.CodeSMART10.MarkerServer.Engine()
            m_oMarkerServerEngine.Init(m_dteMain, SyvoRix.CodeSMART10.MarkerServer.CsMarkerType.CsMarkerTypeAutoText)
        End If
        m_oMarkerServerEngine.Mark(m_tdLastWord, m_iLastWordStartLine - 1, m_iLastWordStartCol - 1, m_iLastWordStartLine - 1, m_iLastWordStartCol + m_sLastWord.Length - 1)
        m_bMarked = True
    End Sub

    ''' <summary>
    ''' Runs the snippet through the parameter parser in the context of the active text document. If
    ''' parsing throws, the raw code is used instead. With no active text document the raw code is
    ''' returned with no indentation applied. sCode is ByRef but is not changed.
    ''' </summary>
    Public Function FormatCodeStringEx(ByRef sCode As String) As String

        Dim sRet As String = ""
        Dim tdX As TextDocument

        Try
            tdX = CType(m_dteMain.ActiveDocument.Object("TextDocument"), TextDocument)
        Catch
            tdX = Nothing
        End Try

        If tdX IsNot Nothing Then
            Dim oParamParser As CParamParser = New CParamParserClass
            oParamParser.Init2(m_dteMain, m_codeEngine)

            Try
                sRet = oParamParser.ParseInDocument(sCode, tdX, False, False)
            Catch
                sRet = sCode
            End Try

            'Indent the text according to the current indentation setting.
            sRet = Replace(sRet, vbCrLf, vbCrLf & m_sIndentChars)
        Else
            sRet = sCode
        End If

        Return sRet

    End Function

    ''' <summary>
    ''' Loaded from settings by LoadAutoTextKeys and exposed through the properties further down.
    ''' </summary>
    Private m_bEnabledInComments As Boolean
    Private m_bEnabled As Boolean
    Private m_bUseShiftTab As Boolean

    ''' <summary>
    ''' Replaces fixed placeholders in a fixed order: solution, project and document names, then
    ''' class and member information, then computer, user, date and time. After that it asks the
    ''' user to fill each {Prompt}. A lookup that fails only empties its own placeholder. An
    ''' exception during the substitution block discards all substitutions, but the original code is
    ''' still indented.
    ''' </summary>
    Public Function FormatCodeString(ByRef sCode As String) As String

        Dim iPos As Integer = 0
        Dim sReturn As String = ""
        Dim sSolutionName As String = ""
        Dim sProjectName As String = ""
        Dim sDocumentName As String = ""

        Try
            sSolutionName = GetSolutionName(m_dteMain.Solution)
        Catch
        End Try

        Try
            ' Only the first of the active solution projects provides {ProjectName}.
            Dim oPrj As System.Array = CType(m_dteMain.ActiveSolutionProjects, System.Array)
            If (oPrj.Length > 0) Then
                Dim oPrj1 As EnvDTE.Project = oPrj.GetValue(0)
                If (oPrj1 IsNot Nothing) Then
                    sProjectName = oPrj1.Name
                End If
            End If
        Catch
        End Try

        Try
            sDocumentName = m_dteMain.ActiveDocument.ProjectItem.Name
        Catch
        End Try


        Try
            Dim oParamParser As CParamParser = New CParamParserClass

            oParamParser.Init(m_dteMain)

            sReturn = Replace(sCode, "{SolutionName}", sSolutionName)
            sReturn = Replace(sReturn, "{ProjectName}", sProjectName)
            sReturn = Replace(sReturn, "{DocumentName}", sDocumentName)
            sReturn = GetClassAndMemberInfo(sReturn)
            sReturn = Replace(sReturn, "{ComputerName}", oParamParser.GetComputerName)
            sReturn = Replace(sReturn, "{UserName}", oParamParser.GetUserName)
            sReturn = Replace(sReturn, "{Date}", oParamParser.GetCurrentDate)
            sReturn = Replace(sReturn, "{Time}", oParamParser.GetCurrentTime)

            oParamParser = Nothing

            ' Each {Prompt} is filled from its own InputBox, left to right. A cancelled box
            ' returns "", which removes the placeholder. Because the search restarts from the
            ' start of the string, an answer that itself contains {Prompt} is prompted for again.
            iPos = InStr(sReturn, "{Prompt}")
            Do While iPos > 0
                sReturn = Left(sReturn, iPos - 1) & InputBox("Insert the text", "CodeSMART - Text") & Mid(sReturn, iPos + Len("{Prompt}"))
                iPos = InStr(sReturn, "{Prompt}")
            Loop

        Catch ex As Exception
            sReturn = sCode
        End Try

        'Indent the text according to the current indentation setting.
        sReturn = Replace(sReturn, vbCrLf, vbCrLf & m_sIndentChars)

        Return sReturn

    End Function

    ''' <summary>
    ''' Builds a new manager on every call. In seek mode it opens on the tooltip's word, filtered by
    ''' the current language. In add mode it pre-fills the manager with the selected text and writes
    ''' that same text back into the selection after Show returns. Otherwise it opens with no
    ''' filter. With add mode and no text document, it shows an error box instead.
    ''' </summary>
    Public Sub ShowManager(Optional ByVal seek As Boolean = False, Optional ByVal add As Boolean = False)

        Dim oAutoText As CAutoTextManager = New CAutoTextManagerClass
        oAutoText.Init(m_dteMain, _
                       m_addinMain, _
                       m_oAppSettings_HKCU, _
                       m_oAppSettings_HKLM, _
                       m_oDbServer.gDbCode, _
                       m_oDbServer.gDbTeam, _
                       m_oWorkspace)
        Dim sCurrLang As String = GetLanguage(m_dteMain.ActiveDocument)
        If seek Then
            oAutoText.Show(_lastWord, "", sCurrLang)
        ElseIf add Then
            Dim tdText As TextDocument
            Dim selection As EnvDTE.TextSelection
            Dim sSelectedText As String = ""
            tdText = TryCast(m_dteMain.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)
            If tdText IsNot Nothing Then
                selection = tdText.Selection
                sSelectedText = selection.Text
                oAutoText.Show("", sSelectedText, sCurrLang)
                selection.Text = sSelectedText
            Else
                MsgBox("Cannot add because TextDocument is nothing", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "CodeSMART")
            End If
        Else
            oAutoText.Show("", "", "")
        End If
        oAutoText = Nothing
    End Sub

    ''' <summary>
    ''' Delegates to a fresh manager. Any exception is reported through ExceptionMessage and turned
    ''' into "", so callers cannot tell a failure from an empty result.
    ''' </summary>
    Public Function ParseUDParameters(ByRef MacroID As Integer, ByRef sText As String) As String

        Dim sRet As String = ""

        Try
            Dim oAutoText As New CAutoTextManagerClass
            oAutoText.Init(m_dteMain, _
                           m_addinMain, _
                           m_oAppSettings_HKCU, _
                           m_oAppSettings_HKLM, _
                           m_oDbServer.gDbCode, _
                           m_oDbServer.gDbTeam, _
                           m_oWorkspace)
            sRet = oAutoText.ParseUDParameters(MacroID, sText)
        Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception while parsing the user defined parameters.", ex)
            sRet = ""
        End Try

        Return sRet

    End Function

    ''' <summary>
    ''' Returns False only when the caret point cannot be read, when the character at the caret is
    ''' part of a word, when a "." trigger is not preceded by ".", when the caret sits inside an odd
    ''' run of quotes, or when the regex fails. It returns True even when no word is found, leaving
    ''' m_sLastWord empty.
    ''' </summary>
    Public Function GetLastWordEx(ByVal tdX As TextDocument, Optional ByVal NextCharIsPoint As Boolean = False) As Boolean

        ' Verifies that the substring to the left of the character offset is composed of a single word,
        '  that it is the whole substring

        Dim sLine As String = ""

        ' Reset first so that every early return leaves no stale word for the lookup that follows.
        m_sLastWord = ""
        m_iWordCharOffset = 0


        If tdX Is Nothing Then
            Return False
        End If

        Dim epX As EditPoint
        Try
            epX = tdX.Selection.ActivePoint.CreateEditPoint
        Catch
            Trace.Write("AutoText.GetLastWordEx EXITING, Selection.ActivePoint.CreateEditPoint caused an exception")
            Return False
        End Try
        If epX Is Nothing Then
            Trace.Write("AutoText.GetLastWordEx EXITING, epX is nothing")
            Return False
        End If

        Dim r As Integer
        Dim iCharOffset As Integer = epX.LineCharOffset
        r = epX.Line
        sLine = epX.GetLines(r, r + 1)

        ' Only applies when the caret is not at the end of the line. In "fo|o" the character under
        ' the caret is "o", so no word is captured in the middle of an identifier.
        If epX.LineCharOffset <= sLine.Length Then
            ' check if char at point is not whitespace, punct
            Dim cX As Char = sLine.Substring(epX.LineCharOffset - 1, 1)(0)
            If Not (Char.IsWhiteSpace(cX) Or Char.IsPunctuation(cX)) Then
                Return False
            End If
        End If

        ' When the trigger is "." and Shift+Tab mode is off, the character before the caret must
        ' be ".". The point then steps left so the dot is left out of the word; with "for.|" the
        ' word becomes "for".
        If Not m_bUseShiftTab And NextCharIsPoint Then
            If Not LastCharIsPoint(epX) Then
                Return False
            End If
            epX.CharLeft(1)
        End If

        ' Keeps only the text left of the (possibly adjusted) caret.
        sLine = sLine.Substring(0, epX.LineCharOffset - 1)

        ' An odd count of double quotes means the caret is inside a string literal. For example, x
        ' = "ab has one quote and is rejected.
        If Globals.Utils.StrCount(sLine, Chr(34)) Mod 2 <> 0 Then
            Return False
        End If

        ' With RightToLeft the regex finds the last run of word characters. The check below also
        ' requires that run to end exactly at the caret.
        Dim MatchText As String = "\w+"
        Dim MyRegex As Regex
        Try
            MyRegex = New Regex(MatchText, (RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.RightToLeft))
        Catch
            Trace.Write("AutoText.GetLastWordEx EXITING, regex creation exception")
            Return False
        End Try
        If MyRegex Is Nothing Then
            Trace.Write("AutoText.GetLastWordEx EXITING, regex object is nothing")
            Return False
        End If

        Dim MyMatch As Match
        MyMatch = MyRegex.Match(sLine)

        ' For "    Dim foo" (length 11) the match "foo" is at index 8, and 8 + 3 = 11, so it is
        ' accepted. For "foo " (length 4) the sum is 3 and nothing is captured.
        If MyMatch.Success AndAlso MyMatch.Index + MyMatch.ToString.Trim.Length = sLine.Length Then
            ' The snapshot is only needed when comments block expansion.
            If Not m_bEnabledInComments Then
                m_cacheLineString = sLine
                m_cacheLine = epX.Line
                m_cacheOffset = epX.LineCharOffset
            End If
            m_sLastWord = MyMatch.ToString.Trim
            m_iLastWordStartLine = r
            ' Computed from the point after any step left over a dot, so the column refers to the
            ' word's first character.
            m_iLastWordStartCol = epX.LineCharOffset - m_sLastWord.Length
            m_tdLastWord = tdX
            If m_sLastWord.Length > 0 Then
                m_iWordCharOffset = MyMatch.Index
                ' The indent is derived from the text before the word. For a tab followed by "x =
                ' foo" it becomes a tab plus four spaces.
                m_sIndentChars = GetIndentChars(sLine.Substring(0, m_iWordCharOffset))
            End If
        End If

        MyRegex = Nothing
        epX = Nothing
        tdX = Nothing

        Return True

    End Function

    ''' <summary>
    ''' GetText(-1) reads the single character before the point. Any failure leaves "" and returns
    ''' False.
    ''' </summary>
    Public Function LastCharIsPoint(ByVal epActivePoint As EditPoint) As Boolean

        Dim sLast As String = ""

        Try
            sLast = epActivePoint.GetText(-1)
        Catch

        End Try

        Return sLast.Equals(".")

    End Function


    ''' <summary>
    ''' Rebuilds the trigger-key table and the three behaviour flags from HKCU settings. Space and
    ''' Enter are always on. Every other key reads a 0/1 setting under AutoText\AutoTextKeys, using
    ''' the default shown, and is stored as "1" or "0" next to its character.
    ''' </summary>
    Public Sub LoadAutoTextKeys()

        Dim blnValue As Boolean

        m_bEnabled = CBool(m_oAppSettings_HKCU.GetSetting(S_AUTOTEXT_REG_KEY, "EnableAutoText", 1))
        m_bEnabledInComments = CBool(m_oAppSettings_HKCU.GetSetting(S_AUTOTEXT_REG_KEY, "AllowInComments", 0))
        m_bUseShiftTab = CBool(m_oAppSettings_HKCU.GetSetting(S_AUTOTEXT_REG_KEY, "UseShiftTab", 1))

        ' ReDim allocates a fresh array, so calling this again replaces every entry instead of
        ' merging with the old ones.
        m_AutoTextKeys = Nothing
        ReDim m_AutoTextKeys(2, KEYS_COUNT)
        m_AutoTextKeys(1, 1) = Chr(32)
        m_AutoTextKeys(2, 1) = "1"
        m_AutoTextKeys(1, 2) = Chr(13)
        m_AutoTextKeys(2, 2) = "1"

        blnValue = CBool(m_oAppSettings_HKCU.GetSetting("AutoText\AutoTextKeys", "Up", 0))
        m_AutoTextKeys(1, 3) = "&"
        m_AutoTextKeys(2, 3) = IIf(blnValue, "1", "0")
        blnValue = CBool(m_oAppSettings_HKCU.GetSetting("AutoText\AutoTextKeys", "Down", 0))
        m_AutoTextKeys(1, 4) = "("
        m_AutoTextKeys(2, 4) = IIf(blnValue, "1", "0")
        blnValue = CBool(m_oAppSettings_HKCU.GetSetting("AutoText\AutoTextKeys", "Period", 1))
        m_AutoTextKeys(1, 5) = "."
        m_AutoTextKeys(2, 5) = IIf(blnValue, "1", "0")
        blnValue = CBool(m_oAppSettings_HKCU.GetSetting("AutoText\AutoTextKeys", "Comma", 1))
        m_AutoTextKeys(1, 6) = ","
        m_AutoTextKeys(2, 6) = IIf(blnValue, "1", "0")
        blnValue = CBool(m_oAppSettings_HKCU.GetSetting("AutoText\AutoTextKeys", "RoundBracketOpen", 1))
        m_AutoTextKeys(1, 7) = "("
        m_AutoTextKeys(2, 7) = IIf(blnValue, "1", "0")
        blnValue = CBool(m_oAppSettings_HKCU.GetSetting("AutoText\AutoTextKeys", "RoundBracketClose", 1))
        m_AutoTextKeys(1, 8) = ")"
        m_AutoTextKeys(2, 8) = IIf(blnValue, "1", "0")
        blnValue = CBool(m_oAppSettings_HKCU.GetSetting("AutoText\AutoTextKeys", "SquareBracketOpen", 1))
        m_AutoTextKeys(1, 9) = "["
        m_AutoTextKeys(2, 9) = IIf(blnValue, "1", "0")
        blnValue = CBool(m_oAppSettings_HKCU.GetSetting("AutoText\AutoTextKeys", "SquareBracketClose", 1))
        m_AutoTextKeys(1, 10) = "]"
        m_AutoTextKeys(2, 10) = IIf(blnValue, "1", "0")
        blnValue = CBool(m_oAppSettings_HKCU.GetSetting("AutoText\AutoTextKeys", "Plus", 1))
        m_AutoTextKeys(1, 11) = "+"
        m_AutoTextKeys(2, 11) = IIf(blnValue, "1", "0")
        blnValue = CBool(m_oAppSettings_HKCU.GetSetting("AutoText\AutoTextKeys", "Minus", 1))
        m_AutoTextKeys(1, 12) = "-"
        m_AutoTextKeys(2, 12) = IIf(blnValue, "1", "0")
        blnValue = CBool(m_oAppSettings_HKCU.GetSetting("AutoText\AutoTextKeys", "Multiply", 1))
        m_AutoTextKeys(1, 13) = "*"
        m_AutoTextKeys(2, 13) = IIf(blnValue, "1", "0")
        blnValue = CBool(m_oAppSettings_HKCU.GetSetting("AutoText\AutoTextKeys", "Slash", 1))
        m_AutoTextKeys(1, 14) = "/"
        m_AutoTextKeys(2, 14) = IIf(blnValue, "1", "0")
        blnValue = CBool(m_oAppSettings_HKCU.GetSetting("AutoText\AutoTextKeys", "Backslash", 1))
        m_AutoTextKeys(1, KEYS_COUNT) = "\"
        m_AutoTextKeys(2, KEYS_COUNT) = IIf(blnValue, "1", "0")

    End Sub

    ''' <summary>
    ''' Queries the code model only for placeholders that are present. {ClassName} uses the
    ''' enclosing type; {MemberName} and {MemberType} use the enclosing member. Any failure, or a
    ''' member kind not listed, leaves an empty replacement.
    ''' </summary>
    Private Function GetClassAndMemberInfo(ByVal sPseudoCode As String) As String

        Dim sClassName As String = ""
        Dim sMemberName As String = ""
        Dim sMemberType As String = ""
        Dim sModifiedCode As String = ""
        Dim cefR As CodeElement = Nothing

        sModifiedCode = sPseudoCode

        Dim oGlobal As CSuppGlobal = New CSuppGlobalClass

        If InStr(sPseudoCode, "{ClassName}") > 0 Then
            sClassName = ""
            Try
                cefR = oGlobal.CEFP(m_dteMain.ActiveDocument, Nothing, CEFP_MaxDepth.depthTypes)
                sClassName = CType(cefR, CodeClass).Name
            Catch
            End Try
            sModifiedCode = Replace(sModifiedCode, "{ClassName}", sClassName)
        End If

        If InStr(sPseudoCode, "{MemberName}") > 0 Or InStr(sPseudoCode, "{MemberType}") > 0 Then
            sMemberName = ""
            sMemberType = ""
            Try
                cefR = oGlobal.CEFP(m_dteMain.ActiveDocument, Nothing, CEFP_MaxDepth.depthMethods)
            Catch
            End Try
            If cefR IsNot Nothing Then
                ' A property gives "property". A non-operator function whose prototype type starts
                ' with "system.void" gives "sub", and any other function gives "function". An
                ' operator gives "operator", named by GetOperatorName.
                Select Case cefR.Kind
                    Case vsCMElement.vsCMElementProperty
                        sMemberType = "property"
                        sMemberName = cefR.Name
                    Case vsCMElement.vsCMElementFunction
                        Dim sPrototype As String = ""
                        Dim cfX As CodeFunction = CType(cefR, CodeFunction)
                        If cfX.FunctionKind <> vsCMFunction.vsCMFunctionOperator Then
                            sMemberName = cefR.Name
                            sPrototype = cfX.Prototype(vsCMPrototype.vsCMPrototypeType)
                            If sPrototype.ToLower.StartsWith("system.void") Then
                                sMemberType = "sub"
                            ElseIf sPrototype.ToLower.StartsWith("void") Then
                                sMemberType = "function"
                            Else
                                sMemberType = "function"
                            End If
                        Else
                            sMemberName = GetOperatorName(cfX)
                            sMemberType = "operator"
                        End If
                End Select

            End If
            sModifiedCode = Replace(sModifiedCode, "{MemberName}", sMemberName)
            sModifiedCode = Replace(sModifiedCode, "{MemberType}", sMemberType)
        End If

        oGlobal = Nothing

        Return sModifiedCode

    End Function

    ''' <summary>
    ''' Keeps spaces and tabs and turns every other character into one space. This preserves the tab
    ''' structure, so continuation lines align under the word at any tab width.
    ''' </summary>
    Private Function GetIndentChars(ByVal Line As String) As String

        Dim sRet As String = ""
        Dim sChar As String = ""

        For i As Integer = 0 To Line.Length - 1
            sChar = Line.Substring(i, 1)
            If sChar.Equals(" ") OrElse sChar.Equals(vbTab) Then
                sRet &= sChar
            Else
                sRet &= " "
            End If
        Next

        Return sRet

    End Function

    ''' <summary>
    ''' Appends the part of the no-name prototype starting at its first "(". For a value "X(a, b)",
    ''' iX is 2 and Right takes 7 - 2 + 1 = 6 characters, giving "(a, b)".
    ''' </summary>
    Private Function GetOperatorName(ByVal cfX As CodeFunction) As String

        Dim sOp As String = cfX.Name
        Dim iX As Integer
        Dim sX As String = ""

        sX = cfX.Prototype(vsCMPrototype.vsCMPrototypeNoName)
        iX = InStr(1, sX, "(")
        If iX > 0 Then
            sOp &= " " & Right(sX, sX.Length - iX + 1)
        End If
        Return sOp

    End Function

    ''' <summary>
    ''' Reads the solution's "Name" property and returns "" if that throws.
    ''' </summary>
    Private Function GetSolutionName(ByVal solX As EnvDTE.Solution) As String

        Dim sRet As String = ""

        Try
            sRet = solX.Properties.Item("Name").Value
        Catch
            sRet = ""
        End Try

        Return sRet

    End Function

    ''' <summary>
    ''' Returns the name of the first loaded language, in dictionary enumeration order, whose
    ''' extension set contains the document's extension. It returns "" when none matches; On Error
    ''' Resume Next skips any error.
    ''' </summary>
    Private Function GetLanguage(ByVal docX As Document) As String

        On Error Resume Next

        Dim sExt As String = ""

        sExt = GetFileExtension(docX)

        For Each item As LangItem In m_items.Values
            If item.Extensions.Contains(sExt) Then
                Return item.LangName
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Uses line-based checks chosen by language name, applied to the trimmed text left of the
    ''' caret. Languages not listed never count as comments. The REM test needs a trailing space, so
    ''' a bare "REM" is not treated as a comment.
    ''' </summary>
    Private Function InComment(ByVal docX As Document, ByVal Line As String, ByVal iLine As Integer, ByVal iOffset As Integer) As Boolean

        Dim sLine As String = Line.Trim

        InComment = False

        Select Case GetLanguage(docX).ToLower
            Case "visual basic"
                InComment = sLine.StartsWith("'") OrElse sLine.StartsWith("REM ") OrElse IsInInlineComment(sLine, "'")
            Case "visual c++", "visual c#", "jscript"
                If sLine.StartsWith("//") OrElse sLine.StartsWith("/*") OrElse IsInInlineComment(sLine, "//") OrElse IsInInlineComment(sLine, "/*") Then
                    InComment = True
                Else
                    InComment = IsInBlockComment(docX, iLine, iOffset, "/*", "*/")
                End If
            Case "sql"
                If sLine.StartsWith("--") OrElse sLine.StartsWith("/*") OrElse IsInInlineComment(sLine, "--") OrElse IsInInlineComment(sLine, "/*") Then
                    InComment = True
                Else
                    InComment = IsInBlockComment(docX, iLine, iOffset, "/*", "*/")
                End If
            Case "xml", "html", "asp", "xaml"
                ' For markup, a "<!--" before the caret on the line counts as an inline comment,
                ' and an open "<!--" is found by the block scan.
                If sLine.StartsWith("<!--") OrElse IsInInlineComment(sLine, "<!--") Then
                    InComment = True
                Else
                    InComment = IsInBlockComment(docX, iLine, iOffset, "<!--", "-->")
                End If
        End Select

    End Function

    Private Function IsInBlockComment(ByVal docX As EnvDTE.Document, _
                                      ByVal iLine As Integer, _
                                      ByVal iOffset As Integer, _
                                      Optional ByVal StartC As String = "/*", _
                                      Optional ByVal EndC As String = "*/") As Boolean

        Dim sX As String = ""
        Dim epX As EditPoint = Nothing
        Dim epTop As EditPoint = Nothing
        Dim epEnd As EditPoint = Nothing

        IsInBlockComment = False

        Try
            epX = DirectCast(docX.Object("TextDocument"), TextDocument).Selection.ActivePoint.CreateEditPoint
            epX.MoveToLineAndOffset(iLine, iOffset)

            epTop = epX.CreateEditPoint
            epEnd = epX.CreateEditPoint
            epEnd.StartOfLine()
            sX = epX.GetText(epEnd)

            If epX.Line > 20 Then
                epTop.LineUp(20)
            Else
                epTop.LineUp(epX.Line)
            End If
            epTop.StartOfLine()
            sX = epTop.GetText(epEnd) & sX

            Dim n As Integer = InStrRev(sX, StartC)
            If n = 0 Then
                IsInBlockComment = False
                Exit Function
            Else
                sX = Mid(sX, n)
                If InStr(sX, EndC) > 0 Then
                    IsInBlockComment = False
                    Exit Function
                Else
                    IsInBlockComment = True
                End If
            End If

        Catch
            IsInBlockComment = False

        Finally
            epTop = Nothing
            epEnd = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Checks each occurrence of the prefix after index 0; a prefix at the very start is left to
    ''' the caller's StartsWith test. An occurrence counts as a comment when an even number of
    ''' quotes precede it. In x = "it's" the "'" at index 7 has one quote before it, so the result
    ''' is False.
    ''' </summary>
    Private Function IsInInlineComment(ByVal Line As String, ByVal CommentPrefix As String) As Boolean

        Dim n As Integer
        Dim bx As Boolean = False

        n = Line.IndexOf(CommentPrefix)
        Do While n > 0
            If Globals.Utils.StrCount(Line.Substring(0, n), Chr(34)) Mod 2 = 0 Then
                bx = True
                Exit Do
            End If
            n = Line.IndexOf(CommentPrefix, n + 1)
        Loop

        Return bx

    End Function

    ''' <summary>
    ''' Keyed by LangID. LoadLanguages creates it, LoadAutoTextItems fills each entry's aliases, and
    ''' the lookup methods only read it.
    ''' </summary>
    Private m_items As Dictionary(Of Integer, LangItem)

    Public Property EnabledInComments() As Boolean
        Get
            Return m_bEnabledInComments
        End Get
        Set(ByVal value As Boolean)
            m_bEnabledInComments = value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return m_bEnabled
        End Get
        Set(ByVal value As Boolean)
            m_bEnabled = value
        End Set
    End Property

    Public Property UseShiftTab() As Boolean
        Get
            Return m_bUseShiftTab
        End Get
        Set(ByVal value As Boolean)
            m_bUseShiftTab = value
        End Set

    End Property

    ''' <summary>
    ''' Returns the lower-cased text after the last "."; with no dot, InStrRev gives 0 and the whole
    ''' name is returned. "Form1.Designer.VB" gives "vb". On Error Resume Next skips a failure to
    ''' read the name.
    ''' </summary>
    Private Function GetFileExtension(ByVal docX As Document) As String

        On Error Resume Next

        Dim sName As String = docX.ProjectItem.Name
        Dim ipos As Integer
        Dim sRet As String = ""

        ipos = InStrRev(sName, ".")
        sRet = LCase(Right(sName, Len(sName) - ipos))

        Return sRet

    End Function

    ''' <summary>
    ''' True only when AutoText is enabled and the document's extension belongs to a loaded
    ''' language. tdX.Parent is the owning Document.
    ''' </summary>
    Public Function IsDocumentOK(ByVal tdX As TextDocument) As Boolean

        On Error Resume Next

        If Not m_bEnabled Then
            Return False
        End If

        Dim sExt As String = ""

        sExt = GetFileExtension(tdX.Parent)

        If sExt.Trim.Length = 0 Then
            Return False
        End If

        For Each item As LangItem In m_items.Values
            If item.Extensions.Contains(sExt) Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Runs once per database, guarded by the "NewLangItems" property. It adds the Extensions and
    ''' Enabled fields, fills empty extensions for known languages, adds rows for missing languages
    ''' and default items, and then writes the marker. Because of On Error Resume Next, later steps
    ''' and the marker still run when an earlier step raises.
    ''' </summary>
    Private Sub EnsureDatabaseIntegrity()

        ' PURPOSE: To check to see if the database has to be upgraded or not
        ' - if AutoText xls has not been upgraded, 
        '       add field: Extensions

        On Error Resume Next

        Dim rs As DAO.Recordset

        If Not m_oDbServer.InsureDbOpened(False) Then
            Exit Sub
        End If

        If ExistsPropertyInDB() Then
            Exit Sub
        End If

        ' The new Enabled field defaults to True, so existing rows stay usable.
        AddFieldIfMissing("Extensions", DAO.DataTypeEnum.dbText, 255, 2, True, "")
        AddFieldIfMissing("Enabled", DAO.DataTypeEnum.dbBoolean, 1, DAO.FieldAttributeEnum.dbFixedField, False, True)

        Dim foundVB As Boolean, foundCS As Boolean, foundVCPP As Boolean, foundHTML As Boolean, foundXML As Boolean, foundSQL As Boolean
        Dim foundASP As Boolean, foundXAML As Boolean, foundJscript As Boolean

        ' Language names are compared in lower case. Each recognised row sets its found flag, and
        ' a row with empty extensions gets the default list and is enabled.
        rs = m_oDbServer.gDbCode.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)
        With rs
            .MoveFirst()
            Do While Not .EOF
                If IsDBNull(.Fields("Name").Value) Then
                    'do nothing, bogus language entry in db
                Else
                    Select Case CType(.Fields("Name").Value, String).ToLower
                        Case "visual basic"
                            If Not foundVB Then foundVB = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CType(.Fields("Extensions").Value, String)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "vb"
                                .Fields("Enabled").Value = True
                                .Update(DAO.UpdateTypeEnum.dbUpdateRegular, True)
                            End If
                        Case "visual c#"
                            If Not foundCS Then foundCS = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CType(.Fields("Extensions").Value, String)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "cs"
                                .Fields("Enabled").Value = True
                                .Update(DAO.UpdateTypeEnum.dbUpdateRegular, True)
                            End If
                        Case "visual c++"
                            If Not foundVCPP Then foundVCPP = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CType(.Fields("Extensions").Value, String)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "h;hpp;c;cpp;cxx;cc;idl"
                                .Fields("Enabled").Value = True
                                .Update(DAO.UpdateTypeEnum.dbUpdateRegular, True)
                            End If
                        Case "html"
                            If Not foundHTML Then foundHTML = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CType(.Fields("Extensions").Value, String)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "html;htm;css"
                                .Fields("Enabled").Value = True
                                .Update(DAO.UpdateTypeEnum.dbUpdateRegular, True)
                            End If
                        Case "xml"
                            If Not foundXML Then foundXML = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CType(.Fields("Extensions").Value, String)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "xml"
                                .Fields("Enabled").Value = True
                                .Update(DAO.UpdateTypeEnum.dbUpdateRegular, True)
                            End If
                        Case "sql"
                            If Not foundSQL Then foundSQL = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CType(.Fields("Extensions").Value, String)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "sql"
                                .Fields("Enabled").Value = True
                                .Update(DAO.UpdateTypeEnum.dbUpdateRegular, True)
                            End If
                        Case "asp"
                            If Not foundASP Then foundASP = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CType(.Fields("Extensions").Value, String)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "aspx;ascx;asax;asmx;ashx"
                                .Fields("Enabled").Value = True
                                .Update(DAO.UpdateTypeEnum.dbUpdateRegular, True)
                            End If
                        Case "xaml"
                            If Not foundXAML Then foundXAML = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CType(.Fields("Extensions").Value, String)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "xaml"
                                .Fields("Enabled").Value = True
                                .Update(DAO.UpdateTypeEnum.dbUpdateRegular, True)
                            End If
                        Case "jscript"
                            If Not foundJscript Then foundJscript = True
                            If IsDBNull(.Fields("Extensions").Value) OrElse Len(CType(.Fields("Extensions").Value, String)) = 0 Then
                                .Edit()
                                .Fields("Extensions").Value = "js"
                                .Fields("Enabled").Value = True
                                .Update(DAO.UpdateTypeEnum.dbUpdateRegular, True)
                            End If
                    End Select
                End If
                .MoveNext()
            Loop
        End With

        ' A language row is appended only when the scan above did not find that name.
        AddLanguageData(rs, Not foundVB, "Visual Basic", "vb")
        AddLanguageData(rs, Not foundCS, "Visual C#", "cs")
        AddLanguageData(rs, Not foundVCPP, "Visual C++", "h;hpp;c;cpp;cxx;cc;idl")
        AddLanguageData(rs, Not foundHTML, "HTML", "html;htm;css")
        AddLanguageData(rs, Not foundXML, "XML", "xml")
        AddLanguageData(rs, Not foundSQL, "SQL", "sql")
        AddLanguageData(rs, Not foundASP, "ASP", "aspx;ascx;asax;asmx;ashx")
        AddLanguageData(rs, Not foundXAML, "XAML", "xaml")
        AddLanguageData(rs, Not foundJscript, "JScript", "js")

        AddDefaultItems(rs, "HTML")
        AddDefaultItems(rs, "XML")
        AddDefaultItems(rs, "SQL")
        AddDefaultItems(rs, "ASP")
        AddDefaultItems(rs, "XAML")
        AddDefaultItems(rs, "JScript")

        AddPropertyInDB()

        rs.Close()
        rs = Nothing

    End Sub

    ''' <summary>
    ''' Looking up a missing property raises an error. On Error Resume Next skips it and leaves
    ''' oProp as Nothing, which gives False.
    ''' </summary>
    Private Function ExistsPropertyInDB() As Boolean

        'Check if the marker of default items added exists
        '
        'PURPOSE:   To check whether the database contains the default items marker or not.
        '
        'Returns:   Boolean
        '
        'Parameters: None
        '
        On Error Resume Next

        Dim oProp As DAO.Property = Nothing
        Dim bExists As Boolean

        oProp = m_oDbServer.gDbCode.Properties.Item("NewLangItems")
        bExists = (Not oProp Is Nothing)
        ExistsPropertyInDB = bExists

    End Function

    Private Sub AddPropertyInDB()
        'Put the default items marker in the database
        '
        'PURPOSE:   To put the default items marker in the database
        '           if it does not exist, as tested by the function ExistsPropertyInDB.
        '           'added' is the default value of this property.
        '
        'Returns:   Nothing
        '
        'Parameters: None
        '
        Dim OProp As DAO.Property

        ' If creating or appending the property fails, the marker stays absent, so
        ' ExistsPropertyInDB returns False on the next load and the upgrade runs again.
        Try
            OProp = m_oDbServer.gDbCode.CreateProperty("NewLangItems", DAO.DataTypeEnum.dbText, "added")
            m_oDbServer.gDbCode.Properties.Append(OProp)
        Catch ex As Exception
            SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Failed marking the 'Personal.mdb' as being updated with default AutoText items.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Probes for the field through a table recordset; a missing name raises, and Resume Next
    ''' leaves fld as Nothing. The recordset is closed before the field is created and appended
    ''' through the TableDef. Errors are skipped throughout.
    ''' </summary>
    Private Sub AddFieldIfMissing(ByVal Name As String, _
                                  ByVal fieldtype As DAO.DataTypeEnum, _
                                  ByVal length As Integer, _
                                  ByVal attributes As Integer, _
                                  ByVal required As Boolean, _
                                  ByVal defaultvalue As Object)

        On Error Resume Next

        Dim rs As DAO.Recordset, fld As DAO.Field, tdf As DAO.TableDef

        rs = m_oDbServer.gDbCode.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)
        If rs Is Nothing Then
            Exit Sub
        Else
            fld = Nothing
            fld = rs.Fields(Name)
            rs.Close()
            rs = Nothing
        End If

        If fld Is Nothing Then
            tdf = m_oDbServer.gDbCode.TableDefs("Languages")
            fld = tdf.CreateField(Name, fieldtype, length)
            fld.Attributes = attributes
            fld.DefaultValue = defaultvalue
            fld.Required = required
            tdf.Fields.Append(fld)
            tdf = Nothing
        End If

        fld = Nothing

    End Sub

    ''' <summary>
    ''' Uses the AppPath setting with a trailing "\" when the connector DLL exists there. Otherwise
    ''' it falls back to the folder of this assembly, also ending in "\".
    ''' </summary>
    Private Function GetAppPath() As String

        Dim sAppPath As String = ""

        sAppPath = CType(m_oAppSettings_HKCU.GetSetting("Settings", "AppPath", ""), String)
        If sAppPath.Length > 0 Then
            If Not sAppPath.EndsWith("\") Then
                sAppPath &= "\"
            End If
            If Not System.IO.File.Exists(sAppPath & "SyvoRix.CodeSMART10.Connector.dll") Then
                sAppPath = Me.GetType.Assembly.Location
                sAppPath = sAppPath.Substring(0, sAppPath.LastIndexOf("\"))
                If Not sAppPath.EndsWith("\") Then
                    sAppPath &= "\"
                End If
            End If
        Else
            sAppPath = Me.GetType.Assembly.Location
            sAppPath = sAppPath.Substring(0, sAppPath.LastIndexOf("\"))
            If Not sAppPath.EndsWith("\") Then
                sAppPath &= "\"
            End If
        End If

        Return sAppPath

    End Function

    ''' <summary>
    ''' Appends one enabled row with the given name and ";"-separated extensions, and only when
    ''' bCanAdd is set.
    ''' </summary>
    Private Sub AddLanguageData(ByVal rs As DAO.Recordset, ByVal bCanAdd As Boolean, ByVal Name As String, ByVal Extensions As String)

        If bCanAdd Then
            rs.AddNew()
            rs.Fields("Name").Value = Name
            rs.Fields("Extensions").Value = Extensions
            rs.Fields("Enabled").Value = True
            rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, True)
        End If

    End Sub

    ''' <summary>
    ''' LoadLanguages runs first: it upgrades the database and rebuilds m_items, so aliases from
    ''' earlier loads are dropped. Each enabled MacroDefs row with non-empty Code adds its
    ''' lower-cased alias, mapped to "MacroID_Code". Rows whose LangID is not loaded, and duplicate
    ''' aliases within one language (Hashtable.Add throws), are skipped by the empty Catch, so the
    ''' first row read wins.
    ''' </summary>
    Public Sub LoadAutoTextItems()
        ' Loads the structure containing all the definitions
        ' and their aliases

        Dim rs As DAO.Recordset = Nothing

        LoadLanguages()

        If Not m_oDbServer.InsureDbOpened(False) Then
            Exit Sub
        End If
        Try
            rs = m_oDbServer.gDbCode.OpenRecordset("MacroDefs", DAO.RecordsetTypeEnum.dbOpenTable)
        Catch
        End Try
        If rs Is Nothing Then
            Exit Sub
        End If

        Dim iL As Integer

        With rs
            ' MoveFirst is called only on a non-empty recordset.
            If Not (.BOF And .EOF) Then .MoveFirst()
            Do While Not .EOF
                If CType(rs.Fields("Enabled").Value, Boolean) AndAlso _
                   Not IsDBNull(rs.Fields("Code").Value) AndAlso _
                   CType(rs.Fields("Code").Value, String).Length > 0 Then
                    Try
                        iL = CType(rs.Fields("LangID").Value, Integer)
                        m_items(iL).Aliases.Add(CType(rs.Fields("Alias").Value, String).ToLower, CType(rs.Fields("MacroID").Value, String) & S_SEP & CType(rs.Fields("Code").Value, String))
                    Catch
                    End Try
                End If
                .MoveNext()
            Loop
        End With

        rs.Close()
        rs = Nothing

    End Sub

    ''' <summary>
    ''' m_items is recreated before the database check, so it is empty rather than Nothing when the
    ''' database cannot be opened. Only enabled rows with a name, extensions and a positive LangID
    ''' are loaded, and the first row read for each LangID is kept.
    ''' </summary>
    Private Sub LoadLanguages()

        Dim rs As DAO.Recordset
        Dim sName As String = ""
        Dim sExtensions As String = ""
        Dim iLangID As Integer = 0

        EnsureDatabaseIntegrity()

        m_items = New Dictionary(Of Integer, LangItem)

        If Not m_oDbServer.InsureDbOpened(False) Then
            Exit Sub
        End If

        rs = m_oDbServer.gDbCode.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)
        If rs Is Nothing Then
            Exit Sub
        End If

        With rs
            Do While Not .EOF
                If Not IsDBNull(rs.Fields("Enabled").Value) AndAlso CType(rs.Fields("Enabled").Value, Boolean) AndAlso _
                   Not IsDBNull(rs.Fields("Name").Value) AndAlso _
                   Not IsDBNull(rs.Fields("Extensions").Value) AndAlso _
                   Not IsDBNull(rs.Fields("LangID").Value) Then
                    sName = CType(rs.Fields("Name").Value, String)
                    sExtensions = CType(rs.Fields("Extensions").Value, String)
                    iLangID = CType(rs.Fields("LangID").Value, Integer)
                    If sName.Length > 0 And sExtensions.Length > 0 And iLangID > 0 Then
                        If Not m_items.ContainsKey(iLangID) Then
                            m_items.Add(iLangID, New LangItem(iLangID, sName, sExtensions))
                        End If
                    End If
                End If
                .MoveNext()
            Loop
        End With

        rs.Close()
        rs = Nothing

    End Sub

    ''' <summary>
    ''' One language: its ID and name, a set of lower-cased extensions, and an alias table that maps
    ''' a lower-cased alias to "MacroID_Code".
    ''' </summary>
    Private Class LangItem

        Public LangID As Integer
        Public LangName As String
        Public Extensions As Hashtable
        Public Aliases As Hashtable

        Public Sub New(ByVal iLangID As Integer, _
                       ByVal sName As String, _
                       ByVal sExts As String)

            LangID = iLangID
            LangName = sName

            ' Splits the extension list on ";" and skips blank entries. Each extension is used as
            ' both key and value, so the Hashtable acts as a set for Contains lookups.
            Dim aExts() As String = sExts.ToLower.Split(";"c)
            Extensions = New Hashtable(aExts.GetLength(0) + 1)
            For i As Integer = 0 To aExts.GetLength(0) - 1
                If aExts(i).Trim.Length > 0 Then
                    Extensions.Add(aExts(i), aExts(i))
                End If
            Next

            Aliases = New Hashtable

        End Sub

    End Class

End Class
End Namespace

' Finds, checks and writes the "CSEH:" marker comments that name an exception-handler template for
' a Visual Basic or C# element in the Visual Studio code model. GetScheme is the main entry. It
' reads the marker above an element by scanning upward through comments and checks the named
' template against the EHTemplates table of the team database. If the element has no marker, it
' can fall back to enclosing types and then to the language's default template, which
' GetDefaultScheme caches outside the instance. AreSettingsValid decides from TryCatchSettings
' whether a function may get a handler at all, and InsertHandler replaces the marker line inside
' an undo context. The language set through a constructor, LanguageName or InsertHandler steers
' most methods, so it must be set before schemes are read.
Option Explicit On
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility
Imports DAO

''' <summary>
''' Holds one language, one database and one settings structure per instance. The reading methods
''' branch on m_LanguageType, and InsertHandler overwrites that field, so a caller that mixes
''' languages changes the state that later calls see.
''' </summary>
Public Class TryCatchHandler
    ''' <summary>
    ''' IDE automation object. InsertHandler uses it to reach the active document, to make that
    ''' document modifiable and to open the undo context.
    ''' </summary>
    Private m_dteMain As EnvDTE80.DTE2

    ''' <summary>
    ''' Team database holding the Languages and EHTemplates tables. It is Nothing after the
    ''' one-argument constructor, and then every database lookup leaves the scheme in its initial
    ''' state.
    ''' </summary>
    Private m_DBTeam As DAO.Database
    ''' <summary>
    ''' Option flags read by GetScheme_CanGetParentHandler and by the AreSettingsValid methods; the
    ''' one-argument constructor never assigns them.
    ''' </summary>
    Private m_Settings As TryCatchSettings
    ''' <summary>
    ''' Selected language. VB and C# are handled; eltOther makes GetScheme return the initial scheme
    ''' and AreSettingsValid return False.
    ''' </summary>
    Private m_LanguageType As ELanguageType

#Region "Constructors, Destructors and Initializers"
    ''' <summary>
    ''' Creates a new TryCatchHandler object.
    ''' </summary>
    ''' <param name="DTEMainObject">A DTE2 object reference.</param>
    Public Sub New(ByVal DTEMainObject As EnvDTE80.DTE2)
        ' Only the IDE object is stored here. The language can be set later through LanguageName,
        ' or by InsertHandler from its language code.
        m_dteMain = DTEMainObject
    End Sub

    ''' <summary>
    ''' Creates a new TryCatchHandler object based on the passed settings.
    ''' </summary>
    ''' <param name="DTEMainObject">A DTE2 object reference.</param>
    ''' <param name="DBTeamDatabase">A DAO.Database object referring to the team database.</param>
    ''' <param name="SettingsStructure">A structure containing the settings used by this class.</param>
    Public Sub New(ByVal DTEMainObject As EnvDTE80.DTE2, ByVal DBTeamDatabase As DAO.Database, ByVal SettingsStructure As TryCatchSettings)
        Me.m_dteMain = DTEMainObject
        m_DBTeam = DBTeamDatabase
        m_Settings = SettingsStructure
    End Sub

    ''' <summary>
    ''' Creates a new TryCatchHandler object based on the passed settings.
    ''' </summary>
    ''' <param name="DTEMainObject">A DTE2 object reference.</param>
    ''' <param name="DBTeamDatabase">A DAO.Database object referring to the team database.</param>
    ''' <param name="SettingsStructure">A structure containing the settings used by this class.</param>
    ''' <param name="LanguageName">The language identifier of the code model.</param>
    Public Sub New(ByVal DTEMainObject As EnvDTE80.DTE2, ByVal DBTeamDatabase As DAO.Database, ByVal SettingsStructure As TryCatchSettings, ByVal LanguageName As String)
        Me.m_dteMain = DTEMainObject
        m_DBTeam = DBTeamDatabase
        m_Settings = SettingsStructure
        ' The language identifier is mapped here, so GetScheme and AreSettingsValid can be used
        ' right after construction.
        SetLangType(LanguageName)
    End Sub

    ''' <summary>
    ''' Write-only, so callers can switch the language of an existing instance; the value goes
    ''' through the same mapping as the four-argument constructor.
    ''' </summary>
    Public WriteOnly Property LanguageName() As String
        Set(ByVal value As String)
            SetLangType(value)
        End Set
    End Property

    ''' <summary>
    ''' Maps a code model language identifier to ELanguageType by exact string match. One GUID maps
    ''' to VB, the other to C#, and any other text, including the same GUID in another letter case
    ''' or without braces, falls to eltOther.
    ''' </summary>
    Private Sub SetLangType(ByVal sLangName As String)
        Select Case sLangName
            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                m_LanguageType = ELanguageType.eltVBasic
            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                m_LanguageType = ELanguageType.eltCSharp
            Case Else
                m_LanguageType = ELanguageType.eltOther
        End Select
    End Sub
#End Region

#Region "Default Handler"
    ''' <summary>
    ''' Returns the default handler for the requested language.
    ''' </summary>
    ''' <returns>A HandlerScheme structure.</returns>
    Public Function GetDefaultScheme() As HandlerScheme
        ' Declared before the Try so that the inner Catch can leave it Nothing when the table
        ' cannot be opened.
        Dim rsLanguages As DAO.Recordset = Nothing

        ' A cached scheme is returned only after a successful read has set the matching Read flag.
        ' When no default template is found the flag stays False, so each later call queries the
        ' database again.
        If (m_LanguageType = ELanguageType.eltVBasic) AndAlso VBDefaultSchemeRead Then
            Return VBDefaultScheme
        ElseIf (m_LanguageType = ELanguageType.eltCSharp) AndAlso CSDefaultSchemeRead Then
            Return CSDefaultScheme
        Else
            Dim rsTemplates As DAO.Recordset
            Dim lLanguageID As Long = -1
            Dim tDefaultEHScheme As New HandlerScheme
            Dim iLangNdx As Integer

            tDefaultEHScheme.SetInitialData()             'set data to "parent scheme not applicable"

            ' Language rows are found by the fixed keys 1 for VB and 2 for C#. For eltOther the
            ' initial scheme is returned without touching the database.
            If m_LanguageType = ELanguageType.eltVBasic Then
                iLangNdx = 1
            ElseIf m_LanguageType = ELanguageType.eltCSharp Then
                iLangNdx = 2
            Else
                'no other languages supported at present, exit
                Return tDefaultEHScheme
            End If

            Try
                ' Without a database the scheme stays initial and nothing is cached.
                If (Not m_DBTeam Is Nothing) Then
                    'open the Languages table and store the ID of the language
                    Try
                        rsLanguages = m_DBTeam.OpenRecordset("Languages", RecordsetTypeEnum.dbOpenTable)
                    Catch
                        'rsLanguages remains NULL
                    End Try

                    ' A failed open only shows a message. lLanguageID stays -1, so the template
                    ' query below is skipped.
                    If rsLanguages Is Nothing Then
                        MsgBox("There was a problem opening the 'Languages' table.", MsgBoxStyle.Critical, "CodeSMART")
                    Else
                        With rsLanguages
                            ' Seek works on the table-type recordset through its LangID index, and
                            ' NoMatch reports whether a row with that key exists.
                            .Index = "LangID"
                            .Seek("=", iLangNdx)

                            If Not .NoMatch Then 'language found
                                ' A language whose SupportsEH column is False keeps lLanguageID at
                                ' -1, which means it gets no default scheme.
                                If CBool(.Fields("SupportsEH").Value) Then
                                    lLanguageID = CLng(.Fields("LangID").Value)
                                End If
                            End If
                            .Close()
                        End With
                        rsLanguages = Nothing
                    End If

                    ' Only a positive ID passes, so both a missing language row and an unsupported
                    ' language end here.
                    If lLanguageID > 0 Then
                        ' The ID is a Long read from the database, so concatenating it gives a
                        ' plain numeric filter; an ID of 3, for example, gives CategID = 3.
                        rsTemplates = m_DBTeam.OpenRecordset("SELECT * FROM EHTemplates WHERE (CategID = " & lLanguageID & ")", RecordsetTypeEnum.dbOpenDynaset)

                        If Not rsTemplates Is Nothing Then
                            With rsTemplates
                                ' An empty recordset has EOF and BOF both True, so the loop body
                                ' never runs. Otherwise rows are walked until the first one whose
                                ' Default column is True.
                                Do While (Not .EOF) And (Not .BOF) And (Not .RecordCount = 0)
                                    ' Only the first row marked Default is used; Exit Do leaves
                                    ' any later such rows unread.
                                    If CBool(.Fields("Default").Value) Then
                                        tDefaultEHScheme.IsValid = True
                                        tDefaultEHScheme.HandlerType = HandlerType.AHandler
                                        tDefaultEHScheme.Name = CStr(.Fields("Name").Value)
                                        tDefaultEHScheme.Header = CStr(.Fields("Header").Value)
                                        tDefaultEHScheme.Footer = CStr(.Fields("Footer").Value)

                                        ' The found scheme is copied into the cache slot for its
                                        ' language and the Read flag is set. Later calls for that
                                        ' language then return it at the top of this function.
                                        If m_LanguageType = ELanguageType.eltVBasic Then
                                            VBDefaultScheme = tDefaultEHScheme
                                            VBDefaultSchemeRead = True
                                        ElseIf m_LanguageType = ELanguageType.eltCSharp Then
                                            CSDefaultScheme = tDefaultEHScheme
                                            CSDefaultSchemeRead = True
                                        End If

                                        Exit Do
                                    Else
                                        .MoveNext()
                                    End If
                                Loop
                            End With
                        End If
                        rsTemplates.Close()
                        rsTemplates = Nothing
                    End If
                End If
            Catch
                'sorry, no default handler for you
                ' A row that can't be read gives no half-filled scheme, and its recordset is closed.
                tDefaultEHScheme.SetInitialData()
                If Not rsTemplates Is Nothing Then rsTemplates.Close()
            End Try
            ' Returns the filled default scheme, or the initial one set at the start of this
            ' branch.
            Return tDefaultEHScheme
        End If
    End Function
#End Region

#Region "Scheme Retrieval"
    ''' <summary>
    ''' Retrieves a handler scheme based on the external conditions.
    ''' </summary>
    ''' <param name="ceX">A CodeElement for which to retrieve the handler scheme.</param>
    ''' <param name="ParentHandlerScheme">A HandlerScheme structure to be considered as parent scheme.</param>
    ''' <param name="RequestedHandlerScheme">A HandlerScheme structure containing a new scheme to be set for the ceX element.</param>
    ''' <param name="LookUpForParentHandler">Looks for a parent handler rather than a parent handler scheme.</param>
    ''' <param name="IgnoreBadSettings">Configuration settings to be ignored (i.e. insert also on certain blocks of code or declarations).</param>
    ''' <param name="CheckHandlerValidity">Indicates if the retrieved header should be compared agains the database for validation.</param>
    ''' <returns>A HandlerScheme structure.</returns>
    Public Function GetScheme(ByVal ceX As EnvDTE.CodeElement, _
                              ByVal ParentHandlerScheme As HandlerScheme, _
                              ByVal RequestedHandlerScheme As HandlerScheme, _
                              Optional ByVal LookUpForParentHandler As Boolean = False, _
                              Optional ByVal IgnoreBadSettings As Boolean = False, _
                              Optional ByVal CheckHandlerValidity As Boolean = True) As HandlerScheme
        'returns a valid scheme depending on the current location
        Dim tHandlerScheme As HandlerScheme
        ' Starts from the initial scheme, which is what the early exits for a missing element or
        ' an unsupported language return.
        tHandlerScheme = New HandlerScheme
        tHandlerScheme.SetInitialData()

        If ceX Is Nothing Then Return tHandlerScheme
        If m_LanguageType = ELanguageType.eltOther Then Return tHandlerScheme 'non-supported language not interested here

        ' A named requested scheme overrides everything. The marker above the element is read
        ' without database validation, a marker naming a different template is replaced through
        ' InsertHandler, and the requested scheme is returned exactly as it was passed.
        If Not RequestedHandlerScheme.Name Is Nothing AndAlso RequestedHandlerScheme.Name.Length > 0 Then
            tHandlerScheme = GetScheme_GetHandlerFromCode(ceX, False)
            ' Example: a requested "Std" with the marker "<Std>" already in code reads back as
            ' "Std" once the brackets are stripped, so nothing is written; the marker "<Old>"
            ' reads as "Old" and is replaced.
            If tHandlerScheme.Name <> RequestedHandlerScheme.Name Then
                If m_LanguageType = ELanguageType.eltVBasic Then
                    InsertHandler(ceX, RequestedHandlerScheme.Name, "VB")
                ElseIf m_LanguageType = ELanguageType.eltCSharp Then
                    InsertHandler(ceX, RequestedHandlerScheme.Name, "CS")
                End If
            End If
            Return RequestedHandlerScheme
        End If

        ' CheckHandlerValidity decides whether the marker's name must match an EHTemplates row for
        ' this language.
        tHandlerScheme = GetScheme_GetHandlerFromCode(ceX, CheckHandlerValidity)

        ' An invalid result, a skip marker or a named handler all end the lookup here. Only a
        ' valid scheme of some other handler type goes on to the parent and default handling
        ' below.
        If Not tHandlerScheme.IsValid Then
            Return tHandlerScheme
        ElseIf tHandlerScheme.HandlerType = HandlerType.SKIPHandler Then
            Return tHandlerScheme
        ElseIf tHandlerScheme.HandlerType = HandlerType.AHandler Then
            Return tHandlerScheme
        End If

        'if NO handler found in the code then get the parent handler scheme if settings permit
        If Not GetScheme_CanGetParentHandler(ceX, IgnoreBadSettings) Then
            'wrong place to add error handling
            tHandlerScheme.IsValid = False
            ' IsValid is cleared, so callers can tell that under the current settings this element
            ' may not inherit a handler.
            Return tHandlerScheme
        End If

        ' With LookUpForParentHandler set, the enclosing elements are searched. When none of them
        ' names a handler, the language default from GetDefaultScheme is used.
        If LookUpForParentHandler Then  'otherwise no need to go there, we DO NOT NEED a handler
            tHandlerScheme = GetScheme_GetParentHandler(ceX)
            If tHandlerScheme.HandlerType = HandlerType.NotSpecifiedHandler Then tHandlerScheme = GetDefaultScheme()
        ElseIf Not ParentHandlerScheme.Name Is Nothing Then
            Return ParentHandlerScheme
        Else
            ' With neither a lookup nor a parent scheme, the result is marked as not specified.
            tHandlerScheme.SetNotSpecifiedData()
        End If
        Return tHandlerScheme
    End Function

    ''' <summary>
    ''' Dispatches on the language; for any other language it returns Nothing. GetScheme exits
    ''' earlier for eltOther and never gets that far.
    ''' </summary>
    Private Function GetScheme_GetHandlerFromCode(ByVal ceX As EnvDTE.CodeElement, Optional ByVal CheckHandlerValidity As Boolean = True) As HandlerScheme
        Dim tHandlerScheme As HandlerScheme

        If m_LanguageType = ELanguageType.eltVBasic Then
            tHandlerScheme = GetScheme_GetHandlerFromCode_VB(ceX, CheckHandlerValidity)
        ElseIf m_LanguageType = ELanguageType.eltCSharp Then
            tHandlerScheme = GetScheme_GetHandlerFromCode_CS(ceX, CheckHandlerValidity)
        Else
            tHandlerScheme = Nothing
        End If

        Return tHandlerScheme
    End Function

    Private Function GetScheme_GetHandlerFromCode_VB(ByVal ceX As EnvDTE.CodeElement, Optional ByVal CheckHandlerValidity As Boolean = True) As HandlerScheme
        Dim epStart As EnvDTE.EditPoint
        Dim sLineText As String = ""
        Dim bExitLoop As Boolean
        Dim sHandlerLine As String = ""
        Dim tHandlerScheme As HandlerScheme

        tHandlerScheme = New HandlerScheme
        tHandlerScheme.SetInitialData()

        epStart = Globals.Utils.GetStartPoint(ceX)
        epStart.StartOfLine()
        ' bExitLoop stays True while the scan goes on, and each stop condition sets it False.
        bExitLoop = True

        Do While bExitLoop
            With epStart
                If .Line = 1 Then
                    bExitLoop = False
                Else
                    .LineUp(1)
                    ' GetLines(n, n + 1) returns line n alone, without its line break.
                    sLineText = .GetLines(.Line, .Line + 1)

                    If IsHandlerLine(sLineText, sHandlerLine) Then 'we have a handler line
                        bExitLoop = False
                    ElseIf Not (LocalUtils.IsCommentLine(sLineText, Me.m_LanguageType) Or sLineText.Trim.Length = 0) Then
                        bExitLoop = False
                    End If
                End If
            End With
        Loop

        ' When no marker was found, sHandlerLine is still empty, and CheckHandler turns that into
        ' a not-specified scheme.
        CheckHandler(sHandlerLine, tHandlerScheme, CheckHandlerValidity)
        Return tHandlerScheme
    End Function

    ''' <summary>
    ''' Does the same upward scan as the VB reader, with two additions: lines accepted by
    ''' LocalUtils.IsDiezLine are passed over like comments, and block comments are skipped as a
    ''' whole.
    ''' </summary>
    Private Function GetScheme_GetHandlerFromCode_CS(ByVal ceX As EnvDTE.CodeElement, Optional ByVal CheckHandlerValidity As Boolean = True) As HandlerScheme
        Dim epStart As EnvDTE.EditPoint
        Dim sLineText As String = ""
        Dim bExitLoop As Boolean
        Dim bCommentStarted As Boolean
        Dim sHandlerLine As String = ""
        Dim tHandlerScheme As HandlerScheme

        tHandlerScheme = New HandlerScheme
        tHandlerScheme.SetInitialData()

        epStart = Globals.Utils.GetStartPoint(ceX)
        epStart.StartOfLine()
        bCommentStarted = False
        bExitLoop = True

        Do While bExitLoop
            With epStart
                If .Line = 1 Then
                    bExitLoop = False
                Else
                    .LineUp(1)
                    sLineText = .GetLines(.Line, .Line + 1)

                    If Not bCommentStarted Then
                        If InStr(sLineText, "*/", CompareMethod.Text) > 0 Then bCommentStarted = True
                    End If

                    If Not bCommentStarted Then
                        If IsHandlerLine(sLineText, sHandlerLine) Then 'we have a handler line
                            bExitLoop = False
                        ElseIf Not (LocalUtils.IsCommentLine(sLineText, Me.m_LanguageType) Or sLineText.Trim.Length = 0 Or LocalUtils.IsDiezLine(sLineText)) Then
                            bExitLoop = False
                        End If
                    Else
                        If InStr(sLineText, "/*", CompareMethod.Text) > 0 Then
                            If Not Left(sLineText.Trim, 2).Equals("//") Then bCommentStarted = False
                        End If
                    End If
                End If
            End With
        Loop

        CheckHandler(sHandlerLine, tHandlerScheme, CheckHandlerValidity)
        Return tHandlerScheme
    End Function

    ''' <summary>
    ''' Decides whether an element without its own marker may inherit a scheme. Classes, modules,
    ''' structs and properties always may, and other kinds except functions may not. A function may
    ''' only when insertion is enabled for some function kind and the matching use-parent flag is
    ''' set. IgnoreBadSettings skips these checks for any element that is not Nothing.
    ''' </summary>
    Private Function GetScheme_CanGetParentHandler(ByVal ceX As EnvDTE.CodeElement, ByVal IgnoreBadSettings As Boolean) As Boolean
        Dim cfX As EnvDTE.CodeFunction
        Dim epX As EnvDTE.EditPoint
        Dim sTempLine As String = ""
        GetScheme_CanGetParentHandler = False

        If ceX Is Nothing Then Exit Function
        GetScheme_CanGetParentHandler = True

        If IgnoreBadSettings Then Exit Function
        'bad settings are overriden by this parameter - i.e. insert the handler in an enum even when 'insert into declarations' option is false

        If Not (ceX.Kind = EnvDTE.vsCMElement.vsCMElementClass Or ceX.Kind = EnvDTE.vsCMElement.vsCMElementModule Or ceX.Kind = EnvDTE.vsCMElement.vsCMElementStruct) AndAlso ceX.Kind <> EnvDTE.vsCMElement.vsCMElementProperty Then
            GetScheme_CanGetParentHandler = False

            If ceX.Kind = EnvDTE.vsCMElement.vsCMElementFunction Then
                ' The double negation holds when bInsertInEntryPoints or bInsertInNonEntryPoints
                ' is set; with both off, a function never inherits.
                If Not (Not m_Settings.bInsertInEntryPoints And Not m_Settings.bInsertInNonEntryPoints) Then
                    cfX = CType(ceX, EnvDTE.CodeFunction)
                    epX = Globals.Utils.GetStartPoint(cfX)

                    If Me.m_LanguageType = ELanguageType.eltVBasic Then
                        ' Reads from the element's start line to the body's start line, so a
                        ' header spread over several lines is read whole.
                        sTempLine = epX.GetLines(Globals.Utils.GetStartPoint(cfX).Line, cfX.GetStartPoint(EnvDTE.vsCMPart.vsCMPartBody).Line)
                        ' Joining continued lines and lowering the case lets " handles " and "
                        ' implements " be found wherever the header breaks. For example, "Sub A()
                        ' _", a line break, then "Handles B.Click" becomes "sub a() handles
                        ' b.click".
                        sTempLine = sTempLine.Replace(" _" & System.Environment.NewLine, " ").ToLower
                        ' In VB an entry point is an event handler, an interface implementation or
                        ' a constructor. Entry points follow bEPUseParentScheme, and all other
                        ' functions follow bNEPUseParentScheme.
                        If (sTempLine.IndexOf(" handles ") >= 0) Or (sTempLine.IndexOf(" implements ") >= 0) Or (cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor) Then
                            If (m_Settings.bEPUseParentScheme) Then
                                GetScheme_CanGetParentHandler = True
                            End If
                        Else
                            If (m_Settings.bNEPUseParentScheme) Then
                                GetScheme_CanGetParentHandler = True
                            End If
                        End If
                    Else
                        ' For C# only constructors count as entry points.
                        If cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
                            If m_Settings.bEPUseParentScheme Then GetScheme_CanGetParentHandler = True
                        Else
                            If m_Settings.bNEPUseParentScheme Then GetScheme_CanGetParentHandler = True
                        End If
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the chain from the element out to its enclosing types and returns the first real
    ''' handler found along it.
    ''' </summary>
    Private Function GetScheme_GetParentHandler(ByVal ceX As EnvDTE.CodeElement) As HandlerScheme
        Dim tdX As EnvDTE.TextDocument = Nothing
        Dim sFullName As String = ""
        Dim ceTemp As EnvDTE.CodeElement
        Dim colPathTree As New Collection, lNdx As Integer, tHandlerScheme As HandlerScheme

        tHandlerScheme = New HandlerScheme
        tHandlerScheme.SetInitialData()

        ' The element is found again inside its file's code model by comparing FullName.
        sFullName = ceX.FullName

        Try
            ' Any failure reaching the TextDocument leaves tdX Nothing, and the initial scheme is
            ' returned.
            tdX = CType(ceX.ProjectItem.Document.Object("TextDocument"), EnvDTE.TextDocument)
        Catch
            'thanks for your support
        End Try

        'if no text document, there is nothing to look up
        If tdX Is Nothing Then Return tHandlerScheme

        'start top-down
        For Each ceTemp In tdX.Parent.ProjectItem.FileCodeModel.CodeElements
            ' The recursive search appends elements as it unwinds, so colPathTree runs from the
            ' element itself outward. Example: a function F in class C in namespace N gives F, C,
            ' N.
            If GetScheme_GetParentHandler_CodeElExists(ceTemp, sFullName, colPathTree) Then
                colPathTree.Add(ceTemp)
                Exit For
            End If
        Next ceTemp

        ' In that example F is checked first, then C. The walk stops at the first namespace, so
        ' markers above namespaces are never read.
        For lNdx = 1 To colPathTree.Count
            ceTemp = CType(colPathTree.Item(lNdx), EnvDTE.CodeElement)

            If ceTemp.Kind = EnvDTE.vsCMElement.vsCMElementNamespace Then
                Exit For
            End If

            ' Uses the default CheckHandlerValidity of True, so each marker found is checked
            ' against the database.
            tHandlerScheme = GetScheme_GetHandlerFromCode(ceTemp)

            ' Stops on the first valid scheme whose type is not "not specified". If nothing
            ' qualifies, the last scheme read is returned.
            If tHandlerScheme.IsValid And (Not tHandlerScheme.HandlerType = HandlerType.NotSpecifiedHandler) Then Exit For
        Next lNdx

        Return tHandlerScheme
    End Function

    ''' <summary>
    ''' Searches depth-first below ceX for the element whose FullName equals sName. On success each
    ''' level appends the child it went into, so the caller receives the path innermost first and
    ''' adds the top-level element itself.
    ''' </summary>
    Private Function GetScheme_GetParentHandler_CodeElExists(ByVal ceX As EnvDTE.CodeElement, _
                                                             ByVal sName As String, _
                                                             ByRef colTree As Collection) As Boolean
        Dim ceTemp As EnvDTE.CodeElement
        Dim cpX As EnvDTE.CodeProperty, cnX As EnvDTE.CodeNamespace, ccX As EnvDTE.CodeClass
        Dim cmX As EnvDTE.CodeStruct
        GetScheme_GetParentHandler_CodeElExists = False

        ' When reading FullName throws, the element and everything below it count as not found.
        Try    'when for example func is a lambda
            If ceX.FullName = sName Then
                'found it !
                GetScheme_GetParentHandler_CodeElExists = True
                Exit Function
            End If
        Catch
            GetScheme_GetParentHandler_CodeElExists = False
            Exit Function
        End Try

        Select Case ceX.Kind
            Case EnvDTE.vsCMElement.vsCMElementStruct
                cmX = CType(ceX, EnvDTE.CodeStruct)

                For Each ceTemp In cmX.Members
                    ' An error from one member is swallowed, so the search goes on with that
                    ' member's siblings.
                    Try
                        If GetScheme_GetParentHandler_CodeElExists(ceTemp, sName, colTree) Then
                            colTree.Add(ceTemp)
                            GetScheme_GetParentHandler_CodeElExists = True
                            Exit Function
                        End If
                    Catch

                    End Try
                Next ceTemp

            Case EnvDTE.vsCMElement.vsCMElementNamespace
                cnX = CType(ceX, EnvDTE.CodeNamespace)

                For Each ceTemp In cnX.Members
                    Try
                        If GetScheme_GetParentHandler_CodeElExists(ceTemp, sName, colTree) Then
                            colTree.Add(ceTemp)
                            GetScheme_GetParentHandler_CodeElExists = True
                            Exit Function
                        End If
                    Catch

                    End Try
                Next ceTemp

            ' A property is searched through its getter first and then its setter.
            Case EnvDTE.vsCMElement.vsCMElementProperty
                cpX = CType(ceX, EnvDTE.CodeProperty)

                ceTemp = CType(cpX.Getter, EnvDTE.CodeElement)
                If GetScheme_GetParentHandler_CodeElExists(ceTemp, sName, colTree) Then
                    colTree.Add(ceTemp)
                    GetScheme_GetParentHandler_CodeElExists = True
                    Exit Function
                Else
                    ceTemp = CType(cpX.Setter, EnvDTE.CodeElement)
                    If GetScheme_GetParentHandler_CodeElExists(ceTemp, sName, colTree) Then
                        colTree.Add(cpX.Setter)
                        GetScheme_GetParentHandler_CodeElExists = True
                        Exit Function
                    End If
                End If

            ' Classes and modules are both walked through CodeClass members.
            Case EnvDTE.vsCMElement.vsCMElementClass, EnvDTE.vsCMElement.vsCMElementModule
                ccX = CType(ceX, EnvDTE.CodeClass)

                For Each ceTemp In ccX.Members
                    Try
                        If GetScheme_GetParentHandler_CodeElExists(ceTemp, sName, colTree) Then
                            colTree.Add(ceTemp)
                            GetScheme_GetParentHandler_CodeElExists = True
                            Exit Function
                        End If
                    Catch

                    End Try
                Next ceTemp
            ' Other kinds, such as functions, have no members searched, so a match there must be
            ' the element itself.
            Case Else

        End Select
    End Function
#End Region

#Region "Scheme Validation"
    ''' <summary>
    ''' Turns raw marker text such as "&lt;Std&gt;" into a scheme and writes it to ResultedScheme.
    ''' Empty text means no marker and gives a not-specified scheme. With validation, "&lt;Skip&gt;"
    ''' gives the skip scheme and any other name must match an EHTemplates row; without validation
    ''' the brackets are stripped and the name is taken as it is.
    ''' </summary>
    Private Sub CheckHandler(ByVal HandlerName As String, ByRef ResultedScheme As HandlerScheme, Optional ByVal CheckHandlerValidity As Boolean = True)
        Dim tHandlerScheme As HandlerScheme
        tHandlerScheme = New HandlerScheme
        tHandlerScheme.SetInitialData()

        'checks for an existing handler name and returns the appropriate scheme
        If HandlerName.Trim.Length = 0 Then
            tHandlerScheme.SetNotSpecifiedData()
        Else
            If CheckHandlerValidity Then
                If HandlerName.Trim.Length = 0 Then
                    tHandlerScheme.SetNotSpecifiedData()
                ElseIf HandlerName.Trim.Equals("<Skip>") Then
                    tHandlerScheme.SetSkipData()
                Else
                    CheckHandler_SetHandlerFromDb(HandlerName, tHandlerScheme)
                End If
            Else
                tHandlerScheme.HandlerType = HandlerType.AHandler
                ' Strips the first and last characters, so "<Std>" gives "Std". Text of two
                ' characters or fewer leaves Name as SetInitialData set it.
                If HandlerName.Trim.Length > 2 Then tHandlerScheme.Name = HandlerName.Substring(1, HandlerName.Length - 2)

                ' A stripped name of "Skip" becomes the skip scheme, matching the "<Skip>" test of
                ' the validating path.
                If tHandlerScheme.Name.Equals("Skip") Then tHandlerScheme.SetSkipData()
            End If
        End If

        ResultedScheme = tHandlerScheme
    End Sub

    ''' <summary>
    ''' Looks up the template named by a bracketed marker in EHTemplates for the current language.
    ''' ResultedScheme is set to the initial scheme first, so every early exit leaves a defined
    ''' result.
    ''' </summary>
    Private Sub CheckHandler_SetHandlerFromDb(ByVal HandlerName As String, ByRef ResultedScheme As HandlerScheme)
        Dim rsLanguages As DAO.Recordset = Nothing
        Dim rsTemplates As DAO.Recordset
        Dim qdTemplates As DAO.QueryDef
        Dim lLanguageID As Long = -1
        Dim tHandlerScheme As New HandlerScheme
        Dim iLangNdx As Integer

        tHandlerScheme.SetInitialData()
        ResultedScheme = tHandlerScheme

        If m_LanguageType = ELanguageType.eltVBasic Then
            iLangNdx = 1
        ElseIf m_LanguageType = ELanguageType.eltCSharp Then
            iLangNdx = 2
        Else
            Exit Sub
        End If

        Try
            If (Not m_DBTeam Is Nothing) Then
                'open the Languages table and store the ID of the language
                Try
                    rsLanguages = m_DBTeam.OpenRecordset("Languages", RecordsetTypeEnum.dbOpenTable)
                Catch
                    'rsLanguages remains NULL
                End Try

                If rsLanguages Is Nothing Then
                    MsgBox("There was a problem opening the 'Languages' table.", MsgBoxStyle.Critical, "CodeSMART")
                Else
                    With rsLanguages
                        .Index = "LangID"
                        .Seek("=", iLangNdx)

                        If Not .NoMatch Then 'language found
                            If CBool(.Fields("SupportsEH").Value) Then
                                lLanguageID = CLng(.Fields("LangID").Value)
                            End If
                        End If
                        .Close()
                    End With
                    rsLanguages = Nothing
                End If

                If lLanguageID > 0 Then
                    ' The name is passed through a PARAMETERS clause rather than concatenated, so
                    ' quotes in a marker name do not change the SQL text; only the numeric
                    ' language ID is concatenated.
                    qdTemplates = m_DBTeam.CreateQueryDef("", "PARAMETERS pHandlerName Text; SELECT * FROM EHTemplates WHERE (CategID = " & lLanguageID & ") AND (Name = pHandlerName)")
                    ' Expects the marker text with its brackets, so "<Std>" is queried as "Std".
                    qdTemplates.Parameters("pHandlerName").Value = HandlerName.Substring(1, HandlerName.Length - 2)
                    rsTemplates = qdTemplates.OpenRecordset(RecordsetTypeEnum.dbOpenDynaset)

                    If Not rsTemplates Is Nothing Then
                        With rsTemplates
                            Do While (Not .EOF) And (Not .BOF) And (Not .RecordCount = 0)
                                ' Checks the name again with String.Equals, which compares
                                ' case-sensitively, so a row whose name differs only in letter
                                ' case is passed over.
                                If HandlerName.Equals("<" & CStr(.Fields("Name").Value) & ">") Then
                                    tHandlerScheme.IsValid = True
                                    tHandlerScheme.HandlerType = HandlerType.AHandler
                                    tHandlerScheme.Name = CStr(.Fields("Name").Value)
                                    tHandlerScheme.Header = CStr(.Fields("Header").Value)
                                    tHandlerScheme.Footer = CStr(.Fields("Footer").Value)
                                    Exit Do
                                Else
                                    .MoveNext()
                                End If
                            Loop
                        End With
                    End If
                    rsTemplates.Close()
                    rsTemplates = Nothing
                End If
            End If
        Catch
            'sorry, no handler for you
            ' A row that can't be read gives no half-filled scheme, and its recordset is closed.
            tHandlerScheme.SetInitialData()
            If Not rsTemplates Is Nothing Then rsTemplates.Close()
        End Try

        ' Assigned again at the end to return the filled scheme, or the initial one after a
        ' failure.
        ResultedScheme = tHandlerScheme
    End Sub

    ''' <summary>
    ''' Recognises a marker only at the very start of the trimmed line, with the exact
    ''' case-sensitive prefix for the language, and returns the rest trimmed. For example, "  '
    ''' CSEH: &lt;Std&gt; " gives "&lt;Std&gt;". HandlerName is left untouched when the line is not
    ''' a marker.
    ''' </summary>
    Private Function IsHandlerLine(ByVal Line As String, ByRef HandlerName As String) As Boolean
        Dim sTest As String = Line.Trim

        IsHandlerLine = False

        Select Case Me.m_LanguageType
            Case ELanguageType.eltVBasic
                If InStr(sTest, "' CSEH:", CompareMethod.Binary) = 1 Then
                    HandlerName = sTest.Substring("' CSEH:".Length, sTest.Length - "' CSEH:".Length).Trim
                    IsHandlerLine = True
                End If
            Case ELanguageType.eltCSharp
                If InStr(sTest, "// CSEH:", CompareMethod.Binary) = 1 Then
                    HandlerName = sTest.Substring("// CSEH:".Length, sTest.Length - "// CSEH:".Length).Trim
                    IsHandlerLine = True
                End If
        End Select
    End Function

    ''' <summary>
    ''' Returns True only for a VB or C# function that is not a designer's InitializeComponent and
    ''' that the settings allow. For VB it also returns False when the function already contains an
    ''' On Error statement.
    ''' </summary>
    Public Function AreSettingsValid(ByVal ceX As EnvDTE.CodeElement) As Boolean
        AreSettingsValid = False

        If ceX.Kind <> EnvDTE.vsCMElement.vsCMElementFunction Then Exit Function 'leave silently, this is only for functions
        If Me.m_LanguageType = ELanguageType.eltOther Then Exit Function      'silently leave if a non-supported language is handled
        If IsInitializeComponentMethod(CType(ceX, EnvDTE.CodeFunction)) Then Exit Function

        'check to see if function settings allow error handler
        If Me.m_LanguageType = ELanguageType.eltVBasic Then
            AreSettingsValid = AreSettingsValid_VB(CType(ceX, EnvDTE.CodeFunction))
        ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
            AreSettingsValid = AreSettingsValid_CS(CType(ceX, EnvDTE.CodeFunction))
        End If
    End Function

    ''' <summary>
    ''' InitializeComponent counts only when its project item's SubType is one of the listed
    ''' designer kinds. The name and subtype are compared case-insensitively, and any failure while
    ''' reading them gives False.
    ''' </summary>
    Private Function IsInitializeComponentMethod(ByVal cfX As EnvDTE.CodeFunction) As Boolean
        Dim sSubType As String = ""

        Try
            If cfX.Name.ToLower.Equals("initializecomponent") Then
                'locate the item type
                Try
                    sSubType = CStr(cfX.ProjectItem.Properties.Item("SubType").Value)
                Catch
                    sSubType = ""
                End Try

                Select Case sSubType.ToLower
                    Case "component", "designer", "form", "usercontrol", "aspxcodebehind"
                        Return True
                    Case Else
                        Return False
                End Select
            End If
        Catch

        End Try

        Return False
    End Function

    ''' <summary>
    ''' Classifies the function the same way GetScheme_CanGetParentHandler does, then applies the
    ''' insertion flags. Each entry-point kind needs its own flag plus bInsertInEntryPoints, and
    ''' other functions need bInsertInNonEntryPoints. For example, a method with both Handles and
    ''' Implements needs bEventHandler, bImplementor and bInsertInEntryPoints all set.
    ''' </summary>
    Private Function AreSettingsValid_VB(ByVal cfX As EnvDTE.CodeFunction) As Boolean
        Dim epX As EnvDTE.EditPoint
        Dim sTempLine As String = ""
        Dim sTempCode As String = ""

        AreSettingsValid_VB = False
        epX = Globals.Utils.GetStartPoint(cfX)
        sTempLine = epX.GetLines(Globals.Utils.GetStartPoint(cfX).Line, cfX.GetStartPoint(EnvDTE.vsCMPart.vsCMPartBody).Line)

        sTempLine = sTempLine.Replace(" _" & System.Environment.NewLine, " ").ToLower
        If (sTempLine.IndexOf(" handles ") >= 0) Or (sTempLine.IndexOf(" implements ") >= 0) Or (cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor) Then
            ' Each failed test jumps past the success assignment, leaving the result False.
            If (sTempLine.IndexOf(" handles ") >= 0) And (Not m_Settings.bEventHandler Or Not m_Settings.bInsertInEntryPoints) Then GoTo SkipKeyword
            If (sTempLine.IndexOf(" implements ") >= 0) And (Not m_Settings.bImplementor Or Not m_Settings.bInsertInEntryPoints) Then GoTo SkipKeyword
            If (cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor) And (Not m_Settings.bConstructors Or Not m_Settings.bInsertInEntryPoints) Then GoTo SkipKeyword
        Else
            If Not m_Settings.bInsertInNonEntryPoints Then GoTo SkipKeyword
        End If

        'check for non-existing error handlers
        'if already existing, ignore
        sTempCode = epX.GetLines(Globals.Utils.GetStartPoint(cfX).Line, cfX.EndPoint.Line)

        ' Searches the whole text from the element's start to its end point, case-sensitively. "On
        ' Error Resume Next" or "On Error GoTo " in exactly that spelling blocks insertion, even
        ' inside a comment or a string.
        If sTempCode.IndexOf("On Error Resume Next") < 0 Then
            If sTempCode.IndexOf("On Error GoTo ") < 0 Then
                AreSettingsValid_VB = True  'offically, we're all set
            End If
        End If
SkipKeyword:
    End Function

    ''' <summary>
    ''' C# is judged on the flags alone. Constructors need bConstructors and bInsertInEntryPoints,
    ''' every other function needs bInsertInNonEntryPoints, and existing try blocks are not looked
    ''' for.
    ''' </summary>
    Private Function AreSettingsValid_CS(ByVal cfX As EnvDTE.CodeFunction) As Boolean
        Dim epX As EnvDTE.EditPoint

        AreSettingsValid_CS = False
        epX = Globals.Utils.GetStartPoint(cfX)

        If cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
            If (cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor) And (Not m_Settings.bConstructors Or Not m_Settings.bInsertInEntryPoints) Then GoTo SkipKeyword
        Else
            If Not m_Settings.bInsertInNonEntryPoints Then GoTo SkipKeyword
        End If

        AreSettingsValid_CS = True  'offically, we're all set
SkipKeyword:
    End Function
#End Region

#Region "Handler Insertion"
    ''' <summary>
    ''' Writes a marker naming sHandler above a class, module, struct, function or property,
    ''' replacing the nearest marker already there. The language code "VB" or "CS" also resets
    ''' m_LanguageType, which later calls on this instance will use. Any other code gives no marker
    ''' text, and an empty handler name returns at once.
    ''' </summary>
    Public Sub InsertHandler(ByVal ceX As EnvDTE.CodeElement, ByVal sHandler As String, ByVal sLanguage As String)
        Dim dX As EnvDTE.Document = Nothing
        Dim tsX As EnvDTE.TextSelection = Nothing
        Dim epStart As EnvDTE.EditPoint, epEnd As EnvDTE.EditPoint
        Dim sInsertionText As String = ""
        Dim lLine As Integer
        Dim bIsCodeProperty As Boolean
        Dim cuX As DraraRen.CUndoContext

        Select Case sLanguage
            Case "VB"
                Me.m_LanguageType = ELanguageType.eltVBasic
            Case "CS"
                Me.m_LanguageType = ELanguageType.eltCSharp
            Case Else
                Me.m_LanguageType = ELanguageType.eltOther
        End Select

        If sHandler.Length = 0 Then Exit Sub

        ' Without an element, the element under the caret of the active document is used, after
        ' that document is made modifiable. If that step fails, the method returns.
        If ceX Is Nothing Then
            Try
                dX = Me.m_dteMain.ActiveDocument
            Catch
                'no active document
            End Try
            If (Not dX Is Nothing) Then
                If IdeSupport.InsureDocumentIsModifiable(m_dteMain, dX) Then
                    Try
                        tsX = CType(dX.Selection, EnvDTE.TextSelection)
                    Catch
                        'there is no text in this document
                    End Try

                    If Not tsX Is Nothing Then
                        Dim csX As DraraRen.CSuppGlobalClass
                        ' CEFP is asked for the element at the caret, with the depthMethods limit.
                        csX = New DraraRen.CSuppGlobalClass

                        'get the parent element
                        ceX = csX.CEFP(dX, tsX.ActivePoint, DraraRen.CEFP_MaxDepth.depthMethods)
                    End If
                Else
                    Exit Sub
                End If
            End If
        End If
        ' Either route can leave ceX Nothing, and then nothing is inserted.
        If ceX Is Nothing Then Exit Sub
        ' Only these five kinds can take a marker; any other kind shows a message and stops.
        If Not (ceX.Kind = EnvDTE.vsCMElement.vsCMElementClass Or ceX.Kind = EnvDTE.vsCMElement.vsCMElementModule Or ceX.Kind = EnvDTE.vsCMElement.vsCMElementStruct Or ceX.Kind = EnvDTE.vsCMElement.vsCMElementFunction Or ceX.Kind = EnvDTE.vsCMElement.vsCMElementProperty) Then
            MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
            Exit Sub
        End If

        bIsCodeProperty = False
        Try
            If ceX.Kind = EnvDTE.vsCMElement.vsCMElementFunction Then
                ' A function whose parent casts to CodeProperty is an accessor, and a failed cast
                ' counts as not one. No marker is written above a getter or setter.
                bIsCodeProperty = CType(CType(ceX, EnvDTE.CodeFunction).Parent, EnvDTE.CodeProperty) IsNot Nothing
            End If
        Catch
            bIsCodeProperty = False
        End Try

        If bIsCodeProperty Then Exit Sub 'do not insert a handler in a codeproperty

        ' Removing an old marker and inserting the new one both happen inside one undo context
        ' named after the handler and the element.
        cuX = New DraraRen.CUndoContext
        cuX.Init(m_dteMain)
        cuX.OpenContext("Insert '" & sHandler & "' exception handler in '" & ceX.Name & "'", True)
        Try
            epStart = Globals.Utils.GetStartPoint(ceX)
            lLine = InsertHandler_GetInsertionLine(epStart, sLanguage)
            epStart.MoveToLineAndOffset(lLine, 1)
        Catch
            ' The context is closed before the exception is rethrown, so a failed search for the
            ' insertion line does not leave it open.
            If cuX.IsOpen Then cuX.CloseContext()
            Throw
        End Try
        epStart.StartOfLine()

        ' epEnd stays at the start of the line while Insert moves epStart past the new text, so
        ' SmartFormat re-indents just the new marker line.
        epEnd = epStart.CreateEditPoint

        If sLanguage.Equals("VB") Then
            ' The text matches what IsHandlerLine looks for, with the name in angle brackets;
            ' handler "Std" gives "' CSEH: <Std>".
            sInsertionText = "' CSEH: <" & sHandler & ">" & System.Environment.NewLine
        ElseIf sLanguage.Equals("CS") Then
            sInsertionText = "// CSEH: <" & sHandler & ">" & System.Environment.NewLine
        End If

        Try
            epStart.Insert(sInsertionText)
            epEnd.SmartFormat(epStart)
        Catch

        Finally
            ' Errors from inserting or formatting are dropped, and the context is closed either
            ' way.
            If Not cuX Is Nothing Then If cuX.IsOpen Then cuX.CloseContext()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the line where the new marker belongs, deleting an existing marker on the way; it
    ''' returns 0 for a language code other than VB or CS.
    ''' </summary>
    Private Function InsertHandler_GetInsertionLine(ByVal epX As EnvDTE.EditPoint, ByVal LanguageName As String) As Integer
        If LanguageName.Equals("VB") Then
            InsertHandler_GetInsertionLine = InsertHandler_GetInsertionLine_VB(epX)
        ElseIf LanguageName.Equals("CS") Then
            InsertHandler_GetInsertionLine = InsertHandler_GetInsertionLine_CS(epX)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Walks upward over comment lines from the element's start. If a marker is met, the point
    ''' stays on it. Otherwise, at the first line IsCommentLine rejects, it steps back down, ending
    ''' on the top line of the comment block, or on the element's own line when no comment is above
    ''' it.
    ''' </summary>
    Private Function InsertHandler_GetInsertionLine_VB(ByVal epX As EnvDTE.EditPoint) As Integer
        Dim sLineText As String = ""
        Dim bExitLoop As Boolean
        Dim lAddedLine As Integer
        Dim epTemp As EnvDTE.EditPoint

        lAddedLine = epX.Line
        Dim lOriginalLine As Integer = epX.Line
        epX.StartOfLine()

        'try to find the start of the comment block above the element
        Dim bIsHandlerLine As Boolean = False
        bExitLoop = True

        Do While bExitLoop
            With epX
                If .Line = 1 Then
                    bExitLoop = False
                Else
                    .LineUp(1)
                    sLineText = .GetLines(.Line, .Line + 1)
                    bIsHandlerLine = IsHandlerLine(sLineText, "' CSEH:")

                    If bIsHandlerLine Then
                        bExitLoop = False
                    Else
                        If Not LocalUtils.IsCommentLine(sLineText, Me.m_LanguageType) Then
                            bExitLoop = False
                            .LineDown(1)
                        End If
                    End If
                End If
            End With
        Loop


        If bIsHandlerLine Then
            Dim lHLine As Integer = epX.Line
            epTemp = epX.CreateEditPoint
            epTemp.LineDown(1)
            epTemp.StartOfLine()

            epX.Delete(epTemp)
            epX.MoveToLineAndOffset(lHLine, 1)
        End If

        lAddedLine = epX.Line

        Return lAddedLine
    End Function

    Private Function InsertHandler_GetInsertionLine_CS(ByVal epX As EnvDTE.EditPoint) As Integer
        Dim sLineText As String = ""
        Dim bExitLoop As Boolean
        Dim lAddedLine As Integer
        Dim epTemp As EnvDTE.EditPoint

        lAddedLine = epX.Line
        Dim lOriginalLine As Integer = epX.Line
        epX.StartOfLine()

        'try to find the start of the comment block above the element
        Dim bIsHandlerLine As Boolean = False
        Dim bCommentStarted As Boolean = False
        bExitLoop = True

        Do While bExitLoop
            With epX
                If .Line = 1 Then
                    bExitLoop = False
                Else
                    .LineUp(1)
                    sLineText = .GetLines(.Line, .Line + 1)

                    If Not bCommentStarted Then
                        If (InStr(sLineText, "*/", CompareMethod.Text) > 0) Then
                            If Not LocalUtils.IsCommentLine(sLineText, Me.m_LanguageType) Then  'we have an end-of-comment line from another comment
                                bCommentStarted = True
                            End If
                        End If
                    End If

                    If Not bCommentStarted Then
                        bIsHandlerLine = IsHandlerLine(sLineText, "// CSEH:")

                        If bIsHandlerLine Then
                            bExitLoop = False
                        Else
                            If Not (LocalUtils.IsCommentLine(sLineText, Me.m_LanguageType) Or LocalUtils.IsDiezLine(sLineText)) Then
                                bExitLoop = False
                                .LineDown(1)
                            End If
                        End If
                    Else
                        If (InStr(sLineText, "/*", CompareMethod.Text) > 0) Then
                            If Not LocalUtils.IsCommentLine(sLineText, Me.m_LanguageType) Then  'we have an start-of-comment line from another comment
                                bCommentStarted = False
                            End If
                        End If
                    End If
                End If
            End With
        Loop

        ' Removes an existing marker the same way as the VB version, so the new marker takes its
        ' place.
        If bIsHandlerLine Then
            Dim lHLine As Integer = epX.Line
            epTemp = epX.CreateEditPoint
            epTemp.LineDown(1)
            epTemp.StartOfLine()

            epX.Delete(epTemp)
            epX.MoveToLineAndOffset(lHLine, 1)
        End If

        lAddedLine = epX.Line

        Return lAddedLine
    End Function
#End Region
End Class

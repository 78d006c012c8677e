' Decides which exception-handling template, called a scheme here, applies to a code element in
' the editor, and writes or reads the "CSEH:" marker comment that names it. GetScheme is the main
' entry point. It either ensures a requested scheme's marker is in the code, or reads the marker
' found above the element by scanning upward past comments, blank lines and, for C#, block
' comments and '#' lines. A marker name is resolved against the EHTemplates table of a DAO
' database. When the element has no usable marker, GetScheme can fall back to a caller-supplied
' parent scheme, the marker of an enclosing element, or the database's default scheme, which is
' cached per language in GlobalConsts. The language must be set through the constructor,
' LanguageName or InsertHandler before lookups, because every marker prefix, scanning rule and
' language row depends on m_LanguageType.
Imports EnvDTE
Imports EnvDTE80
Imports DAO

Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility

Public Class TryCatchHandler

  ''' <summary>
  ''' Automation root; InsertHandler uses it to reach the active document, to check that the
  ''' document is modifiable and to open the undo context.
  ''' </summary>
  Private m_dteMain As EnvDTE.DTE
  ''' <summary>
  ''' Holds the Languages and EHTemplates tables; when it is Nothing, GetDefaultScheme and
  ''' CheckHandler_SetHandlerFromDb skip every query and return the initial scheme.
  ''' </summary>
  Private m_DBTeam As Database
  ''' <summary>
  ''' Read by GetScheme_CanGetParentHandler and the AreSettingsValid methods; the one-argument
  ''' constructor leaves it at its default value.
  ''' </summary>
  Private m_Settings As TryCatchSettings
  ''' <summary>
  ''' Picks the marker prefix, the scanning rules and the Languages row; InsertHandler overwrites it
  ''' from its sLanguage argument, which also affects later calls on the same instance.
  ''' </summary>
  Private m_LanguageType As ELanguageType


#Region "Constructors"
  ''' <summary>
  ''' Sets only the automation object, so m_DBTeam stays Nothing and database lookups return the
  ''' initial scheme.
  ''' </summary>
  Public Sub New(ByVal DTEMainObject As EnvDTE.DTE)
    Me.m_dteMain = DTEMainObject
  End Sub

  Public Sub New(ByVal DTEMainObject As EnvDTE.DTE, _
                 ByVal DBTeamDatabase As Database, _
                     ByVal SettingsStructure As TryCatchSettings)
    Me.m_dteMain = DTEMainObject
    Me.m_DBTeam = DBTeamDatabase
    Me.m_Settings = SettingsStructure
  End Sub

  ''' <summary>
  ''' Same as the three-argument constructor, plus resolving the language from LanguageName through
  ''' SetLangType.
  ''' </summary>
  Public Sub New(ByVal DTEMainObject As EnvDTE.DTE, _
                 ByVal DBTeamDatabase As Database, _
                     ByVal SettingsStructure As TryCatchSettings, _
                        ByVal LanguageName As String)
    Me.m_dteMain = DTEMainObject
    Me.m_DBTeam = DBTeamDatabase
    Me.m_Settings = SettingsStructure
    Me.SetLangType(LanguageName)
  End Sub

#End Region

#Region "Properties and other methods"

  ''' <summary>
  ''' Runs SetLangType, so the language can be changed after construction, and later calls use the
  ''' new value.
  ''' </summary>
  Public WriteOnly Property LanguageName() As String
    Set(ByVal Value As String)
      SetLangType(Value)
    End Set
  End Property

  ''' <summary>
  ''' The string must equal one of the two GUID literals exactly to select VB or C#.
  ''' </summary>
  Private Sub SetLangType(ByVal sLangName As String)
    Select Case sLangName
      Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
        Me.m_LanguageType = ELanguageType.eltVBasic

      Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
        Me.m_LanguageType = ELanguageType.eltCSharp

      ' Any other value, Nothing included, gives eltUnknown, under which GetScheme and
      ' GetDefaultScheme return the initial scheme.
      Case Else
        Me.m_LanguageType = ELanguageType.eltUnknown

    End Select
  End Sub

  ''' <summary>
  ''' Returns the cached default for the current language when one was stored earlier. Otherwise it
  ''' reads the Languages row with key 1 (VB) or 2 (C#), which must have SupportsEH set. It then
  ''' takes the first EHTemplates row in that category whose Default field is true and caches it.
  ''' When no such row exists, the initial scheme is returned and nothing is cached, so the next
  ''' call queries the database again.
  ''' </summary>
  Public Function GetDefaultScheme() As HandlerScheme

    Dim Result As HandlerScheme
    Dim ActiveLanguageID As Integer
    Dim ActiveLangID As Long
    Dim rsLangs As Recordset = Nothing
    Dim rsEHTemplates As Recordset

    If Me.m_LanguageType = ELanguageType.eltVBasic Then
      If GlobalConsts.VBDefaultSchemeRead Then
        Return GlobalConsts.VBDefaultScheme
      End If
    ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
      If GlobalConsts.CSDefaultSchemeRead Then
        Return GlobalConsts.CSDefaultScheme
      End If
    End If

    With Result
      .SetInitialData()

      ' Assigned early so that every Exit Function below returns the initial scheme.
      GetDefaultScheme = Result

      ' 1 and 2 are the Languages keys this code uses for VB and C#; an unknown language leaves
      ' the function with the initial scheme.
      If Me.m_LanguageType = ELanguageType.eltVBasic Then
        ActiveLanguageID = 1
      ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
        ActiveLanguageID = 2
      Else
        Exit Function
      End If

      Try
        ' Here we have to find the default scheme.
        If Not m_DBTeam Is Nothing Then

          ' Get the language Id.
          Try
            ' An open error is swallowed here, which leaves rsLangs as Nothing, so the user sees
            ' the message box instead of an exception.
            rsLangs = m_DBTeam.OpenRecordset("Languages", RecordsetTypeEnum.dbOpenTable)
          Catch
          End Try
          If rsLangs Is Nothing Then
            MsgBox("There was a problem opening the 'Languages' table.", MsgBoxStyle.Critical, "CodeSMART")
            Exit Function
          End If
          ' -1 acts as a "no usable language" sentinel; only a positive LangID leads to the
          ' template query.
          ActiveLangID = -1
          With rsLangs
            .Index = "LangID"
            ' DAO Seek works on a table-type recordset with its Index set first, which is why the
            ' table was opened with dbOpenTable.
            .Seek("=", ActiveLanguageID)

            If .NoMatch = False Then
              ' A language whose SupportsEH is false keeps ActiveLangID at -1, so no template row
              ' is read for it.
              If CBool(.Fields("SupportsEH").Value) Then
                ActiveLangID = CLng(.Fields("LangID").Value)
              End If
            End If

            .Close()
          End With
          rsLangs = Nothing

          If ActiveLangID > 0 Then
            ' Get the default scheme.
            rsEHTemplates = m_DBTeam.OpenRecordset("SELECT * FROM EHTemplates WHERE (CategID = " & ActiveLangID & ")", RecordsetTypeEnum.dbOpenDynaset)
            If rsEHTemplates IsNot Nothing Then

              ' Rows are read in recordset order, and the first one with Default true wins;
              ' without such a row, Result keeps its initial data.
              Do Until rsEHTemplates.EOF Or rsEHTemplates.BOF Or rsEHTemplates.RecordCount = 0

                If CBool(rsEHTemplates.Fields("Default").Value) Then
                  ' Found the scheme.
                  .IsValid = True
                  .HandlerType = HandlerType.AHandler
                  .Name = CStr(rsEHTemplates.Fields("Name").Value)
                  .Header = CStr(rsEHTemplates.Fields("Header").Value)
                  .Footer = CStr(rsEHTemplates.Fields("Footer").Value)

                  If Me.m_LanguageType = ELanguageType.eltVBasic Then
                    ' The cache is written only when a default row was found, so a failed lookup
                    ' is retried on the next call.
                    GlobalConsts.VBDefaultScheme = Result
                    GlobalConsts.VBDefaultSchemeRead = True

                  ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
                    GlobalConsts.CSDefaultScheme = Result
                    GlobalConsts.CSDefaultSchemeRead = True
                  End If

                  Exit Do
                End If

                rsEHTemplates.MoveNext()
              Loop

            End If

            rsEHTemplates.Close()
            rsEHTemplates = Nothing
          End If

        End If
      Catch
        ' A row that can't be read gives no half-filled scheme, and its recordset is closed.
        .SetInitialData()
        If rsEHTemplates IsNot Nothing Then rsEHTemplates.Close()
      End Try

      ' Carries either the filled scheme or the data reset by the Catch block.
      GetDefaultScheme = Result
    End With

  End Function

  ''' <summary>
  ''' Decision order: a non-empty requested name makes sure its marker is in the code and returns
  ''' it. Otherwise the element's own marker decides when it is invalid, Skip or a named handler.
  ''' Disallowed parent inheritance gives an invalid result. LookUpForParentHandler walks the
  ''' enclosing elements, then falls back to the default scheme. A ParentHandlerScheme with a name
  ''' comes next, and NotSpecified is the last resort.
  ''' </summary>
  Public Function GetScheme(ByVal ceX As CodeElement, _
                              ByVal ParentHandlerScheme As HandlerScheme, _
                                ByVal RequestedHandlerScheme As HandlerScheme, _
                                  Optional ByVal LookUpForParentHandler As Boolean = False, _
                                     Optional ByVal IgnoreBadSettings As Boolean = False, _
                                        Optional ByVal CheckHandlerValidity As Boolean = True) As HandlerScheme

    Dim ExistingHandlerScheme As HandlerScheme

    ExistingHandlerScheme.SetInitialData()

    ' Default result for the early exits on a Nothing element or an unknown language.
    GetScheme = ExistingHandlerScheme
    If ceX Is Nothing Then
      'Remark: This is a direct call caused by copy/paste or drag and drop. In this case if the called method does not handle
      '  Nothing this might lead to a crash because VS implementation is poor.
      Exit Function
    End If

    ' With no known language there is no marker syntax to read or write.
    If Me.m_LanguageType = ELanguageType.eltUnknown Then
      Exit Function
    End If

    ' Verify if a handler is specified in the 'RequestedHandlerScheme'
    If (RequestedHandlerScheme.Name Is Nothing) = False AndAlso RequestedHandlerScheme.Name.Length > 0 Then
      ' Verify if there is already an existing handler (can be the requested handler).
      ExistingHandlerScheme = GetScheme_GetHandlerFromCode(ceX, False)

      If ExistingHandlerScheme.Name <> RequestedHandlerScheme.Name Then
        ' Insert the handler because the requested handler differs from the existing handler.
        If Me.m_LanguageType = ELanguageType.eltVBasic Then
          ' Passing "VB"/"CS" keeps InsertHandler's own language reset consistent with
          ' m_LanguageType; InsertHandler replaces any marker already directly above the element.
          InsertHandler(ceX, RequestedHandlerScheme.Name, "VB")
        ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
          InsertHandler(ceX, RequestedHandlerScheme.Name, "CS")
        End If
      End If

      ' Return the requested handler.
      GetScheme = RequestedHandlerScheme
      Exit Function
    End If

    ' Verify if there is an existing handler.
    ExistingHandlerScheme = GetScheme_GetHandlerFromCode(ceX, CheckHandlerValidity)
    ' Tested first, so an invalid marker is returned as is, before its HandlerType is looked at.
    If ExistingHandlerScheme.IsValid = False Then
      GetScheme = ExistingHandlerScheme
      Exit Function

    ElseIf ExistingHandlerScheme.HandlerType = HandlerType.SKIPHandler Then
      GetScheme = ExistingHandlerScheme
      Exit Function

    ElseIf ExistingHandlerScheme.HandlerType = HandlerType.AHandler Then
      GetScheme = ExistingHandlerScheme
      Exit Function

    ElseIf GetScheme_CanGetParentHandler(ceX, IgnoreBadSettings) = False Then
      ' Return the result 'NotSpecifiedHandler' returned by the 'GetHandlerFromCode()' because there is no parent scheme to retrieve.
      ExistingHandlerScheme.IsValid = False
      GetScheme = ExistingHandlerScheme
      Exit Function

    End If

    If LookUpForParentHandler Then
      ' Inherit from the nearest enclosing element that carries a usable marker.
      ExistingHandlerScheme = GetScheme_GetParentHandler(ceX)

      ' No enclosing marker was found, so the database default (cached or freshly read) is used.
      If ExistingHandlerScheme.HandlerType = HandlerType.NotSpecifiedHandler Then
        ' Get the default scheme.
        ExistingHandlerScheme = GetDefaultScheme()
      End If

      GetScheme = ExistingHandlerScheme
      Exit Function

    ElseIf ParentHandlerScheme.Name Is Nothing = False Then

      GetScheme = ParentHandlerScheme
      Exit Function

    End If

    ' Return the result 'NotSpecifiedHandler' returned by the 'GetHandlerFromCode()' because there is no parent scheme to be retrieved.
    ExistingHandlerScheme.SetNotSpecifiedData()
    GetScheme = ExistingHandlerScheme
    Exit Function

  End Function

#Region "Get..."
  ''' <summary>
  ''' Callers rule out the unknown language before reaching this dispatch.
  ''' </summary>
  Private Function GetScheme_GetHandlerFromCode(ByVal ceX As CodeElement, Optional ByVal CheckHandlerValidity As Boolean = True) As HandlerScheme
    ' Retrieve the handler scheme from the code.

    If Me.m_LanguageType = ELanguageType.eltVBasic Then
      Return GetScheme_GetHandlerFromCode_VB(ceX, CheckHandlerValidity)

    ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
      Return GetScheme_GetHandlerFromCode_CS(ceX, CheckHandlerValidity)
    End If

  End Function

  Private Function GetScheme_GetHandlerFromCode_VB(ByVal ceX As CodeElement, Optional ByVal CheckHandlerValidity As Boolean = True) As HandlerScheme
    ' Retrieve the handler scheme from the code.

    Dim bContinue As Boolean
    Dim epMain As EditPoint
    Dim Result As HandlerScheme
    Dim LineContent As String
    Dim HandlerName As String

    HandlerName = ""
    LineContent = ""
    With Result
      .SetInitialData()

      GetScheme_GetHandlerFromCode_VB = Result

      epMain = Globals.Utils.GetStartPoint(ceX)
      epMain.StartOfLine()

      bContinue = True
      Do While bContinue
        With epMain
          If .Line = 1 Then
            ' There are no more lines above.
            bContinue = False
          Else
            .LineUp()

            ' GetLines(n, n + 1) returns the text of line n alone.
            LineContent = .GetLines(.Line, .Line + 1)

            If IsHandlerLine(LineContent, HandlerName) Then
              bContinue = False
            Else
              If LocalUtils.IsCommentLine(LineContent, Me.m_LanguageType) Or (LineContent.Trim.Length = 0) Then
                ' Continue to scan. This line is comment or empty.
              Else
                bContinue = False
              End If
            End If
          End If
        End With
      Loop
    End With

    ' An empty HandlerName, meaning no marker was found, becomes NotSpecified inside CheckHandler.
    CheckHandler(HandlerName, Result, CheckHandlerValidity)

    GetScheme_GetHandlerFromCode_VB = Result

  End Function

  Private Function GetScheme_GetHandlerFromCode_CS(ByVal ceX As CodeElement, Optional ByVal CheckHandlerValidity As Boolean = True) As HandlerScheme
    ' Retrieve the handler scheme from the code.

    Dim bContinue As Boolean
    Dim epMain As EditPoint
    Dim Result As HandlerScheme
    Dim LineContent As String
    Dim HandlerName As String
    Dim bInComment As Boolean

    HandlerName = ""
    LineContent = ""
    With Result
      .SetInitialData()

      GetScheme_GetHandlerFromCode_CS = Result

      epMain = Globals.Utils.GetStartPoint(ceX)
      epMain.StartOfLine()

      bInComment = False

      bContinue = True
      Do While bContinue
        With epMain
          If .Line = 1 Then
            ' There are no more lines above.
            bContinue = False
          Else
            .LineUp()

            LineContent = .GetLines(.Line, .Line + 1)

            If bInComment = False Then
              ' InStr is 1-based and returns 0 when the text is absent; CompareMethod.Text makes
              ' the match case-insensitive.
              If InStr(LineContent, "*/", CompareMethod.Text) > 0 Then
                bInComment = True
              End If
            End If

            If bInComment = False Then
              If IsHandlerLine(LineContent, HandlerName) Then
                bContinue = False
              Else
                If LocalUtils.IsCommentLine(LineContent, Me.m_LanguageType) Or (LineContent.Trim.Length = 0) Or _
                            LocalUtils.IsDiezLine(LineContent) Then
                  ' Continue to scan. This line is comment or empty or contains '#' at line begining.
                Else
                  bContinue = False
                End If
              End If
            Else
              If InStr(LineContent, "/*", CompareMethod.Text) > 0 Then
                If Left(LineContent.Trim, 2).Equals("//") = False Then
                  bInComment = False
                End If
              End If
            End If
          End If
        End With
      Loop
    End With

    CheckHandler(HandlerName, Result, CheckHandlerValidity)

    GetScheme_GetHandlerFromCode_CS = Result

  End Function

  ''' <summary>
  ''' Returns False for Nothing and True when IgnoreBadSettings is set. Classes, modules, structs
  ''' and properties give True. Functions give True only if insertion is enabled for some method
  ''' kind and the matching UseParentScheme flag is set. Any other kind gives False. In VB, methods
  ''' with Handles or Implements and constructors count as entry points; in C#, only constructors
  ''' do.
  ''' </summary>
  Private Function GetScheme_CanGetParentHandler(ByVal ceX As CodeElement, ByVal IgnoreBadSettings As Boolean) As Boolean

    Dim cfX As CodeFunction
    Dim epMain As EditPoint
    Dim sSub As String
    Dim sBody As String

    sSub = ""
    sBody = ""
    GetScheme_CanGetParentHandler = False

    If ceX Is Nothing Then
      Exit Function
    End If

    GetScheme_CanGetParentHandler = True

    If IgnoreBadSettings = True Then
      Exit Function
    End If

    If (ceX.Kind = vsCMElement.vsCMElementClass) Or (ceX.Kind = vsCMElement.vsCMElementModule) Or _
              ceX.Kind = vsCMElement.vsCMElementStruct Then

      Exit Function

    ElseIf ceX.Kind <> vsCMElement.vsCMElementProperty Then
      ' Resolve the settings.

      GetScheme_CanGetParentHandler = False

      If (ceX.Kind = vsCMElement.vsCMElementFunction) Then
        ' With both insertion flags off, no function may inherit a scheme.
        If (Me.m_Settings.bInsertInEntryPoints = False) And (Me.m_Settings.bInsertInNonEntryPoints = False) Then
          Exit Function
        End If
        cfX = DirectCast(ceX, CodeFunction)
        epMain = Globals.Utils.GetStartPoint(cfX)

        If Me.m_LanguageType = ELanguageType.eltVBasic Then
          ' Text from the element's start line to the body's start line, i.e. the full declaration
          ' header.
          sSub = epMain.GetLines(Globals.Utils.GetStartPoint(cfX).Line, cfX.GetStartPoint(EnvDTE.vsCMPart.vsCMPartBody).Line)
          ' Line continuations are joined and the text lowercased, so a header such as "Sub A() _"
          ' followed by "Handles B.Click" becomes "sub a() handles b.click" and matches " handles
          ' ".
          sSub = sSub.Replace(" _" & Environment.NewLine, " ").ToLower

          If (sSub.IndexOf(" handles ") >= 0) Or (sSub.IndexOf(" implements ") >= 0) Or _
                    (cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor) Then
            If Me.m_Settings.bEPUseParentScheme = False Then
              Exit Function
            End If
          Else
            If Me.m_Settings.bNEPUseParentScheme = False Then
              Exit Function
            End If
          End If

        Else
          If (cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor) Then
            If Me.m_Settings.bEPUseParentScheme = False Then
              Exit Function
            End If
          Else
            If Me.m_Settings.bNEPUseParentScheme = False Then
              Exit Function
            End If
          End If
        End If

        GetScheme_CanGetParentHandler = True

      End If
    End If

  End Function

  ''' <summary>
  ''' Finds the path from the file's top-level elements down to ceX by FullName. The collection is
  ''' built innermost first: index 1 is ceX itself, then its container, and the top-level element
  ''' comes last. It then reads markers along that path and stops at a namespace or at the first
  ''' usable result. When names repeat, for example with overloads, the first match in tree order is
  ''' taken.
  ''' </summary>
  Private Function GetScheme_GetParentHandler(ByVal ceX As CodeElement) As HandlerScheme

    Dim cnFind As CodeElement
    Dim colCodeTree As Collection
    Dim Result As HandlerScheme
    Dim lIndex As Integer
    Dim Tdoc As TextDocument = Nothing
    Dim sBody As String
    Dim sName As String

    sBody = ""
    sName = ""
    colCodeTree = New Collection
    With Result
      .SetInitialData()

      GetScheme_GetParentHandler = Result

      sName = ceX.FullName()

      ' Any failure reaching the TextDocument is swallowed, and the initial scheme is then
      ' returned.
      Try
        ' Get the code element tree.
        Tdoc = DirectCast(ceX.ProjectItem.Document.Object("TextDocument"), TextDocument)

      Catch
      End Try

      If Tdoc Is Nothing Then
        Exit Function
      End If

      ' Only the top-level element that contains the match is added here; the deeper levels were
      ' added by the recursion.
      For Each cnFind In Tdoc.Parent.ProjectItem.FileCodeModel.CodeElements
        If GetScheme_GetParentHandler_CodeElExists(cnFind, sName, colCodeTree) Then
          colCodeTree.Add(cnFind)

          Exit For
        End If
      Next

      For lIndex = 1 To colCodeTree.Count
        cnFind = DirectCast(colCodeTree(lIndex), CodeElement)

        ' Markers above a namespace, or any element outside it, are never inherited.
        If cnFind.Kind = vsCMElement.vsCMElementNamespace Then
          Exit For
        End If

        ' Uses the default CheckHandlerValidity of True, so names are checked against the
        ' database.
        Result = GetScheme_GetHandlerFromCode(cnFind)

        ' A valid Skip result also ends the walk, since only NotSpecified is excluded.
        If (Result.IsValid = True) And (Result.HandlerType <> HandlerType.NotSpecifiedHandler) Then
          Exit For
        End If

      Next lIndex

    End With

    ' With no usable marker, this holds the result of the last element examined, or the initial
    ' scheme when nothing was examined.
    GetScheme_GetParentHandler = Result


  End Function

  ''' <summary>
  ''' Returns True when ceX or one of its descendants has FullName sName. On the way back up, each
  ''' level adds the child it descended into, so colTree ends up ordered from the target outward.
  ''' </summary>
  Private Function GetScheme_GetParentHandler_CodeElExists(ByVal ceX As CodeElement, _
                                                          ByVal sName As String, _
                                                          ByRef colTree As Collection) As Boolean

    Dim cnFind As CodeElement
    Dim cpX As CodeProperty
    Dim cclX As CodeClass
    Dim cStruct As CodeStruct
    Dim cnnX As CodeNamespace

    GetScheme_GetParentHandler_CodeElExists = False
    Try
      ' A FullName that throws, or a Nothing element, counts as no match instead of stopping the
      ' search.
      If ceX.FullName = sName Then
        GetScheme_GetParentHandler_CodeElExists = True
        Exit Function
      End If
    Catch
      GetScheme_GetParentHandler_CodeElExists = False
      Exit Function
    End Try

    Select Case ceX.Kind
      Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule
        ' Process class and module elements.
        cclX = DirectCast(ceX, CodeClass)

        For Each cnFind In cclX.Members
          ' Each member is tried on its own, so one failing member does not end the search of its
          ' siblings.
          Try
            If GetScheme_GetParentHandler_CodeElExists(cnFind, sName, colTree) Then
              colTree.Add(cnFind)

              GetScheme_GetParentHandler_CodeElExists = True
              Exit Function
            End If
          Catch
          End Try
        Next

      Case vsCMElement.vsCMElementStruct
        ' Process struct elements.
        cStruct = DirectCast(ceX, CodeStruct)

        For Each cnFind In cStruct.Members
          Try
            If GetScheme_GetParentHandler_CodeElExists(cnFind, sName, colTree) Then
              colTree.Add(cnFind)

              GetScheme_GetParentHandler_CodeElExists = True
              Exit Function
            End If
          Catch
          End Try
        Next

      Case vsCMElement.vsCMElementNamespace
        ' Process namespace elements.
        cnnX = DirectCast(ceX, CodeNamespace)

        For Each cnFind In cnnX.Members
          Try
            If GetScheme_GetParentHandler_CodeElExists(cnFind, sName, colTree) Then
              colTree.Add(cnFind)

              GetScheme_GetParentHandler_CodeElExists = True
              Exit Function
            End If
          Catch
          End Try
        Next

      Case EnvDTE.vsCMElement.vsCMElementProperty
        ' Process the properties.
        cpX = DirectCast(ceX, CodeProperty)

        ' The getter is tried before the setter; a property without a getter fails inside the
        ' recursive call and returns False.
        cnFind = DirectCast(cpX.Getter, CodeElement)
        If GetScheme_GetParentHandler_CodeElExists(cnFind, sName, colTree) Then

          colTree.Add(cnFind)

          GetScheme_GetParentHandler_CodeElExists = True
        Else
          cnFind = DirectCast(cpX.Setter, CodeElement)
          If GetScheme_GetParentHandler_CodeElExists(cnFind, sName, colTree) Then

            colTree.Add(cpX.Setter)

            GetScheme_GetParentHandler_CodeElExists = True
          End If
        End If

    End Select

  End Function
#End Region

  ''' <summary>
  ''' Rebuilds the scheme from a bracketed marker name. An empty name gives NotSpecified. When
  ''' validating, "&lt;Skip&gt;" gives Skip and other names go to the database. Without validation,
  ''' the outer characters are stripped and the name is accepted as a handler, for example
  ''' "&lt;Std&gt;" gives "Std" and "&lt;Skip&gt;" gives Skip. ResultedScheme's incoming value is
  ''' ignored.
  ''' </summary>
  Private Sub CheckHandler(ByVal HandlerName As String, ByRef ResultedScheme As HandlerScheme, _
                            Optional ByVal CheckHandlerValidity As Boolean = True)
    Dim InvalidScheme As HandlerScheme
    With InvalidScheme
      .SetInitialData()

      If HandlerName.Trim.Length = 0 Then
        .SetNotSpecifiedData()

      ElseIf CheckHandlerValidity Then
        If HandlerName.Trim.Length = 0 Then
          .SetNotSpecifiedData()
        ElseIf HandlerName.Trim.Equals("<Skip>") Then
          .SetSkipData()
        Else
          ' Check if it's a valid handler.
          CheckHandler_SetHandlerFromDb(HandlerName, InvalidScheme)
        End If

      Else ' Do not validate the handler.
        .HandlerType = HandlerType.AHandler
        If HandlerName.Trim.Length > 2 Then
          ' Drops the first and last characters; names of two characters or fewer keep the Name
          ' from SetInitialData.
          .Name = HandlerName.Substring(1, HandlerName.Length - 2)
        End If

        If .Name.Equals("Skip") Then
          .SetSkipData()
        End If
      End If
    End With

    ResultedScheme = InvalidScheme
  End Sub

  ''' <summary>
  ''' Looks up the marker name in EHTemplates for the current language's category, using the same
  ''' Languages checks as GetDefaultScheme. The SQL uses the name without its outer characters and
  ''' with quotes doubled, for example "&lt;Don't&gt;" gives Name = 'Don''t'. A one-character name
  ''' makes Substring throw, which the Catch turns into the initial scheme.
  ''' </summary>
  Private Sub CheckHandler_SetHandlerFromDb(ByVal HandlerName As String, _
                            ByRef ResultedScheme As HandlerScheme)
    Dim InvalidScheme As HandlerScheme
    Dim ActiveLanguageID As Integer
    Dim ActiveLangID As Long
    Dim rsLangs As Recordset = Nothing
    Dim rsEHTemplates As Recordset
    With InvalidScheme
      .SetInitialData()

      ResultedScheme = InvalidScheme

      If Me.m_LanguageType = ELanguageType.eltVBasic Then
        ActiveLanguageID = 1
      ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
        ActiveLanguageID = 2
      Else
        Exit Sub
      End If

      ' Any DAO error below is swallowed and leaves the initial scheme. When no row
      ' matches, it stays as SetInitialData left it.
      Try
        ' Here we have to get the active scheme.
        If Not Me.m_DBTeam Is Nothing Then

          ' Get the language Id.
          Try
            rsLangs = Me.m_DBTeam.OpenRecordset("Languages", RecordsetTypeEnum.dbOpenTable)
          Catch
          End Try
          If rsLangs Is Nothing Then
            MsgBox("There was a problem opening the 'Languages' table.", MsgBoxStyle.Critical, "CodeSMART")
            Exit Sub
          End If
          ActiveLangID = -1
          With rsLangs
            .Index = "LangID"
            .Seek("=", ActiveLanguageID)

            If .NoMatch = False Then
              If CBool(.Fields("SupportsEH").Value) Then
                ActiveLangID = CLng(.Fields("LangID").Value)
              End If
            End If

            .Close()
          End With
          rsLangs = Nothing

          If ActiveLangID > 0 Then
            ' Get the scheme with the requested name.
            rsEHTemplates = Me.m_DBTeam.OpenRecordset("SELECT * FROM EHTemplates WHERE (CategID = " & ActiveLangID & ") AND (Name = '" & HandlerName.Substring(1, HandlerName.Length - 2).Replace("'", "''") & "')", RecordsetTypeEnum.dbOpenDynaset)

            If rsEHTemplates IsNot Nothing Then

              Do Until rsEHTemplates.EOF Or rsEHTemplates.BOF Or rsEHTemplates.RecordCount = 0

                ' String.Equals is ordinal and case-sensitive, so a row is taken only when "<" &
                ' Name & ">" matches the marker exactly, which can be stricter than the SQL
                ' comparison.
                If HandlerName.Equals("<" & CStr(rsEHTemplates.Fields("Name").Value) & ">") Then
                  ' Found the scheme.
                  .IsValid = True
                  .HandlerType = HandlerType.AHandler
                  .Name = CStr(rsEHTemplates.Fields("Name").Value)
                  .Header = CStr(rsEHTemplates.Fields("Header").Value)
                  .Footer = CStr(rsEHTemplates.Fields("Footer").Value)
                  Exit Do
                End If

                rsEHTemplates.MoveNext()
              Loop

            End If

            rsEHTemplates.Close()
            rsEHTemplates = Nothing
          End If

        End If
      Catch
        ' A row that can't be read gives no half-filled scheme, and its recordset is closed.
        .SetInitialData()
        If rsEHTemplates IsNot Nothing Then rsEHTemplates.Close()
      End Try

      ResultedScheme = InvalidScheme
    End With

  End Sub

  ''' <summary>
  ''' The trimmed line must begin with the exact, case-sensitive prefix, including its single space;
  ''' the rest, trimmed, goes into HandlerName. For example, "  ' CSEH: &lt;Std&gt; " gives
  ''' "&lt;Std&gt;". HandlerName is left untouched when the line does not match, and an unknown
  ''' language never matches.
  ''' </summary>
  Private Function IsHandlerLine(ByVal Line As String, ByRef HandlerName As String) As Boolean
    Dim sMyLine As String

    sMyLine = Line.Trim
    IsHandlerLine = False
    Select Case Me.m_LanguageType

      Case ELanguageType.eltVBasic
        If InStr(sMyLine, "' CSEH:", CompareMethod.Binary) = 1 Then
          HandlerName = sMyLine.Substring("' CSEH:".Length, sMyLine.Length - "' CSEH:".Length).Trim
          IsHandlerLine = True
        End If
      Case ELanguageType.eltCSharp
        If InStr(sMyLine, "// CSEH:", CompareMethod.Binary) = 1 Then
          HandlerName = sMyLine.Substring("// CSEH:".Length, sMyLine.Length - "// CSEH:".Length).Trim
          IsHandlerLine = True
        End If
    End Select

  End Function

  ''' <summary>
  ''' Only function elements of a known language can pass; designer InitializeComponent methods are
  ''' always rejected, and the per-language checks decide the rest.
  ''' </summary>
  Public Function AreSettingsValid(ByVal ceX As CodeElement) As Boolean
    Dim RetVal As Boolean

    RetVal = False

    If ceX.Kind = vsCMElement.vsCMElementFunction Then
      If Me.m_LanguageType <> ELanguageType.eltUnknown Then
        If IsInitializeComponentMethod(ceX) Then
          Exit Function
        End If

        If Me.m_LanguageType = ELanguageType.eltVBasic Then
          RetVal = AreSettingsValid_VB(ceX)
        ElseIf Me.m_LanguageType = ELanguageType.eltCSharp Then
          RetVal = AreSettingsValid_CS(ceX)
        End If
      End If
    End If

    Return RetVal
  End Function

  ''' <summary>
  ''' True only for a method named InitializeComponent, compared without case, in a project item
  ''' whose SubType is one of the listed designer kinds. A missing SubType or any error gives False.
  ''' </summary>
  Private Function IsInitializeComponentMethod(ByVal cfX As CodeFunction) As Boolean
    Dim SubType As String

    SubType = ""
    Try
      If cfX.Name.ToLower.Equals("initializecomponent") Then
        Try
          SubType = cfX.ProjectItem.Properties.Item("SubType").Value

        Catch
          SubType = ""
        End Try

        Select Case SubType.ToLower
          Case "component", _
                "designer", _
                    "form", _
                        "usercontrol", _
                            "aspxcodebehind"
            IsInitializeComponentMethod = True

          Case Else
            IsInitializeComponentMethod = False
        End Select

        Exit Function
      End If
    Catch

    End Try

    IsInitializeComponentMethod = False
  End Function

  ''' <summary>
  ''' A header with Handles, with Implements, or belonging to a constructor marks an entry point.
  ''' Each matching kind needs its own flag plus bInsertInEntryPoints, so a constructor with
  ''' Implements needs both bImplementor and bConstructors. Other methods need
  ''' bInsertInNonEntryPoints. A body that already contains an On Error statement is then rejected.
  ''' </summary>
  Private Function AreSettingsValid_VB(ByVal cfX As CodeFunction) As Boolean
    Dim epMain As EditPoint
    Dim sSub As String
    Dim sBody As String

    sBody = ""
    sSub = ""
    AreSettingsValid_VB = False

    epMain = Globals.Utils.GetStartPoint(cfX)

    sSub = epMain.GetLines(Globals.Utils.GetStartPoint(cfX).Line, cfX.GetStartPoint(EnvDTE.vsCMPart.vsCMPartBody).Line)
    sSub = sSub.Replace(" _" & Environment.NewLine, " ").ToLower

    If (sSub.IndexOf(" handles ") >= 0) Or _
        (sSub.IndexOf(" implements ") >= 0) Or _
            (cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor) Then
      If (sSub.IndexOf(" handles ") >= 0) And ((m_Settings.bEventHandler = False) Or (m_Settings.bInsertInEntryPoints = False)) Then
        ' The settings are NOT valid.
        Exit Function
      End If

      If (sSub.IndexOf(" implements ") >= 0) And ((m_Settings.bImplementor = False) Or (m_Settings.bInsertInEntryPoints = False)) Then
        ' The settings are NOT valid.
        Exit Function
      End If

      If (cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor) And ((m_Settings.bConstructors = False) Or (m_Settings.bInsertInEntryPoints = False)) Then
        ' The settings are NOT valid.
        Exit Function
      End If
    Else
      If m_Settings.bInsertInNonEntryPoints = False Then
        ' The settings are NOT valid.
        Exit Function
      End If
    End If

    ' Covers the whole method from its start line to its end line.
    sBody = epMain.GetLines(Globals.Utils.GetStartPoint(cfX).Line, cfX.EndPoint.Line)

    ' IndexOf is case-sensitive here, so only this exact casing and spacing of On Error counts.
    If (sBody.IndexOf("On Error Resume Next") >= 0) OrElse (sBody.IndexOf("On Error GoTo ") >= 0) Then
      ' The settings are NOT valid.
    Else
      AreSettingsValid_VB = True
    End If

  End Function

  ''' <summary>
  ''' In C#, only constructors count as entry points, and the method body is not examined.
  ''' </summary>
  Private Function AreSettingsValid_CS(ByVal cfX As CodeFunction) As Boolean
    Dim epMain As EditPoint
    Dim sSub As String
    Dim sBody As String

    sBody = ""
    sSub = ""
    AreSettingsValid_CS = False

    epMain = Globals.Utils.GetStartPoint(cfX)

    If cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
      If (cfX.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor) And ((m_Settings.bConstructors = False) Or (m_Settings.bInsertInEntryPoints = False)) Then
        ' The settings are NOT valid.
        Exit Function
      End If
    Else
      If m_Settings.bInsertInNonEntryPoints = False Then
        ' The settings are NOT valid.
        Exit Function
      End If
    End If

    AreSettingsValid_CS = True

  End Function

  ''' <summary>
  ''' Writes a marker line for sHandler above ceX, replacing a marker already there. With no element
  ''' given, the element is taken from the caret in the active document. Only classes, modules,
  ''' structs, functions and properties are accepted, and property accessors are skipped silently.
  ''' The edits are made while an undo context is open.
  ''' </summary>
  Public Sub InsertHandler(ByVal ceX As CodeElement, ByVal sHandler As String, ByVal sLanguage As String)
    Dim bAccessor As Boolean
    Dim dX As Document = Nothing
    Dim epStart, epStop As EditPoint
    Dim lInsertionLine As Integer
    Dim clsUtility As CyvaTor.CSuppGlobal
    Dim undoContext As CyvaTor.CUndoContext
    Dim TextSel As TextSelection = Nothing
    Dim HandlerHeader As String
    Dim cfX As CodeFunction
    Dim cpX As CodeProperty

    ' First set the language.
    Select Case sLanguage
      Case "VB"
        Me.m_LanguageType = ELanguageType.eltVBasic

      Case "CS"
        Me.m_LanguageType = ELanguageType.eltCSharp

      Case Else
        Me.m_LanguageType = ELanguageType.eltUnknown

    End Select

    ' An empty handler name makes no change at all.
    If sHandler.Length = 0 Then
      Exit Sub
    End If

    HandlerHeader = ""

    If ceX Is Nothing Then
      ' This is a direct call by the user so: insert at the caret position.
      Try
        dX = Me.m_dteMain.ActiveDocument
      Catch
      End Try
      If dX Is Nothing Then
        Exit Sub
      End If

      If IdeSupport.InsureDocumentIsModifiable(Me.m_dteMain, dX) = False Then
        Exit Sub
      End If

      Try
        TextSel = DirectCast(dX.Selection, TextSelection)
      Catch
      End Try
      If TextSel Is Nothing Then
        Exit Sub
      End If

      clsUtility = New CyvaTor.CSuppGlobal
      ' ceX is replaced by what CEFP returns for the active document and the caret's active point.
      ceX = clsUtility.CEFP(dX, TextSel.ActivePoint, CyvaTor.CEFP_MaxDepth.depthFields)

      If ceX Is Nothing Then
        Exit Sub
      End If
    End If

    If ((ceX.Kind = vsCMElement.vsCMElementClass) Or (ceX.Kind = vsCMElement.vsCMElementModule) Or _
            (ceX.Kind = vsCMElement.vsCMElementStruct) Or (ceX.Kind = vsCMElement.vsCMElementFunction) Or _
                  (ceX.Kind = vsCMElement.vsCMElementProperty)) = False Then

      MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")

      Exit Sub
    End If

    bAccessor = False
    ' DirectCast throws when the parent is not a CodeProperty; the Catch treats that as "not an
    ' accessor".
    Try
      If ceX.Kind = vsCMElement.vsCMElementFunction Then
        ' Check to see if it's an property accessor.
        cfX = DirectCast(ceX, CodeFunction)
        cpX = DirectCast(cfX.Parent, CodeProperty)
        bAccessor = (cpX Is Nothing = False)
      End If
    Catch
      bAccessor = False
    End Try

    If bAccessor Then
      ' Cannot insert code in this case.
      Exit Sub
    End If

    undoContext = New CyvaTor.CUndoContext
    ' Opened before any edit, so the marker removal done while finding the insertion line also
    ' happens inside the context.
    undoContext.Init(Me.m_dteMain)
    undoContext.OpenContext("Insert '" & sHandler & "' exception handler in '" & ceX.Name() & "'", False)

    Try
      epStart = Globals.Utils.GetStartPoint(ceX)
      ' Moves epStart and may delete an old marker line; the returned line is where the new marker
      ' goes.
      lInsertionLine = InsertHandler_GetInsertionLine(epStart, sLanguage)
      epStart.MoveToLineAndOffset(lInsertionLine, 1)
    Catch
      ' Closes the context before rethrowing, so no context stays open after a failure.
      If undoContext.IsOpen Then undoContext.CloseContext()
      Throw
    End Try
    epStart.StartOfLine()
    ' Stays at the line start while epStart moves past the inserted text; the two points then
    ' bound the text to format.
    epStop = epStart.CreateEditPoint

    If sLanguage.Equals("VB") Then
      ' Uses the same prefix IsHandlerLine looks for, so GetScheme can read the marker back.
      HandlerHeader = "' CSEH: <" & sHandler & ">" & Environment.NewLine
    ElseIf sLanguage.Equals("CS") Then
      HandlerHeader = "// CSEH: <" & sHandler & ">" & Environment.NewLine
    End If

    ' Insert and format errors are swallowed, and Finally still closes the undo context.
    Try
      epStart.Insert(HandlerHeader)

      epStop.SmartFormat(epStart)
    Catch
    Finally
      If (undoContext Is Nothing) = False Then
        If undoContext.IsOpen Then
          undoContext.CloseContext()
        End If
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Dispatches on the same "VB"/"CS" strings that InsertHandler takes.
  ''' </summary>
  Private Function InsertHandler_GetInsertionLine(ByVal epX As EditPoint, ByVal LanguageName As String) As Integer

    If LanguageName.Equals("VB") Then
      Return InsertHandler_GetInsertionLine_VB(epX)

    ElseIf LanguageName.Equals("CS") Then
      Return InsertHandler_GetInsertionLine_CS(epX)
    End If

  End Function

  Private Function InsertHandler_GetInsertionLine_VB(ByVal epX As EditPoint) As Integer
    Dim bContinue As Boolean
    Dim LineContent As String
    Dim tmpVal As Integer
    Dim tmpValSaver As Integer
    Dim bDeletionNeeded As Boolean

    LineContent = ""
    tmpVal = epX.Line
    tmpValSaver = epX.Line
    epX.StartOfLine()

    bDeletionNeeded = False
    bContinue = True
    Do While bContinue
      With epX
        If .Line = 1 Then
          ' There are no more lines above.
          bContinue = False
        Else
          .LineUp()
          LineContent = .GetLines(.Line, .Line + 1)

          ' The prefix literal fills the ByRef parameter; the extracted name is not needed here,
          ' only the match.
          If IsHandlerLine(LineContent, "' CSEH:") Then
            bContinue = False
            bDeletionNeeded = True
          Else
            If LocalUtils.IsCommentLine(LineContent, Me.m_LanguageType) Then
              ' Continue to scan. This line is comment.
            Else
              bContinue = False
              .LineDown()
            End If
          End If
        End If
      End With
    Loop

    If bDeletionNeeded Then
      Dim lCurLine As Integer
      Dim epDel As EditPoint


      lCurLine = epX.Line
      epDel = epX.CreateEditPoint()
      epDel.LineDown()
      epDel.StartOfLine()
      ' Deleting up to the start of the next line removes the whole marker line with its line
      ' break; the point then returns to the same line number, which now holds the next line's
      ' text.
      epX.Delete(epDel)
      epX.MoveToLineAndOffset(lCurLine, 1)
    End If

    tmpVal = epX.Line

    Return tmpVal

  End Function

  Private Function InsertHandler_GetInsertionLine_CS(ByVal epX As EditPoint) As Integer
    Dim bContinue As Boolean
    Dim LineContent As String
    Dim tmpVal As Integer
    Dim tmpValSaver As Integer
    Dim bDeletionNeeded As Boolean
    Dim bInComment As Boolean

    LineContent = ""
    tmpVal = epX.Line
    tmpValSaver = epX.Line
    epX.StartOfLine()


    bDeletionNeeded = False
    bInComment = False

    bContinue = True
    Do While bContinue
      With epX
        If .Line = 1 Then
          ' There are no more lines above.
          bContinue = False
        Else
          .LineUp()
          LineContent = .GetLines(.Line, .Line + 1)

          If bInComment = False Then
            If (InStr(LineContent, "*/", CompareMethod.Text) > 0) Then
              If LocalUtils.IsCommentLine(LineContent, Me.m_LanguageType) = False Then
                bInComment = True
              End If
            End If
          End If

          If bInComment = False Then
            If IsHandlerLine(LineContent, "// CSEH:") Then
              bContinue = False
              bDeletionNeeded = True
            Else
              If LocalUtils.IsCommentLine(LineContent, Me.m_LanguageType) Or _
                    LocalUtils.IsDiezLine(LineContent) Then
                ' Continue to scan. This line is comment or contains '#' at line begining.
              Else
                bContinue = False
                ' Steps back below the stopping line, so the insertion point is the topmost
                ' comment or '#' line directly above the element.
                .LineDown()
              End If
            End If
          Else
            If (InStr(LineContent, "/*", CompareMethod.Text) > 0) Then
              If Not LocalUtils.IsCommentLine(LineContent, Me.m_LanguageType) Then
                bInComment = False
              End If
            End If
          End If
        End If
      End With
    Loop

    If bDeletionNeeded Then
      Dim lCurLine As Integer
      Dim epDel As EditPoint


      lCurLine = epX.Line
      epDel = epX.CreateEditPoint()
      epDel.LineDown()
      epDel.StartOfLine()
      epX.Delete(epDel)
      epX.MoveToLineAndOffset(lCurLine, 1)
    End If

    tmpVal = epX.Line

    Return tmpVal

  End Function

#End Region

End Class

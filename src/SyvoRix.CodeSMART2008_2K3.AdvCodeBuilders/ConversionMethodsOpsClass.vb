' Builds conversion code text, in Visual Basic or C# form, for the type at the editor's code
' insertion point. Init stores the environment, settings and database objects, creates the
' naming-standard builder, and accepts the insertion-point type only when its kind can take the
' code. GenerateCode then reads the conversion options, and when options come back it shows a
' not-implemented notice and stops. Four private generators each return one snippet string for a
' ConvDataItem, built from the recorded type's name and from GetValueArgName. GetValueArgName asks
' the naming builder for a parameter name and falls back to joining a base word with the type
' name.
Option Strict Off
Option Explicit On

Imports EnvDTE
Imports SolvaRen
Imports VSLangProj.prjCommentStyle

Friend Class ConversionMethodsOpsClass

    ' CodeSMART2008_2K3 product
    '
    ' File: ConversionMethodsOpsClass.cls 
    '
    ' Description:
    '   Generates conversion constructors, conversion methods and conversion 
    '   operators for the type at the code insertion point.  

    ' Principles of Operation:
    '   Constructs the class. Init() is called to initialize class. 
    '   Init() must be called prior to GenerateCode() call.  

    ' State-specific member data
    Private m_dteMain As EnvDTE.DTE
    Private m_addinMain As EnvDTE.AddIn
    Private oAppSettings_HKCU As CAppSettings
    Private oAppSettings_HKLM As CAppSettings
    ''' <summary>
    ''' The personal and team databases and the workspace are used in this class only to be handed
    ''' on to the naming builder in Init.
    ''' </summary>
    Private m_DBPers As DAO.Database
    Private m_DBTeam As DAO.Database
    Private m_Workspace As DAO.Workspace

    ' State-specific state
    Private m_TextDoc As EnvDTE.TextDocument
    ''' <summary>
    ''' Set whenever the insertion-point check succeeds, even if the kind is then rejected; every
    ''' generator reads its Name, so they need that check to have passed first.
    ''' </summary>
    Private m_CodeType As EnvDTE.CodeType
    ''' <summary>
    ''' Defaults to Visual Basic and is replaced by the language passed to GenerateCode.
    ''' </summary>
    Private m_eLanguageType As Globals.ELanguageType = Globals.ELanguageType.eltVBasic
    ''' <summary>
    ''' Created fresh on each Init call; GetValueArgName calls it, and any exception it throws sends
    ''' GetValueArgName to its fallback.
    ''' </summary>
    Private oNS As AxCsNamingStandardsNet2K3.CNameBuilder

    Public Function Init(ByVal DteObject As DTE, ByVal AddinObject As AddIn, _
        ByVal AppSettingsObject_HKCU As CAppSettings, _
        ByVal AppSettingsObject_HKLM As CAppSettings, _
        ByVal oDBPers As DAO.Database, _
        ByVal oDBTeam As DAO.Database, _
        ByVal oWorkspace As DAO.Workspace) As Boolean

        ' Stays False unless the insertion point resolves to a type whose kind is not enum,
        ' interface or module.
        Dim lResult As Boolean = False

        ' Save input to member data
        m_dteMain = DteObject
        m_addinMain = AddinObject
        oAppSettings_HKCU = AppSettingsObject_HKCU
        oAppSettings_HKLM = AppSettingsObject_HKLM
        m_DBPers = oDBPers
        m_DBTeam = oDBTeam
        m_Workspace = oWorkspace

        Dim oSettings As CAppSettings = oAppSettings_HKCU
        oSettings = Nothing

        ' Obtain naming standard builder class
        oNS = New AxCsNamingStandardsNet2K3.CNameBuilderClass
        ' The builder gets the same settings and database objects this class was given.
        oNS.Init(m_dteMain, m_addinMain, oAppSettings_HKCU, oAppSettings_HKLM, _
            m_DBPers, m_DBTeam, m_Workspace)

        ' Get active document, get to context of document with code insertion point.
        Dim oCT As CodeType
        Dim oCNS As CodeNamespace

        ' m_TextDoc, oCT and oCNS are handed to CheckInsertionPoint to be filled in; only oCT is
        ' used afterwards, and m_TextDoc is assigned nowhere else in this class.
        If (CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oCT, oCNS, True, True, False)) Then
            m_CodeType = oCT

            ' Verify that it is a type that can receive the code
            If (oCT.Kind = vsCMElement.vsCMElementEnum) _
                    Or (oCT.Kind = vsCMElement.vsCMElementInterface) _
                    Or (oCT.Kind = vsCMElement.vsCMElementModule) Then

                ' Enums and modules get a warning box, while an interface is turned down with no
                ' message; in all three cases the result stays False.
                If (oCT.Kind <> vsCMElement.vsCMElementInterface) Then
                    MsgBox("Cannot insert the requested code here. Not a valid insertion location.", _
                        MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "CodeSMART")
                End If
            Else
                lResult = True
            End If
        End If

        Return lResult

    End Function

    Public Sub GenerateCode(ByVal eeLanguageType As Globals.ELanguageType)
        Dim ConstsString As String = ""
        Dim MethodTestingString As String = ""
        Dim MethodDeclarationString As String = ""
        Dim MethodString As String = ""
        Dim ExportString As String = ""
        Dim CodeString As String = ""

        ' Stored on the instance, though GenerateCode itself calls none of the generators.
        m_eLanguageType = eeLanguageType

        '
        ' Obtain code builder options
        '
        ' Retrieve the global options data from registry through class instantiation 
        Dim oOptGlobals As AxCsAdvCodeBuildersNet2K3.CAdvCodeBuilders
        ' The options object is built, initialized with the settings, read once and released at
        ' once; only the returned ConvDataItems are kept.
        oOptGlobals = New AxCsAdvCodeBuildersNet2K3.CAdvCodeBuildersClass
        oOptGlobals.Init(m_dteMain, oAppSettings_HKCU, oAppSettings_HKLM)
        Dim oOptData As AxCsAdvCodeBuildersNet2K3.ConvDataItems = oOptGlobals.GetOption()
        oOptGlobals = Nothing

        '
        ' Options data present: generation is not implemented yet
        '
        If oOptData IsNot Nothing Then
            ' Whether or not options are returned, the method ends without inserting code; with
            ' options it only shows the not-implemented notice.
            Globals.Utils.NotImplementedYet()

            Exit Sub
        End If

        Return

    End Sub

    ''' <summary>
    ''' Returns a constructor stub that takes one value of cdiX.TypeName, or an empty string for
    ''' eltOther; sTemp is always empty, so each snippet starts with a blank line.
    ''' </summary>
    Private Function GenerateFromTypeMethod(ByVal cdiX As AxCsAdvCodeBuildersNet2K3.ConvDataItem, _
                                     ByVal elt As Globals.ELanguageType) As String
        Dim sResult As String = ""
        Dim sTemp As String = ""

        Select Case elt
            Case Globals.ELanguageType.eltVBasic
                sResult += sTemp + Environment.NewLine + "' Constructs " + m_CodeType.Name + _
                    " from " + cdiX.TypeName + Environment.NewLine + _
                    "Public Sub New(" + "ByVal " + GetValueArgName(cdiX.TypeName, "Basic") + _
                    " As " + cdiX.TypeName + ")" + Environment.NewLine + _
                    "' TODO: Add constructor code." + _
                    Environment.NewLine + Environment.NewLine + "End Sub" + _
                    Environment.NewLine
            Case Globals.ELanguageType.eltCSharp
                ' C# names the constructor after m_CodeType.Name and puts the type before the
                ' argument name.
                sResult += sTemp + Environment.NewLine + _
                    "// Constructs " + m_CodeType.Name + " from " + cdiX.TypeName + Environment.NewLine + _
                    "public " + m_CodeType.Name + "(" + cdiX.TypeName + " " + GetValueArgName(cdiX.TypeName, "CSharp") + ") {" + Environment.NewLine + _
                    "// TODO: Add constructor code." + Environment.NewLine + _
                    Environment.NewLine + "}" + Environment.NewLine
            Case Globals.ELanguageType.eltOther
        End Select

        Return sResult

    End Function

    Private Function GenerateToTypeMethod(ByVal cdiX As AxCsAdvCodeBuildersNet2K3.ConvDataItem, _
                                     ByVal elt As Globals.ELanguageType) As String
        Dim sResult As String = ""
        Dim sTemp As String = ""
        Dim ToTypeNameString As String = ""

        Select Case elt
            Case Globals.ELanguageType.eltVBasic
                ToTypeNameString = cdiX.TypeName
                ToTypeNameString = ToTypeNameString.Trim()
                ' Capitalizes the first letter of the trimmed name, so string becomes String; a
                ' blank TypeName makes the length 0, Right then receives -1 and throws, so a
                ' non-blank name is expected.
                ToTypeNameString = Left(ToTypeNameString, 1).ToUpper + Right(ToTypeNameString, _
                    ToTypeNameString.Length - 1)

                ' Only a string target gets Overrides, giving Public Overrides Function ToString
                ' As String over the inherited ToString; Integer instead gives Public Function
                ' ToInteger As Integer.
                sResult += sTemp + Environment.NewLine + "' Converts " + m_CodeType.Name + _
                    " to " + cdiX.TypeName + Environment.NewLine + _
                    "Public " + CStr(IIf(ToTypeNameString.ToLower.Equals("string"), "Overrides ", "")) + _
                    "Function To" + ToTypeNameString + " As " + ToTypeNameString + Environment.NewLine + _
                    "' TODO: Add conversion method code." + _
                    Environment.NewLine + Environment.NewLine + "End Function" + _
                    Environment.NewLine
            Case Globals.ELanguageType.eltCSharp
                ToTypeNameString = cdiX.TypeName
                ToTypeNameString = ToTypeNameString.Trim()
                ToTypeNameString = Left(ToTypeNameString, 1).ToUpper + Right(ToTypeNameString, _
                    ToTypeNameString.Length - 1)
                ' The return type keeps the untrimmed cdiX.TypeName while the method name uses the
                ' capitalized form: int gives public int ToInt() {.
                sResult += sTemp + Environment.NewLine + _
                    "// Converts " + m_CodeType.Name + " to " + cdiX.TypeName + Environment.NewLine + _
                    "public " + cdiX.TypeName + " To" + ToTypeNameString + "() {" + Environment.NewLine + _
                    "// TODO: Add conversion method code." + _
                    Environment.NewLine + Environment.NewLine + "}" + Environment.NewLine
            Case Globals.ELanguageType.eltOther
        End Select

        Return sResult

    End Function

    Private Function GenerateFromTypeOperator(ByVal cdiX As AxCsAdvCodeBuildersNet2K3.ConvDataItem, _
                                     ByVal elt As Globals.ELanguageType) As String
        Dim sResult As String = ""
        Dim sTemp As String = ""

        ' Visual Basic gets no operator text here; in C#, FromTypeOperator 1 means explicit, 2
        ' means implicit, and any other value yields an empty string.
        Select Case elt
            Case Globals.ELanguageType.eltVBasic
                ' N/A
            Case Globals.ELanguageType.eltCSharp
                If cdiX.FromTypeOperator = 1 Then
                    ' The operator yields m_CodeType from a cdiX.TypeName argument whose name
                    ' comes from GetValueArgName.
                    sResult += sTemp + Environment.NewLine + _
                        "// Explicitly returns " + m_CodeType.Name + " from " + cdiX.TypeName + Environment.NewLine + _
                        "public static explicit operator " + m_CodeType.Name + "(" + cdiX.TypeName + " " + _
                        GetValueArgName(cdiX.TypeName, "CSharp") + ") {" + Environment.NewLine + _
                        "// TODO: Add code for conversion operator." + Environment.NewLine + _
                        Environment.NewLine + "}" + Environment.NewLine
                ElseIf cdiX.FromTypeOperator = 2 Then
                    sResult += sTemp + Environment.NewLine + _
                        "// Implicitly returns " + m_CodeType.Name + " from " + cdiX.TypeName + Environment.NewLine + _
                        "public static implicit operator " + m_CodeType.Name + "(" + cdiX.TypeName + " " + _
                        GetValueArgName(cdiX.TypeName, "CSharp") + ") {" + Environment.NewLine + _
                        "// TODO: Add code for conversion operator." + Environment.NewLine + _
                        Environment.NewLine + "}" + Environment.NewLine
                End If
            Case Globals.ELanguageType.eltOther
        End Select

        Return sResult

    End Function

    Private Function GenerateToTypeOperator(ByVal cdiX As AxCsAdvCodeBuildersNet2K3.ConvDataItem, _
                                     ByVal elt As Globals.ELanguageType) As String
        Dim sResult As String = ""
        Dim sTemp As String = ""

        Select Case elt
            Case Globals.ELanguageType.eltVBasic
                ' N/A
            Case Globals.ELanguageType.eltCSharp
                ' Mirrors GenerateFromTypeOperator with the direction reversed, keyed on
                ' ToTypeOperator with the same 1 and 2 codes; the parameter is always named obj
                ' instead of being derived.
                If cdiX.ToTypeOperator = 1 Then
                    sResult += sTemp + Environment.NewLine + _
                        "// Explicitly returns " + cdiX.TypeName + " from " + m_CodeType.Name + Environment.NewLine + _
                        "public static explicit operator " + cdiX.TypeName + "(" + m_CodeType.Name + " obj) {" + Environment.NewLine + _
                        "// TODO: Add explicit operator conversion code." + Environment.NewLine + _
                        Environment.NewLine + "}" + Environment.NewLine
                ElseIf cdiX.ToTypeOperator = 2 Then
                    sResult += sTemp + Environment.NewLine + _
                        "// Implicitly returns " + cdiX.TypeName + " from " + m_CodeType.Name + Environment.NewLine + _
                        "public static implicit operator " + cdiX.TypeName + "(" + m_CodeType.Name + " obj) {" + Environment.NewLine + _
                        "// TODO: Add implicit operator conversion code." + Environment.NewLine + _
                        Environment.NewLine + "}" + Environment.NewLine
                End If
            Case Globals.ELanguageType.eltOther
        End Select

        Return sResult

    End Function

    ''' <summary>
    ''' Returns a parameter name for a value of the given type, taking the naming builder's answer
    ''' unless it is just the bare base word.
    ''' </summary>
    Private Function GetValueArgName(ByVal TypeNameString As String, _
                                            ByVal LanguageString As String) As String
        Dim ConstString As String = ""
        Dim sResult As String = ""

        Dim eLanguageType As EFileType
        ' The language string picks the base word and file type: Basic uses Value, CSharp uses
        ' lowercase value, and any other string uses Value with an unknown file type.
        If LanguageString.Equals("Basic") Then
            ConstString = "Value"
            eLanguageType = EFileType.EFile_Basic
        ElseIf LanguageString.Equals("CSharp") Then
            ConstString = "value"
            eLanguageType = EFileType.EFile_CSharp
        Else
            ConstString = "Value"
            eLanguageType = EFileType.EFile_Unknown
        End If

        ' The type name is first mapped by GetSystemTypeName for the language before the builder
        ' is asked; if that or the builder throws, the name is simply base word plus type name,
        ' such as ValueInteger.
        Try

            ' Get standard name
            sResult = oNS.GetStdArgumentName(ConstString, _
                Globals.Utils.GetSystemTypeName(TypeNameString, LanguageString), eLanguageType)

        Catch ex As Exception

            ' Fail gracefully, simply make it up via synthesis 
            sResult = ConstString + TypeNameString

        Finally

            ' Runs after both the call and the fallback. If the builder handed back only the base
            ' word, ignoring case and outer spaces, the name is rebuilt from the type: in C# with
            ' type int, a result of value becomes valueint. After the fallback this check matches
            ' only when TypeNameString is empty, and then it reassigns the same text.
            If sResult.Trim.ToLower.Equals(ConstString.Trim.ToLower) Then
                ' Construct name from type by synthesis
                sResult = ConstString + TypeNameString
            End If

        End Try

        Return sResult

    End Function

End Class

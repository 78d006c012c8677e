' Implements a modal dialog that collects the settings for a custom exception class and inserts
' the generated Visual Basic or C# source into the active editor document. Init stores the
' environment objects in shared fields, loads saved defaults and checks the insertion location.
' GenerateCode then fills the modifier list for the language and shows the dialog; when Insert
' closed it, GenerateCode passes the dialog's values to CGenerateVbCode or CGenerateCsCode. Both
' generators build the class text by string concatenation in the same member order, and both name
' fields and parameters through the shared naming builder, falling back to fixed patterns. Extra
' fields live in lstFields as 'name : type' strings, which every reader splits on the colon, while
' OnClosing writes settings, combo history and window position back and a timer drives the hint
' label.
Imports System.Timers
Imports SolvaRen
Imports SyvoRix.CodeSMART2008_2K3.Globals

''' <summary>
''' Init must be called before each GenerateCode. Init creates the shared naming builder that both
''' generator constructors use, and GenerateCode releases it afterwards, so every dialog run needs
''' its own Init first.
''' </summary>
Friend Class FCustomException
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Internal declarations"

    ''' <summary>
    ''' Selects which of the three standard constructors Std_Constructor emits. GetCode asks for all
    ''' three in this order; when a constant message is set, the ectText request produces no text.
    ''' </summary>
    Private Enum EConstructorType
        ectParamless
        ectText
        ectTextAndInnerException
    End Enum

#End Region

#Region "Class declarations"

    ''' <summary>
    ''' Builds the VB source for the exception class from values captured once in the constructor.
    ''' GetCode is the only entry point and calls the private builders, each of which re-reads
    ''' lstAdditionalFields and derives the names for every field again.
    ''' </summary>
    Private Class CGenerateVbCode

#Region "Internal declarations"

        Private sScopeModifier As String = ""
        Private sClassName As String = ""
        Private sInherits As String = ""
        Private bHasAdditionalFields As Boolean
        Private bHasConstantMessage As Boolean
        ''' <summary>
        ''' Holds the constant message already escaped for a VB string literal, so the builders
        ''' splice it between quotes without further processing.
        ''' </summary>
        Private sConstantMessage As String = ""
        ''' <summary>
        ''' The dialog's list box itself, not a copy of its items; entries are 'name : type' strings
        ''' that each builder splits on ':'.
        ''' </summary>
        Private lstAdditionalFields As ListBox
        ''' <summary>
        ''' True only when serialization was requested and there is at least one field, as settled
        ''' at the end of the constructor.
        ''' </summary>
        Private bNeedsSerialization As Boolean

#End Region

#Region "Constructor / Destructor"

        ''' <summary>
        ''' Captures the dialog values and re-initialises the shared naming builder with the form's
        ''' shared environment objects. m_oNS must already exist at this point, which the form's
        ''' Init ensures.
        ''' </summary>
        Public Sub New(ByVal ScopeModifier As String, _
                       ByVal ClassName As String, _
                       ByVal InheritsFrom As String, _
                       ByVal HasConstantMessage As Boolean, _
                       ByVal ConstantMessage As String, _
                       ByVal HasAdditionalFields As Boolean, _
                       ByVal AdditionalFields As ListBox, _
                       ByVal NeedsSerialization As Boolean)

            sScopeModifier = ScopeModifier
            sClassName = ClassName
            sInherits = InheritsFrom
            bHasConstantMessage = HasConstantMessage
            ' Doubles each quote to fit a VB string literal: the text Say "no" becomes Say ""no"",
            ' which the generated MyBase.New("...") reads back as the original text.
            sConstantMessage = ConstantMessage.Replace("""", """""")
            bHasAdditionalFields = HasAdditionalFields
            lstAdditionalFields = AdditionalFields
            ' Works because a nested class can reach the containing form's Shared fields without
            ' an instance; it repeats the Init call the form made, with the same stored objects.
            m_oNS.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_DBPers, m_DBTeam, m_Workspace)

            ' Consolidate info
            bHasAdditionalFields = HasAdditionalFields And (AdditionalFields.Items.Count > 0)
            ' Both flags are narrowed. A checked Fields box with an empty list gives
            ' bHasAdditionalFields False, which forces bNeedsSerialization False, so GetCode then
            ' emits only the attribute, header and standard constructors.
            bNeedsSerialization = NeedsSerialization And bHasAdditionalFields
        End Sub

#End Region

#Region "Public methods"

        ''' <summary>
        ''' Returns the complete class text. Its parts are an optional XML comment, the Serializable
        ''' attribute and the header, then field and property definitions, the standard
        ''' constructors, the field constructors, the deserialization constructor, GetObjectData and
        ''' End Class. Fields only feeds the comment text and may be Nothing.
        ''' </summary>
        Public Function GetCode(ByVal EncloseInRegion As Boolean, _
                                ByVal GenerateXmlComments As Boolean, _
                                ByVal Fields As String()) As String

            ' The leading newline separates the generated class from whatever text precedes the
            ' insertion point.
            Dim sReturn As String = Environment.NewLine
            Dim sCheckedItem As String
            Dim sDefinitions As String = ""
            Dim sSerialization As String = ""
            Dim sCtor As String = ""


            ' Add XML comments if needed
            If GenerateXmlComments Then
                Dim sAddit As String = ""

                sCheckedItem = ""
                If Not Fields Is Nothing Then
                    For Each sCheckedItem In Fields
                        sAddit &= "    TODO: Give details on the '" & sCheckedItem & "' field usage here" & vbCrLf
                    Next
                End If

                ' The final argument is True here and False in the C# generator; the same pairing
                ' holds for every XML or standard comment call in the two classes.
                sReturn &= Utils.GetXmlComment("TODO: Describe the purpose of this exception class here", _
                                                CStr(IIf(sAddit.Length > 0, _
                                                         "Additional fields: " & vbCrLf & sAddit, _
                                                         "")), True)

            End If

            ' Generate additional fields, constructors, etc.
            If bHasAdditionalFields Then
                ' Both branches emit definitions first and the field constructors next. Only the
                ' serialization branch appends the deserialization constructor after them and
                ' keeps GetObjectData for the very end of the class.
                If bNeedsSerialization Then
                    ' Generate definitions first
                    sDefinitions = Addit_Definitions(GenerateXmlComments)
                    ' ... then constructors
                    sCtor = Addit_Constructors(GenerateXmlComments)
                    ' Appended to sCtor so the deserialization constructor sits with the other
                    ' constructors and comes before the serialization method.
                    sCtor &= Addit_Deserialization(GenerateXmlComments)
                    ' ... then serialization (at the end)
                    sSerialization = Addit_Serialization(GenerateXmlComments)
                Else
                    ' Generate definitions first
                    sDefinitions = Addit_Definitions(GenerateXmlComments)
                    ' ... then constructors
                    sCtor = Addit_Constructors(GenerateXmlComments)
                End If
            End If

            ' Return code
            sReturn &= "<Serializable()> _" & Environment.NewLine & _
                       sScopeModifier & " Class " & sClassName & Environment.NewLine & _
                       "Inherits " & sInherits & Environment.NewLine & _
                       sDefinitions & _
                       Std_Constructor(EConstructorType.ectParamless, GenerateXmlComments) & _
                       Std_Constructor(EConstructorType.ectText, GenerateXmlComments) & _
                       Std_Constructor(EConstructorType.ectTextAndInnerException, GenerateXmlComments) & _
                       sCtor & _
                       sSerialization & _
                       Environment.NewLine & "End Class" & Environment.NewLine

            ' Apply "Region" if requested
            If EncloseInRegion Then
                ' ApplyRegion wraps the whole class, leading comment included, in a region
                ' labelled with the class name. The result ends with one extra newline in both
                ' branches.
                sReturn = ApplyRegion(sReturn, "'" & sClassName & "' custom exception class", ELanguageType.eltVBasic, "") & Environment.NewLine
            Else
                sReturn &= Environment.NewLine
            End If

            Return sReturn
        End Function

#End Region

#Region "Standard methods creation"

        ''' <summary>
        ''' Emits one base constructor per call. Without a constant message the three shapes are (),
        ''' (Message) and (Message, e). With one, the parameterless form passes the constant to
        ''' MyBase.New, the text form is skipped and the inner-exception form takes only e.
        ''' </summary>
        Private Function Std_Constructor(ByVal ectX As EConstructorType, _
                                         ByVal GenerateXmlComments As Boolean) As String

            Select Case ectX
                Case EConstructorType.ectParamless
                    If Not bHasConstantMessage Then
                        Return Environment.NewLine & CStr(IIf(GenerateXmlComments, _
                                            Utils.GetXmlComment(S_CONSTR_DEFAULT, "", True), _
                                            Utils.GetStdComment(S_CONSTR_DEFAULT, True))) & _
                               "Public Sub New()" & Environment.NewLine & _
                               Environment.NewLine & _
                               "MyBase.New()" & Environment.NewLine & Environment.NewLine & _
                               "End Sub" & Environment.NewLine
                    Else
                        ' The constant was escaped in the constructor, so wrapping it in quotes
                        ' gives a valid literal. The constant Bad "x" is stored as Bad ""x"" and
                        ' yields MyBase.New("Bad ""x""").
                        Return Environment.NewLine & CStr(IIf(GenerateXmlComments, _
                                           Utils.GetXmlComment(S_CONSTR_DEFAULT, "", True), _
                                           Utils.GetStdComment(S_CONSTR_DEFAULT, True))) & _
                               "Public Sub New()" & Environment.NewLine & _
                               Environment.NewLine & _
                               "MyBase.New(""" & sConstantMessage & """)" & Environment.NewLine & Environment.NewLine & _
                               "End Sub" & Environment.NewLine
                    End If

                ' With a constant message this case leaves the function without a Return. A VB
                ' Function then yields Nothing, which the & in GetCode treats as an empty string,
                ' so no text constructor appears.
                Case EConstructorType.ectText
                    If Not bHasConstantMessage Then
                        Return Environment.NewLine & CStr(IIf(GenerateXmlComments, _
                                                Utils.GetXmlComment(S_CONSTR_TEXTMSG, "", True), _
                                                Utils.GetStdComment(S_CONSTR_TEXTMSG, True))) & _
                               "Public Sub New(Message As String)" & Environment.NewLine & _
                               Environment.NewLine & _
                               "MyBase.New(Message)" & Environment.NewLine & Environment.NewLine & _
                               "End Sub" & Environment.NewLine
                    End If

                Case EConstructorType.ectTextAndInnerException
                    If Not bHasConstantMessage Then
                        Return Environment.NewLine & CStr(IIf(GenerateXmlComments, _
                                                Utils.GetXmlComment(S_CONSTR_TEXTMSG_INNEREXC, "", True), _
                                                Utils.GetStdComment(S_CONSTR_TEXTMSG_INNEREXC, True))) & _
                               "Public Sub New(Message As String, e As System.Exception)" & Environment.NewLine & _
                               Environment.NewLine & _
                               "MyBase.New(Message, e)" & Environment.NewLine & Environment.NewLine & _
                               "End Sub" & Environment.NewLine
                    Else
                        ' Constant-message variant: the caller supplies only the inner exception
                        ' and the fixed text goes to MyBase.New. This is the target that the field
                        ' constructors reach with Me.New(e).
                        Return Environment.NewLine & CStr(IIf(GenerateXmlComments, _
                                                Utils.GetXmlComment(S_CONSTR_TEXTMSGCT_INNEREXC, "", True), _
                                                Utils.GetStdComment(S_CONSTR_TEXTMSGCT_INNEREXC, True))) & _
                               "Public Sub New(e As System.Exception)" & Environment.NewLine & _
                               Environment.NewLine & _
                               "MyBase.New(""" & sConstantMessage & """, e)" & Environment.NewLine & Environment.NewLine & _
                               "End Sub" & Environment.NewLine
                    End If

                ' Any value outside the three enum members yields no code.
                Case Else
                    Return ""
            End Select

        End Function

#Region "Additional fields and methods creation"

        ''' <summary>
        ''' Emits a Private backing field for each list entry, then a ReadOnly property for each
        ''' entry that returns it. The other builders repeat the same field-name derivation, so
        ''' generated references to a field agree only while the rule stays identical in every copy.
        ''' </summary>
        Private Function Addit_Definitions(ByVal GenerateXmlComments As Boolean) As String
            Dim aData As String() = New String(1) {}

            ' Fields definition
            Dim sReturn As String = Environment.NewLine
            sReturn &= "' Define the additional fields" & Environment.NewLine
            For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                ' An entry such as 'Code : Integer' splits into 'Code ' and ' Integer'. Names are
                ' trimmed where they are used, while the type part goes into the field line as it
                ' stands.
                aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                Dim sVarName As String = ""
                Try
                    ' The naming builder turns the field name and its system type name into a
                    ' standard member name. The 1 and the file-type argument are passed unchanged
                    ' in every variable-name call of this class.
                    sVarName = m_oNS.GetStdVariableName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "Basic"), 1, EFileType.EFile_Basic)
                Catch e As Exception
                    ' If the builder throws, the fallback is the 'm_' prefix on the raw name, so
                    ' Code becomes m_Code.
                    sVarName = "m_" & aData(0)
                Finally
                    ' Also applied after a normal result. A name equal to the field name, ignoring
                    ' case and spaces, would clash with the property of that name in VB's
                    ' case-insensitive scope, so it is replaced with the 'm_' form.
                    If sVarName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                        sVarName = "m_" & aData(0)
                    End If
                End Try
                ' Emits, for example, Private m_Code As Integer, using whatever name the previous
                ' step settled on.
                sReturn &= "Private " & sVarName & " As " & aData(1) & Environment.NewLine
            Next

            ' Properties definition
            sReturn &= Environment.NewLine & "' Define read-only properties for the additional fields" & Environment.NewLine
            ' The second pass derives the names again because the first loop kept none of them.
            For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                Dim sVarName As String = ""
                Try
                    sVarName = m_oNS.GetStdVariableName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "Basic"), 1, EFileType.EFile_Basic)
                Catch e As Exception
                    sVarName = "m_" & aData(0)
                Finally
                    If sVarName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                        sVarName = "m_" & aData(0)
                    End If
                End Try
                ' The property takes the trimmed field name and type, so it is the public face of
                ' the entry while the backing field uses the derived name. An XML comment is added
                ' only when requested, with no standard-comment alternative.
                sReturn &= Environment.NewLine & CStr(IIf(GenerateXmlComments, Utils.GetXmlComment("TODO: Describe the '" & aData(0).Trim & "' property here", "", True), "")) & _
                               "ReadOnly Property " & aData(0).Trim & "() As " & aData(1).Trim & _
                               Environment.NewLine & Environment.NewLine & _
                               "Get" & Environment.NewLine & _
                               "Return " & sVarName & Environment.NewLine & _
                               "End Get" & Environment.NewLine & Environment.NewLine & _
                               "End Property" & Environment.NewLine
            Next

            Return sReturn
        End Function

        ''' <summary>
        ''' Emits an override of GetObjectData that stores each field under its trimmed name and
        ''' then calls the base, so the exception's own state is stored as well. The key names must
        ''' match those Addit_Deserialization reads.
        ''' </summary>
        Private Function Addit_Serialization(ByVal GenerateXmlComments As Boolean) As String

            ' Checked again here, although GetCode only calls this method in its serialization
            ' branch; otherwise the method returns empty text.
            If bNeedsSerialization Then
                Dim aData As String() = New String(1) {}

                ' Serialization code
                Dim sSerialCode As String = ""
                For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                    Dim sVarName As String = ""
                    Try
                        sVarName = m_oNS.GetStdVariableName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "Basic"), 1, EFileType.EFile_Basic)
                    Catch e As Exception
                        sVarName = "m_" & aData(0)
                    Finally
                        If sVarName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sVarName = "m_" & aData(0)
                        End If
                    End Try
                    ' For Code : Integer with backing field m_Code this adds Info.AddValue("Code",
                    ' m_Code).
                    sSerialCode &= "Info.AddValue(""" & aData(0).Trim & """, " & sVarName & ")" & _
                                               Environment.NewLine
                Next

                Return Environment.NewLine & _
                       CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_SERMETHOD, "", True), Utils.GetStdComment(S_SERMETHOD, True))) & _
                       "Overrides Sub GetObjectData(ByVal Info As System.Runtime.Serialization.SerializationInfo, Context as System.Runtime.Serialization.StreamingContext)" & Environment.NewLine & _
                       Environment.NewLine & _
                       sSerialCode & Environment.NewLine & _
                       "MyBase.GetObjectData(Info, Context)" & Environment.NewLine & Environment.NewLine & _
                       "End Sub" & Environment.NewLine
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Emits the constructor used to rebuild the exception from serialized data. It calls
        ''' MyBase.New(Info, Context) first, then reads each field back with Info.GetValue under the
        ''' key GetObjectData wrote and casts it to the declared type.
        ''' </summary>
        Private Function Addit_Deserialization(ByVal GenerateXmlComments As Boolean) As String
            Dim aData As String() = New String(1) {}

            If bNeedsSerialization Then
                ' Deserialization code
                Dim sDeserialCode As String = ""
                For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                    Dim sVarName As String = ""
                    Try
                        sVarName = m_oNS.GetStdVariableName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "Basic"), 1, EFileType.EFile_Basic)
                    Catch e As Exception
                        sVarName = "m_" & aData(0)
                    Finally
                        If sVarName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sVarName = "m_" & aData(0)
                        End If
                    End Try
                    ' Produces a line such as m_Code = CType(Info.GetValue("Code",
                    ' GetType(Integer)), Integer); the type text from the list must be a valid VB
                    ' type name for this to compile.
                    sDeserialCode &= sVarName & " = CType(Info.GetValue(""" & _
                                                               aData(0).Trim & _
                                                               """, GetType(" & aData(1).Trim & ")), " & _
                                                               aData(1).Trim & ")" & _
                                                               Environment.NewLine
                Next

                Dim sReturn As String
                ' Visibility depends on the chosen modifier: NotInheritable gives a Private
                ' constructor, and every other choice gives Protected so derived classes can chain
                ' to it.
                sReturn = Environment.NewLine & _
                     CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_DESER, "", True), Utils.GetStdComment(S_CONSTR_DESER, True))) & _
                     CStr(IIf(sScopeModifier = "NotInheritable", "Private ", "Protected ")) & "Sub New(Info As System.Runtime.Serialization.SerializationInfo, Context as System.Runtime.Serialization.StreamingContext)" & Environment.NewLine & _
                     Environment.NewLine & _
                     "MyBase.New(Info, Context)" & Environment.NewLine & Environment.NewLine & _
                     sDeserialCode & Environment.NewLine & _
                     "End Sub" & Environment.NewLine
                Return sReturn
            Else
                Return ""
            End If

        End Function

        ''' <summary>
        ''' Emits two constructors that take every field as a parameter, one plain and one with an
        ''' inner exception. Each chains to a standard constructor through Me.New, passing Message
        ''' only when there is no constant message, and then assigns each parameter to its backing
        ''' field.
        ''' </summary>
        Private Function Addit_Constructors(ByVal GenerateXmlComments As Boolean) As String
            Dim aData As String() = New String(1) {}


            ' Returns empty text when there are no fields, so GetCode can call it unconditionally
            ' inside its fields branch.
            If bHasAdditionalFields Then

                Dim sReturn As String = ""
                sReturn = Environment.NewLine
                ' With a constant message the message parameter is left out, because the chained
                ' constructor supplies the fixed text.
                If Not bHasConstantMessage Then
                    sReturn &= CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_TEXTMSG_ADDITFIELDS, "", True), Utils.GetStdComment(S_CONSTR_TEXTMSG_ADDITFIELDS, True))) & _
                               "Public Sub New(ByVal Message as String, "
                Else
                    sReturn &= CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_TEXTMSGCT_ADDITFIELDS, "", True), Utils.GetStdComment(S_CONSTR_TEXTMSGCT_ADDITFIELDS, True))) & _
                               "Public Sub New("
                End If

                ' Check parameters
                For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                    Dim sArgName As String = ""
                    Try
                        ' Parameter names come from the builder's argument rule. On failure, or
                        ' when the result equals the field name, the fallback joins name and
                        ' trimmed type, so Code and Integer give CodeInteger.
                        sArgName = m_oNS.GetStdArgumentName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "Basic"), EFileType.EFile_Basic)
                    Catch e As Exception
                        sArgName = aData(0).Trim & aData(1).Trim
                    Finally
                        If sArgName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sArgName = aData(0).Trim & aData(1).Trim
                        End If
                    End Try
                    ' Every parameter is followed by ', ', including the last one.
                    sReturn &= "ByVal " & sArgName & " As " & aData(1) & ", "
                Next
                ' Drops the trailing ', ' the loop left. With fields Code and Tag, text ending in
                ' 'As String, ' becomes 'As String'. The step relies on bHasAdditionalFields
                ' guaranteeing at least one entry, so the separator is always present.
                sReturn = sReturn.Substring(0, sReturn.Length - 2)
                sReturn &= ")" & Environment.NewLine & Environment.NewLine & _
                            "Me.New("
                ' Me.New(Message) reaches the (Message) standard constructor; with a constant
                ' message, Me.New() reaches the parameterless one, which passes the constant on.
                If Not bHasConstantMessage Then
                    sReturn &= "Message"
                End If
                sReturn &= ")" & Environment.NewLine & Environment.NewLine

                ' Initialize fields
                For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                    Dim sVarName As String = ""
                    Dim sArgName As String = ""
                    Try
                        ' Both names must match those chosen in Addit_Definitions and in the
                        ' parameter list above, so the same rules are applied. If either builder
                        ' call throws, both names take their fallback forms.
                        sVarName = m_oNS.GetStdVariableName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "Basic"), 1, EFileType.EFile_Basic)
                        sArgName = m_oNS.GetStdArgumentName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "Basic"), EFileType.EFile_Basic)
                    Catch e As Exception
                        sVarName = "m_" & aData(0)
                        sArgName = aData(0).Trim & aData(1).Trim
                    Finally
                        If sVarName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sVarName = "m_" & aData(0)
                        End If
                        If sArgName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sArgName = aData(0).Trim & aData(1).Trim
                        End If
                    End Try
                    ' One assignment per field, backing field on the left and parameter on the
                    ' right.
                    sReturn &= sVarName & " = " & sArgName & Environment.NewLine
                Next

                ' End Sub
                sReturn &= Environment.NewLine & "End Sub" & Environment.NewLine

                ' ... and the other constructor
                sReturn &= Environment.NewLine
                ' The second constructor has the same field parameters and adds the inner
                ' exception at the end.
                If Not bHasConstantMessage Then
                    sReturn &= CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_TEXTMSG_INNEREXC_ADDITFIELDS, "", True), Utils.GetStdComment(S_CONSTR_TEXTMSG_INNEREXC_ADDITFIELDS, True))) & _
                               "Public Sub New(ByVal Message as String, "
                Else
                    sReturn &= CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_TEXTMSGCT_INNEREXC_ADDITFIELDS, "", True), Utils.GetStdComment(S_CONSTR_TEXTMSGCT_INNEREXC_ADDITFIELDS, True))) & _
                               "Public Sub New("
                End If
                ' Same parameter list as the first constructor, but no trimming is needed because
                ' 'e As System.Exception)' follows the last ', '.
                For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                    Dim sArgName As String = ""
                    Try
                        sArgName = m_oNS.GetStdArgumentName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "Basic"), EFileType.EFile_Basic)
                    Catch e As Exception
                        sArgName = aData(0).Trim & aData(1).Trim
                    Finally
                        If sArgName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sArgName = aData(0).Trim & aData(1).Trim
                        End If
                    End Try
                    sReturn &= "ByVal " & sArgName & " As " & aData(1) & ", "
                Next
                sReturn &= "e As System.Exception)" & Environment.NewLine & Environment.NewLine & _
                            "Me.New("
                ' Chains to (Message, e), or with a constant message to (e); Std_Constructor emits
                ' the matching target for each setting.
                If Not bHasConstantMessage Then
                    sReturn &= "Message, "
                End If
                sReturn &= "e)" & Environment.NewLine & Environment.NewLine

                ' Initialize fields
                For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                    Dim sVarName As String = ""
                    Dim sArgName As String = ""
                    Try
                        sVarName = m_oNS.GetStdVariableName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "Basic"), 1, EFileType.EFile_Basic)
                        sArgName = m_oNS.GetStdArgumentName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "Basic"), EFileType.EFile_Basic)
                    Catch e As Exception
                        sVarName = "m_" & aData(0)
                        sArgName = aData(0).Trim & aData(1).Trim
                    Finally
                        If sVarName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sVarName = "m_" & aData(0)
                        End If
                        If sArgName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sArgName = aData(0).Trim & aData(1).Trim
                        End If
                    End Try
                    sReturn &= sVarName & " = " & sArgName & Environment.NewLine
                Next

                ' End Sub
                sReturn &= Environment.NewLine & "End Sub" & Environment.NewLine

                Return sReturn
            Else
                Return ""
            End If

        End Function

#End Region

#End Region

    End Class

    ''' <summary>
    ''' C# counterpart of CGenerateVbCode with the same flow, flags and naming rules. It differs in
    ''' syntax and in escaping the constant for a C# literal. It also declares ISerializable on the
    ''' class and passes an indent string to ApplyRegion.
    ''' </summary>
    Private Class CGenerateCsCode

#Region "Internal declarations"

        Private sScopeModifier As String = ""
        Private sClassName As String = ""
        Private sInherits As String = ""
        Private bHasAdditionalFields As Boolean
        Private bHasConstantMessage As Boolean
        Private sConstantMessage As String = ""
        Private lstAdditionalFields As ListBox
        Private bNeedsSerialization As Boolean
        ''' <summary>
        ''' Indent text computed from the insertion context; it is used only when the class is
        ''' wrapped in a region.
        ''' </summary>
        Private sCSIndent As String = ""

#End Region

#Region "Constructor / Destructor"

        Public Sub New(ByVal ScopeModifier As String, _
                       ByVal ssClassName As String, _
                       ByVal InheritsFrom As String, _
                       ByVal HasConstantMessage As Boolean, _
                       ByVal ConstantMessage As String, _
                       ByVal HasAdditionalFields As Boolean, _
                       ByVal AdditionalFields As ListBox, _
                       ByVal NeedsSerialization As Boolean, _
                       ByVal CSIndent As String)

            sScopeModifier = ScopeModifier
            sClassName = ssClassName
            sInherits = InheritsFrom
            bHasConstantMessage = HasConstantMessage
            ' Backslashes are doubled before quotes are escaped; in the other order, the
            ' backslashes added for quotes would be doubled as well. The input a\"b becomes
            ' a\\\"b.
            sConstantMessage = ConstantMessage.Replace("\", "\\").Replace("""", "\""")
            bHasAdditionalFields = HasAdditionalFields
            lstAdditionalFields = AdditionalFields
            sCSIndent = CSIndent
            m_oNS.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, m_DBPers, m_DBTeam, m_Workspace)

            ' Consolidate info
            bHasAdditionalFields = HasAdditionalFields And (AdditionalFields.Items.Count > 0)
            ' Same narrowing as in the VB generator: no entries means no field members and no
            ' serialization code.
            bNeedsSerialization = NeedsSerialization And bHasAdditionalFields
        End Sub

#End Region

#Region "Public methods"

        ''' <summary>
        ''' Produces the C# class in the same member order as the VB generator, with braces in place
        ''' of End Class. The header always lists System.Runtime.Serialization.ISerializable after
        ''' the base type, whether or not GetObjectData is emitted.
        ''' </summary>
        Public Function GetCode(ByVal EncloseInRegion As Boolean, _
                                ByVal GenerateXmlComments As Boolean, _
                                ByVal Fields As String()) As String

            Dim sReturn As String = Environment.NewLine
            Dim sCheckedItem As String
            Dim sDefinitions As String = ""
            Dim sSerialization As String = ""
            Dim sCtor As String = ""


            ' Add XML comments if needed
            If GenerateXmlComments Then
                Dim sAddit As String = ""

                sCheckedItem = ""
                If Not Fields Is Nothing Then
                    For Each sCheckedItem In Fields
                        sAddit &= "    TODO: Give details on the '" & sCheckedItem & "' field usage here" & vbCrLf
                    Next
                End If

                ' False as the last argument here, where the VB generator passes True; every
                ' comment call in this class follows the same pairing.
                sReturn &= Utils.GetXmlComment("TODO: Describe the purpose of this exception class here", _
                                                CStr(IIf(sAddit.Length > 0, _
                                                         "Additional fields: " & vbCrLf & sAddit, _
                                                         "")), False)

            End If

            ' Generate additional fields, constructors, etc.
            If bHasAdditionalFields Then
                If bNeedsSerialization Then
                    ' Generate definitions first
                    sDefinitions = Addit_Definitions(GenerateXmlComments)
                    ' ... then constructors
                    sCtor = Addit_Constructors(GenerateXmlComments)
                    ' As in VB, the deserialization constructor joins the constructor block so
                    ' that GetObjectData comes last.
                    sCtor &= Addit_Deserialization(GenerateXmlComments)
                    ' ... then serialization (at the end)
                    sSerialization = Addit_Serialization(GenerateXmlComments)
                Else
                    ' Generate definitions first
                    sDefinitions = Addit_Definitions(GenerateXmlComments)
                    ' ... then constructors
                    sCtor = Addit_Constructors(GenerateXmlComments)
                End If

            End If

            ' Return code
            sReturn &= "[Serializable]" & Environment.NewLine & _
                       sScopeModifier & " class " & sClassName & " : " & sInherits & ", System.Runtime.Serialization.ISerializable" & Environment.NewLine & _
                       "{" & Environment.NewLine & _
                       sDefinitions & _
                       Std_Constructor(EConstructorType.ectParamless, GenerateXmlComments) & _
                       Std_Constructor(EConstructorType.ectText, GenerateXmlComments) & _
                       Std_Constructor(EConstructorType.ectTextAndInnerException, GenerateXmlComments) & _
                       sCtor & _
                       sSerialization & _
                       Environment.NewLine & "}" & Environment.NewLine

            ' Apply "Region" if requested
            If EncloseInRegion Then
                ' Passes sCSIndent so the region lines can match the indentation of the context;
                ' the VB generator passes an empty string.
                sReturn = ApplyRegion(sReturn, "'" & sClassName & "' custom exception class", ELanguageType.eltCSharp, sCSIndent) & Environment.NewLine
            Else
                sReturn &= Environment.NewLine
            End If

            Return sReturn
        End Function

#End Region

#Region "Standard methods creation"

        ''' <summary>
        ''' C# forms chain with ': base(...)'. The constant-message rules match the VB generator:
        ''' the parameterless form passes the constant, the (string message) form is skipped and the
        ''' inner-exception form takes only the exception.
        ''' </summary>
        Private Function Std_Constructor(ByVal ectX As EConstructorType, _
                                         ByVal GenerateXmlComments As Boolean) As String

            Select Case ectX
                Case EConstructorType.ectParamless
                    If Not bHasConstantMessage Then
                        Return Environment.NewLine & CStr(IIf(GenerateXmlComments, _
                                            Utils.GetXmlComment(S_CONSTR_DEFAULT, "", False), _
                                            Utils.GetStdComment(S_CONSTR_DEFAULT, False))) & _
                               "public " & sClassName & "() : base()" & Environment.NewLine & _
                               "{" & Environment.NewLine & _
                               "}" & Environment.NewLine
                    Else
                        Return Environment.NewLine & CStr(IIf(GenerateXmlComments, _
                                                               Utils.GetXmlComment(S_CONSTR_DEFAULT, "", False), _
                                                               Utils.GetStdComment(S_CONSTR_DEFAULT, False))) & _
                               "public " & sClassName & "() : base(""" & sConstantMessage & """)" & Environment.NewLine & _
                               "{" & Environment.NewLine & _
                               "}" & Environment.NewLine
                    End If

                ' As in VB, a constant message leaves this case with no Return, so the function
                ' yields Nothing and nothing is concatenated.
                Case EConstructorType.ectText
                    If Not bHasConstantMessage Then
                        Return Environment.NewLine & CStr(IIf(GenerateXmlComments, _
                                                Utils.GetXmlComment(S_CONSTR_TEXTMSG, "", False), _
                                                Utils.GetStdComment(S_CONSTR_TEXTMSG, False))) & _
                               "public " & sClassName & "(string message) : base(message)" & Environment.NewLine & _
                               "{" & Environment.NewLine & _
                               "}" & Environment.NewLine
                    End If

                Case EConstructorType.ectTextAndInnerException
                    If Not bHasConstantMessage Then
                        Return Environment.NewLine & CStr(IIf(GenerateXmlComments, _
                                                Utils.GetXmlComment(S_CONSTR_TEXTMSG_INNEREXC, "", False), _
                                                Utils.GetStdComment(S_CONSTR_TEXTMSG_INNEREXC, False))) & _
                               "public " & sClassName & "(string message, System.Exception e) : base(message, e)" & Environment.NewLine & _
                               "{" & Environment.NewLine & _
                               "}" & Environment.NewLine
                    Else
                        ' For class MyCustomException with the constant Oops, this produces public
                        ' MyCustomException(System.Exception e): base("Oops", e).
                        Return Environment.NewLine & CStr(IIf(GenerateXmlComments, _
                                                Utils.GetXmlComment(S_CONSTR_TEXTMSGCT_INNEREXC, "", False), _
                                                Utils.GetStdComment(S_CONSTR_TEXTMSGCT_INNEREXC, False))) & _
                               "public " & sClassName & "(System.Exception e): base(""" & sConstantMessage & """, e)" & Environment.NewLine & _
                               "{" & Environment.NewLine & _
                               "}" & Environment.NewLine
                    End If

                Case Else
                    Return ""
            End Select
        End Function

#Region "Additional fields and methods creation"

        ''' <summary>
        ''' Declares each backing field as 'private type name;' and then a public get-only property
        ''' named after the field entry. Names follow the VB generator's derivation, except that the
        ''' catch path trims the raw name before adding 'm_'.
        ''' </summary>
        Private Function Addit_Definitions(ByVal GenerateXmlComments As Boolean) As String
            Dim aData As String() = New String(1) {}

            ' Fields definition
            Dim sReturn As String = Environment.NewLine
            sReturn &= "// Define the additional fields" & Environment.NewLine
            For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                Dim sVarName As String = ""
                Try
                    sVarName = m_oNS.GetStdVariableName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "CSharp"), 1, EFileType.EFile_CSharp)
                Catch e As Exception
                    sVarName = "m_" & aData(0).Trim
                Finally
                    ' As in VB, a builder result equal to the field name is replaced, so the
                    ' property, which carries that name, never returns itself. The comparison
                    ' ignores case even though C# names are case-sensitive.
                    If sVarName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                        sVarName = "m_" & aData(0)
                    End If
                End Try
                ' The type comes first in C#: Code : int gives 'private int m_Code;' when the
                ' fallback name is used.
                sReturn &= "private " & aData(1).Trim & " " & sVarName & ";" & Environment.NewLine
            Next

            ' Properties definition
            sReturn &= Environment.NewLine & "// Define read-only properties for the additional fields" & Environment.NewLine
            For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                Dim sVarName As String = ""
                Try
                    sVarName = m_oNS.GetStdVariableName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "CSharp"), 1, EFileType.EFile_CSharp)
                Catch e As Exception
                    sVarName = "m_" & aData(0).Trim
                Finally
                    If sVarName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                        sVarName = "m_" & aData(0)
                    End If
                End Try
                sReturn &= Environment.NewLine & CStr(IIf(GenerateXmlComments, Utils.GetXmlComment("TODO: Describe the '" & aData(0).Trim & "' property here", "", False), "")) & _
                               "public " & aData(1).Trim & " " & aData(0).Trim & Environment.NewLine & _
                               "{" & Environment.NewLine & _
                               "    get" & Environment.NewLine & _
                               "    {" & Environment.NewLine & _
                               "        return " & sVarName & ";" & Environment.NewLine & _
                               "    }" & Environment.NewLine & _
                               "}" & Environment.NewLine
            Next
            Return sReturn
        End Function

        ''' <summary>
        ''' Emits 'public override void GetObjectData(...)', which stores each field by its trimmed
        ''' name before calling base.GetObjectData. The keys must stay in step with
        ''' Addit_Deserialization.
        ''' </summary>
        Private Function Addit_Serialization(ByVal GenerateXmlComments As Boolean) As String

            If bNeedsSerialization Then
                Dim aData As String() = New String(1) {}

                ' Serialization code
                Dim sSerialCode As String = ""
                For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                    Dim sVarName As String = ""
                    Try
                        sVarName = m_oNS.GetStdVariableName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "CSharp"), 1, EFileType.EFile_CSharp)
                    Catch e As Exception
                        sVarName = "m_" & aData(0).Trim
                    Finally
                        If sVarName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sVarName = "m_" & aData(0)
                        End If
                    End Try
                    ' For Code : int with backing field m_Code this adds info.AddValue("Code",
                    ' m_Code);.
                    sSerialCode &= "info.AddValue(""" & aData(0).Trim & """, " & sVarName & ");" & _
                                                    Environment.NewLine
                Next

                Return Environment.NewLine & _
                       CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_SERMETHOD, "", False), Utils.GetStdComment(S_SERMETHOD, False))) & _
                       "public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) {" & Environment.NewLine & _
                       sSerialCode & Environment.NewLine & _
                       "base.GetObjectData(info, context);" & Environment.NewLine & _
                       "}" & Environment.NewLine
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Emits the (info, context) constructor chained to base(info, context). Its body restores
        ''' each field with a cast of info.GetValue to the declared type, under the same key the
        ''' serializer used.
        ''' </summary>
        Private Function Addit_Deserialization(ByVal GenerateXmlComments As Boolean) As String
            Dim aData As String() = New String(1) {}

            If bNeedsSerialization Then
                ' Deserialization code
                Dim sDeserialCode As String = ""
                For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                    Dim sVarName As String = ""
                    Try
                        sVarName = m_oNS.GetStdVariableName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "CSharp"), 1, EFileType.EFile_CSharp)
                    Catch e As Exception
                        sVarName = "m_" & aData(0).Trim
                    Finally
                        If sVarName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sVarName = "m_" & aData(0)
                        End If
                    End Try
                    ' Example line: m_Code = (int) info.GetValue("Code", typeof(int));.
                    sDeserialCode &= sVarName.Trim & " = (" & aData(1).Trim & ") info.GetValue(""" & _
                                                               aData(0).Trim & _
                                                               """, typeof(" & _
                                                               aData(1).Trim & _
                                                               "));" & _
                                                               Environment.NewLine
                Next
                Dim sReturn As String
                ' sealed gives a private constructor and every other modifier gives protected,
                ' mirroring the VB NotInheritable rule.
                sReturn = Environment.NewLine & CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_DESER, "", False), Utils.GetStdComment(S_CONSTR_DESER, False))) & _
                          CStr(IIf(sScopeModifier = "sealed", "private ", "protected ")) & sClassName & "(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context)" & Environment.NewLine & _
                          "{" & Environment.NewLine & _
                          sDeserialCode & Environment.NewLine & _
                          "}" & Environment.NewLine
                Return sReturn
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Same two constructors as the VB generator, in C# form. The chain to the standard
        ''' constructors is written as ': this(...)', so that constructor runs before the field
        ''' assignments in the body.
        ''' </summary>
        Private Function Addit_Constructors(ByVal GenerateXmlComments As Boolean) As String
            Dim aData As String() = New String(1) {}

            If bHasAdditionalFields Then
                Dim sReturn As String = ""
                sReturn = Environment.NewLine
                If Not bHasConstantMessage Then
                    sReturn &= CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_TEXTMSG_ADDITFIELDS, "", False), Utils.GetStdComment(S_CONSTR_TEXTMSG_ADDITFIELDS, False))) & _
                                                            "public " & sClassName & " (string message, "
                Else
                    sReturn &= CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_TEXTMSGCT_ADDITFIELDS, "", False), Utils.GetStdComment(S_CONSTR_TEXTMSGCT_ADDITFIELDS, False))) & _
                                                            "public " & sClassName & " ("
                End If

                ' Check parameters
                For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                    Dim sArgName As String = ""
                    Try
                        sArgName = m_oNS.GetStdArgumentName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "CSharp"), EFileType.EFile_CSharp)
                    Catch e As Exception
                        sArgName = aData(0).Trim & aData(1).Trim
                    Finally
                        If sArgName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sArgName = aData(0).Trim & aData(1).Trim
                        End If
                    End Try
                    sReturn &= aData(1).Trim & " " & sArgName & ", "
                Next
                ' Removes the final ', ' after the last parameter. The second constructor below
                ' needs no trimming, because 'System.Exception e)' follows it.
                sReturn = sReturn.Substring(0, sReturn.Length - 2)

                ' Produces this(message), or this() with a constant message; the latter reaches
                ' the parameterless constructor that passes the constant.
                sReturn &= ") : this("
                If Not bHasConstantMessage Then
                    sReturn &= "message"
                End If
                sReturn &= ")" & Environment.NewLine & "{" & Environment.NewLine
                ' Initialize fields
                For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                    Dim sVarName As String = ""
                    Dim sArgName As String = ""
                    Try
                        sVarName = m_oNS.GetStdVariableName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "CSharp"), 1, EFileType.EFile_CSharp)
                        ' Field and parameter names are derived with the same calls as in the
                        ' definitions and the parameter list, so each assignment refers to names
                        ' that exist in the generated class.
                        sArgName = m_oNS.GetStdArgumentName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "CSharp"), EFileType.EFile_CSharp)
                    Catch e As Exception
                        sVarName = "m_" & aData(0).Trim
                        sArgName = aData(0).Trim & aData(1).Trim
                    Finally
                        If sVarName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sVarName = "m_" & aData(0)
                        End If
                        If sArgName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sArgName = aData(0).Trim & aData(1).Trim
                        End If
                    End Try
                    sReturn &= sVarName & " = " & sArgName & ";" & Environment.NewLine
                Next
                sReturn &= "}" & Environment.NewLine

                ' ... and the other constructor
                sReturn &= Environment.NewLine
                If Not bHasConstantMessage Then
                    sReturn &= CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_TEXTMSG_INNEREXC_ADDITFIELDS, "", False), Utils.GetStdComment(S_CONSTR_TEXTMSG_INNEREXC_ADDITFIELDS, False))) & _
                                                            "public " & sClassName & "(string message, "
                Else
                    sReturn &= CStr(IIf(GenerateXmlComments, Utils.GetXmlComment(S_CONSTR_TEXTMSGCT_INNEREXC_ADDITFIELDS, "", False), Utils.GetStdComment(S_CONSTR_TEXTMSGCT_INNEREXC_ADDITFIELDS, False))) & _
                                                            "public " & sClassName & "("
                End If
                For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                    Dim sArgName As String = ""
                    Try
                        sArgName = m_oNS.GetStdArgumentName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "CSharp"), EFileType.EFile_CSharp)
                    Catch e As Exception
                        sArgName = aData(0).Trim & aData(1).Trim
                    Finally
                        If sArgName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sArgName = aData(0).Trim & aData(1).Trim
                        End If
                    End Try
                    sReturn &= aData(1).Trim & " " & sArgName & ", "
                Next
                ' Produces this(message, e) or this(e); Std_Constructor emits both targets for the
                ' matching constant-message setting.
                sReturn &= "System.Exception e) : this("
                If Not bHasConstantMessage Then
                    sReturn &= "message, "
                End If
                sReturn &= "e)" & Environment.NewLine & "{" & _
                                 Environment.NewLine
                ' Initialize fields
                For i As Integer = 0 To lstAdditionalFields.Items.Count - 1
                    aData = lstAdditionalFields.Items(i).ToString.Split(CChar(":"))
                    Dim sVarName As String = ""
                    Dim sArgName As String = ""
                    Try
                        sVarName = m_oNS.GetStdVariableName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "CSharp"), 1, EFileType.EFile_CSharp)
                        sArgName = m_oNS.GetStdArgumentName(aData(0).Trim, Utils.GetSystemTypeName(aData(1), "CSharp"), EFileType.EFile_CSharp)
                    Catch e As Exception
                        sVarName = "m_" & aData(0).Trim
                        sArgName = aData(0).Trim & aData(1).Trim
                    Finally
                        If sVarName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sVarName = "m_" & aData(0)
                        End If
                        If sArgName.Trim.ToLower.Equals(aData(0).Trim.ToLower) Then
                            sArgName = aData(0).Trim & aData(1).Trim
                        End If
                    End Try
                    sReturn &= sVarName & " = " & sArgName & ";" & Environment.NewLine
                Next
                sReturn &= "}" & Environment.NewLine

                Return sReturn
            Else
                Return ""
            End If
        End Function

#End Region

#End Region

    End Class

#End Region

#Region "Internal definitions"

    ''' <summary>
    ''' Shared so that the nested generator classes, which hold no reference to the form, can reach
    ''' these objects when re-initialising the naming builder; Init overwrites them on every run.
    ''' </summary>
    Private Shared m_dteMain As EnvDTE.DTE
    Private Shared m_addinMain As EnvDTE.AddIn
    Private Shared m_oAppSettings_HKCU As SolvaRen.CAppSettings
    Private Shared m_oAppSettings_HKLM As SolvaRen.CAppSettings
    Private Shared m_DBPers As DAO.Database
    Private Shared m_DBTeam As DAO.Database
    Private Shared m_Workspace As DAO.Workspace

    Private m_oFormRestore As SyvoRix.CodeSMART2008_2K3.Globals.FormRestore
    Private m_oSmartCombo As SyvoRix.CodeSMART2008_2K3.Globals.SmartComboBox
    Private m_TextDoc As EnvDTE.TextDocument
    Private m_CodeType As EnvDTE.CodeType
    Private m_CodeNamespace As EnvDTE.CodeNamespace
    ''' <summary>
    ''' Set True only by the Insert button; GenerateCode reads it after ShowDialog returns to decide
    ''' whether any code is produced.
    ''' </summary>
    Private m_bOK As Boolean
    ''' <summary>
    ''' Value passed to Init; the Insert button shows its notice whenever it is above zero.
    ''' </summary>
    Private m_iTimes As Integer
    ''' <summary>
    ''' Base class read from the saved settings in Init and selected in the inherits combo at load,
    ''' when it is in the list.
    ''' </summary>
    Private m_Inherits As String = ""
    Private m_eLanguageType As SyvoRix.CodeSMART2008_2K3.Globals.ELanguageType
    Private m_oSupp As SolvaRen.CSuppGlobal = New SolvaRen.CSuppGlobal
    ''' <summary>
    ''' Created in Init and set to Nothing near the end of GenerateCode. Both generator constructors
    ''' call Init on it, so it must be live while they run.
    ''' </summary>
    Private Shared m_oNS As AxCsNamingStandardsNet2K3.CNameBuilder

    Private Const S_CONSTR_TEXTMSG As String = "Constructor for an exception with text message"
    Private Const S_CONSTR_TEXTMSG_ADDITFIELDS As String = "Constructor for an exception with text message and additional fields"
    Private Const S_CONSTR_TEXTMSG_INNEREXC As String = "Constructor for an exception with text message and inner exception"
    Private Const S_CONSTR_TEXTMSG_INNEREXC_ADDITFIELDS As String = "Constructor for an exception with text message, inner exception and additional fields"
    Private Const S_CONSTR_TEXTMSGCT As String = "Constructor for an exception with (constant) text message"
    Private Const S_CONSTR_TEXTMSGCT_ADDITFIELDS As String = "Constructor for an exception with (constant) text message and additional fields"
    Private Const S_CONSTR_TEXTMSGCT_INNEREXC As String = "Constructor for an exception with (constant) text message and inner exception"
    Private Const S_CONSTR_TEXTMSGCT_INNEREXC_ADDITFIELDS As String = "Constructor for an exception with (constant) text message, inner exception and additional fields"
    Private Const S_SERMETHOD As String = "Populates the 'Info' SerializationInfo parameter with the data needed for serialization"
    Private Const S_CONSTR_DEFAULT As String = "Parameterless (default) constructor"
    Private Const S_CONSTR_DESER As String = "Deserialization constructor"
    ''' <summary>
    ''' Its length sets how much of S_TEXTBOX_DEFAULT is pre-selected: 8 characters, so typing
    ''' replaces MyCustom and keeps the Exception suffix.
    ''' </summary>
    Private Const S_TYPE_HERE As String = "MyCustom"
    Private Const S_TEXTBOX_DEFAULT As String = "MyCustomException"
    ''' <summary>
    ''' Registry subkey for all of the dialog's settings; the inherits combo history uses a further
    ''' \Inherits subkey under it.
    ''' </summary>
    Private Const S_REG_KEY As String = "AdvancedCodeBuilders\CustomExceptionClass"

#End Region

#Region "Public methods"

    ''' <summary>
    ''' Stores the environment objects, loads saved defaults and validates the insertion point. It
    ''' returns True only when CheckInsertionPoint accepts the active document and the target type
    ''' is not an enum or structure. Otherwise it ends with its Boolean default, False, and
    ''' GenerateCode should not follow.
    ''' </summary>
    Public Function Init(ByVal DteObject As EnvDTE.DTE, _
                         ByVal AddinObject As EnvDTE.AddIn, _
                         ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, _
                         ByVal AppSettingsObject_HKLM As SolvaRen.CAppSettings, _
                         ByVal oDBPers As DAO.Database, _
                         ByVal oDBTeam As DAO.Database, _
                         ByVal oWorkspace As DAO.Workspace, _
                         ByVal iTimes As Integer) As Boolean

        ' Kept for the Insert button, which checks it on every confirmation.
        m_iTimes = iTimes
        m_dteMain = DteObject
        m_addinMain = AddinObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oAppSettings_HKLM = AppSettingsObject_HKLM
        m_DBPers = oDBPers
        m_DBTeam = oDBTeam
        m_Workspace = oWorkspace
        ' Prepares the help system used later by the Help button.
        m_oSupp.InitHtmlHelp()
        ' A fresh builder on each run, because GenerateCode clears m_oNS after generating.
        m_oNS = New AxCsNamingStandardsNet2K3.CNameBuilder
        m_oNS.Init(m_dteMain, m_addinMain, m_oAppSettings_HKCU, _
                   m_oAppSettings_HKLM, m_DBPers, m_DBTeam, _
                   m_Workspace)

        ' Cleared before the dialog is shown; the Load handler clears it once more.
        m_bOK = False

        Dim codeType As EnvDTE.CodeType

        ' Look for form-specific default settings first, in the user registry
        With m_oAppSettings_HKCU
            ' The defaults apply when a value was never saved: no extra fields, serialization on,
            ' ApplicationException as base, region on, XML comments on. Stored 1/0 values become
            ' the Checked Boolean, with nonzero meaning True.
            Me.chkFields.Checked = .GetSetting(S_REG_KEY, "Has additional fields", 0)
            Me.chkSerialization.Checked = .GetSetting(S_REG_KEY, "Add serialization methods", 1)
            m_Inherits = .GetSetting(S_REG_KEY, "Inherits", "System.ApplicationException")
            Me.chkEncloseTheInsertedTextInARegion.Checked = .GetSetting(S_REG_KEY, "EncloseInRegion", 1)
            Me.chkGenerateComments.Checked = .GetSetting(S_REG_KEY, "GenerateXmlComments", 1)
        End With

        ' CheckInsertionPoint fills m_TextDoc, the local codeType and m_CodeNamespace; which of
        ' these end up set decides where GenerateCode inserts.
        If CheckInsertionPoint(m_dteMain.ActiveDocument(), m_TextDoc, codeType, m_CodeNamespace, True, False, True) Then

            ' A containing type of any kind other than an enum or structure becomes m_CodeType. It
            ' then picks the insertion point and supplies the member names that FieldsList
            ' excludes.
            If Not codeType Is Nothing Then
                Select Case codeType.Kind
                    Case EnvDTE.vsCMElement.vsCMElementEnum, EnvDTE.vsCMElement.vsCMElementStruct
                        ' No no no... we don't insert types in enums or structures for this wizard
                        MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "CodeSMART")
                        Return False
                    Case Else
                        m_CodeType = codeType
                End Select
            End If

            ' Initialize the restorer object
            m_oFormRestore = New Globals.FormRestore(m_oAppSettings_HKCU, m_dteMain)
            ' Restores the dialog's saved position before it is shown; OnClosing saves it back.
            m_oFormRestore.GetPosition(Me)

            ' Initialize the smart combo box handler object
            m_oSmartCombo = New SyvoRix.CodeSMART2008_2K3.Globals.SmartComboBox(cmbInherits, True, True, m_oAppSettings_HKCU, S_REG_KEY & "\Inherits", 40)
            ' Loads the remembered base-class entries into cmbInherits from the \Inherits subkey;
            ' Insert adds the current text and OnClosing saves the list.
            m_oSmartCombo.Load()
            Return True
        End If

    End Function

    ''' <summary>
    ''' Runs the dialog and, when the user pressed Insert, generates and inserts the class. The
    ''' modifier list is rebuilt for the language, and the same language picks the generator. The
    ''' text goes in as one undo step at the chosen point and is then smart-formatted.
    ''' </summary>
    Public Sub GenerateCode(ByVal eeLanguageType As SyvoRix.CodeSMART2008_2K3.Globals.ELanguageType)

        m_eLanguageType = eeLanguageType
        Select Case m_eLanguageType
            Case ELanguageType.eltVBasic
                With cmbModifiers.Items
                    .Clear()
                    .Add("Private")
                    .Add("Friend")
                    .Add("Protected")
                    .Add("Public")
                    .Add("NotInheritable")
                    ' Index 3 is Public in this list and public in the C# list, the default when
                    ' nothing was saved. The VB and C# indexes are saved under separate names.
                    cmbModifiers.SelectedIndex = CInt(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "VBModifier", 3))
                End With
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"

            Case ELanguageType.eltCSharp

                With cmbModifiers.Items
                    .Clear()
                    .Add("private")
                    .Add("internal")
                    .Add("protected")
                    .Add("public")
                    .Add("sealed")
                    cmbModifiers.SelectedIndex = CInt(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CSModifier", 3))
                End With
                chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"

            ' For any other language the modifier list keeps its contents, and after the dialog no
            ' code is generated.
            Case ELanguageType.eltOther
                ' Not supported yet, will do...

        End Select


        ' Show the dialog now...
        ShowDialog()

        ' Cancel, the close box or a failed validation leaves m_bOK False, so nothing is generated
        ' or inserted.
        If Not m_bOK Then
            Exit Sub
        End If

        Dim sCode As String = ""
        Select Case eeLanguageType

            ' The dialog's controls are read directly. The list box itself is passed, so the
            ' generator sees the entries as they stand at this moment.
            Case ELanguageType.eltVBasic
                ' Generate code for VB
                sCode = New CGenerateVbCode(cmbModifiers.Text, _
                                            txtClassName.Text, _
                                            cmbInherits.Text, _
                                            chkMessage.Checked, _
                                            txtMessage.Text, _
                                            chkFields.Checked, _
                                            lstFields, _
                                            chkSerialization.Checked).GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked, GetAdditionalFieldsForComment())

            Case ELanguageType.eltCSharp
                ' Generate code for C#
                Dim sCSIndent As String = GetCSIndent(m_CodeType, m_CodeNamespace)

                sCode = New CGenerateCsCode(cmbModifiers.Text, _
                                            txtClassName.Text, _
                                            cmbInherits.Text, _
                                            chkMessage.Checked, _
                                            txtMessage.Text, _
                                            chkFields.Checked, _
                                            lstFields, _
                                            chkSerialization.Checked, _
                                            sCSIndent).GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked, GetAdditionalFieldsForComment())

            Case ELanguageType.eltOther
                sCode = ""

        End Select

        ' Released before insertion; all name derivation already took place inside GetCode above.
        m_oNS = Nothing
        ' The insertion and formatting become one undo step. The Finally block closes the context
        ' even when insertion throws, and any exception is reported to the user.
        m_dteMain.UndoContext.Open("Insert custom exception class: " & txtClassName.Text, False)
        Try
            Dim objEditPoint As EnvDTE.EditPoint
            Dim objCurPoint As EnvDTE.EditPoint

            ' Priority order: the end of the containing type's body, then the end of the
            ' namespace, else the start of the caret's line.
            If Not m_CodeType Is Nothing Then

                ' Now position the cursor inside the code where we'll be inserting the generated code and fill the new code
                objCurPoint = m_CodeType.GetEndPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint()
            ElseIf Not m_CodeNamespace Is Nothing Then

                ' Used when the insertion point lies inside a namespace but outside any type.
                objCurPoint = m_CodeNamespace.EndPoint.CreateEditPoint()
            Else

                ' just place at the current cursor location
                objCurPoint = m_TextDoc.Selection.ActivePoint.CreateEditPoint()
                ' Moving to the start of the line places the generated code ahead of the existing
                ' text on that line.
                objCurPoint.StartOfLine()
            End If

            objEditPoint = objCurPoint.CreateEditPoint()
            ' Remembered before insertion, so that formatting can start here and the caret can
            ' return here.
            Dim lCurrentLine As Integer = objCurPoint.Line
            Select Case m_eLanguageType
                Case ELanguageType.eltCSharp
                    ' Both languages insert the same way from the start of the line. eltOther
                    ' inserts nothing, though the formatting below still runs.
                    objEditPoint.StartOfLine()
                    objEditPoint.Insert(sCode)
                Case ELanguageType.eltVBasic
                    objEditPoint.StartOfLine()
                    objEditPoint.Insert(sCode)
                Case ELanguageType.eltOther
                    ' Not supported yet !!!
            End Select

            'Now, indent the current code
            objCurPoint.MoveToLineAndOffset(lCurrentLine, 1)
            ' Formats from the recorded start line to objEditPoint, which Insert left after the
            ' inserted text, so exactly the new block is re-indented.
            objCurPoint.SmartFormat(objEditPoint)

            Dim ts As EnvDTE.TextSelection
            ts = m_TextDoc.Selection
            ' Puts the caret on the first line of the new code without extending a selection, then
            ' scrolls that line into view.
            ts.MoveToLineAndOffset(lCurrentLine, 1, False)
            ts.ActivePoint.TryToShow()

        Catch e As Exception
            ' Any failure in positioning, inserting or formatting ends up here. Text that was
            ' already inserted stays, inside the undo context that Finally closes.
            Utils.ExceptionMessage("Exception while inserting the custom exception class.", e)
        Finally
            If m_dteMain.UndoContext.IsOpen Then
                m_dteMain.UndoContext.Close()
            End If
        End Try

    End Sub

#End Region

#Region "Forms handling related code"

    ''' <summary>
    ''' Resets the class name to its default with the MyCustom part selected and fills the
    ''' base-class list on the first load. It also clears m_bOK, so only Insert can set it.
    ''' </summary>
    Private Sub FCustomException_Load(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) Handles MyBase.Load

        With txtClassName
            .Text = S_TEXTBOX_DEFAULT
            .SelectionStart = 0
            .SelectionLength = S_TYPE_HERE.Length
        End With

        With cmbInherits.Items
            ' Filled only when empty, so entries already loaded into the combo are not duplicated.
            If .Count = 0 Then
                .Add("System.ApplicationException")
                .Add("System.Exception")
                Try
                    ' IndexOf returns -1 when the saved base is neither entry, which leaves
                    ' nothing selected; the Try absorbs any error from the assignment.
                    cmbInherits.SelectedIndex = .IndexOf(m_Inherits)
                Catch
                End Try
            End If
        End With

        m_bOK = False

        ' Brings the remove, rename and serialization controls in line with the list's initial
        ' state.
        CheckIfEmpty()

    End Sub

    ''' <summary>
    ''' Enables or disables the whole field editor with the checkbox and greys the list when it is
    ''' off. Selecting the first entry gives rename and remove a target.
    ''' </summary>
    Private Sub chkFields_CheckedChanged(ByVal sender As System.Object, _
                                         ByVal e As System.EventArgs) Handles chkFields.CheckedChanged
        lstFields.Enabled = chkFields.Checked
        If Not lstFields.Enabled Then
            lstFields.BackColor = SystemColors.Control
        Else
            lstFields.BackColor = SystemColors.Window
            If lstFields.Items.Count > 0 Then
                lstFields.SelectedIndex = 0
            End If
        End If

        cmdAdd.Enabled = chkFields.Checked
        btnRename.Enabled = chkFields.Checked
        cmdRemove.Enabled = chkFields.Checked
        CheckIfEmpty()

        ' Runs after CheckIfEmpty, so here serialization availability follows the checkbox alone;
        ' the other paths that set it also require a non-empty list.
        chkSerialization.Enabled = chkFields.Checked
    End Sub

    Private Sub chkMessage_CheckedChanged(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) Handles chkMessage.CheckedChanged
        txtMessage.Enabled = chkMessage.Checked
    End Sub

    ''' <summary>
    ''' Validates the class name and then the base type, putting focus back on the first one that
    ''' fails; exceptions from the validator are ignored, letting the click continue. On success it
    ''' records the base in the combo history, sets m_bOK and closes the form, which returns control
    ''' to GenerateCode after ShowDialog.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles btnInsert.Click

        ' Check input text.
        Try
            If Not ControlTextIsValid(txtClassName.Text, True) Then
                txtClassName.Focus()
                Exit Sub
            End If
        Catch
        End Try
        Try
            If Not ControlTextIsValid(cmbInherits.Text, True) Then
                cmbInherits.Focus()
                Exit Sub
            End If
        Catch
        End Try

        Dim oSupp As New SolvaRen.CSuppGlobal
        ' The notice is informational only; the click goes on to close the dialog with m_bOK set
        ' either way.
        If m_iTimes > 0 Then
            oSupp.ShowWarning("This feature is available two times per session in the evaluation version.")
        End If

        Try
            ' Adds the current base-class text to the remembered list; OnClosing writes that list
            ' out.
            m_oSmartCombo.AddCurrentItem()
        Catch
        End Try

        m_bOK = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes with m_bOK False; OnClosing still saves the settings and the form position.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Notify the caller that the action was cancelled.
        ' i.e. OK=false
        m_bOK = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the field's hint and re-selects the text. Only the MyCustom prefix is selected while
    ''' the text is still the default, otherwise all of it, so typing replaces the selected part.
    ''' </summary>
    Private Sub txtClassName_Enter(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles txtClassName.Enter

        ' Change the description
        lblHint.Text = sHinttxtClassName

        With txtClassName
            .SelectionStart = 0
            If .Text.Equals(S_TEXTBOX_DEFAULT) Then
                .SelectionLength = S_TYPE_HERE.Length
            Else
                .SelectionLength = .Text.Length
            End If
        End With

    End Sub

    ''' <summary>
    ''' Removes the selected entry. The serialization checkbox then stays available only while the
    ''' list is enabled and not empty.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles cmdRemove.Click
        Try
            If lstFields.SelectedIndex > -1 Then
                lstFields.Items.RemoveAt(lstFields.SelectedIndex)
            End If
        Catch
        End Try
        chkSerialization.Enabled = (lstFields.Enabled And (lstFields.Items.Count) > 0)

    End Sub

    ''' <summary>
    ''' Re-applies the list's enabled state and colour each time the dialog becomes active.
    ''' </summary>
    Private Sub InsertExceptionClass_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        lstFields.Enabled = chkFields.Checked
        If Not lstFields.Enabled Then
            lstFields.BackColor = SystemColors.Control
        Else
            lstFields.BackColor = SystemColors.Window
        End If

    End Sub

    Private Sub txtClassName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtClassName.TextChanged
        ' Insert stays disabled while either the class name or the base type is blank after
        ' trimming; cmbInherits_TextChanged applies the same rule.
        btnInsert.Enabled = ((txtClassName.Text.Trim.Length > 0) And (cmbInherits.Text.Trim.Length > 0))
    End Sub

    ''' <summary>
    ''' Opens FAddFields with the names that must not be reused and appends the result as 'name :
    ''' type', the format every generator method splits on ':'.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        Dim oForm As FAddFields
        Dim sName As String = ""
        Dim sType As String = ""

        Try
            oForm = New FAddFields(m_oAppSettings_HKCU, m_dteMain)
            With oForm
                .lstFields = FieldsList()
                ' The list changes only when GetData returns True; in that case it has filled
                ' sName and sType.
                If oForm.GetData(m_eLanguageType, sName, sType) Then
                    lstFields.Items.Add(sName & " : " & sType)
                End If
            End With

        Catch ex As Exception
            Utils.ExceptionMessage("Exception while adding additional fields.", ex)
        Finally
            oForm = Nothing
        End Try

        ' Re-evaluated after the add, so serialization becomes available once the first field
        ' exists.
        chkSerialization.Enabled = (lstFields.Enabled And (lstFields.Items.Count) > 0)

    End Sub


    ''' <summary>
    ''' Names FAddFields must not reuse: the fields already in the list, then the non-constant
    ''' fields of the containing type. Without a containing type only the list's fields are returned.
    ''' </summary>
    Private Function FieldsList() As ListBox

        ' We don't allow user to have fields whose name is:
        ' 1. a variable name from the containing type
        ' 2. other fields already added

        Dim component As EnvDTE.CodeElement
        ' A separate list box that serves only as a container handed to FAddFields; the dialog's
        ' own list is not touched.
        Dim lst As ListBox = New ListBox()

        ' First, the other fields already added
        For i As Integer = 0 To lstFields.Items.Count - 1
            lst.Items.Add(lstFields.Items(i))
        Next

        If m_CodeType Is Nothing Then
            ' Without a containing type, as at namespace level, only the list's own names are
            ' excluded.
            Return lst
        End If

        ' Then, get the variables of the containing type
        For Each component In m_CodeType.Members
            If TypeOf component Is EnvDTE.CodeVariable Then
                Dim member As EnvDTE.CodeVariable = CType(component, EnvDTE.CodeVariable)
                ' Constants are skipped; only non-constant variables of the type are added.
                If Not member.IsConstant Then
                    ' The added ':' gives these names the same colon-separated shape as the list's
                    ' own entries, with a blank type.
                    lst.Items.Add(component.Name & ":  ")
                End If
            End If
        Next

        Return lst
    End Function

    Private Sub lstFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFields.SelectedIndexChanged
        CheckIfEmpty()
    End Sub

    ''' <summary>
    ''' Rename and remove need an enabled list with a selected entry, and serialization needs an
    ''' enabled, non-empty list. Called on load, on a change of list selection and when the fields
    ''' checkbox toggles.
    ''' </summary>
    Private Sub CheckIfEmpty()

        With lstFields
            If Not (.Enabled) Or (.Items.Count = 0) Or (.SelectedIndex < 0) Then
                cmdRemove.Enabled = False
                btnRename.Enabled = False
            Else
                cmdRemove.Enabled = True
                btnRename.Enabled = True
            End If
            chkSerialization.Enabled = (.Enabled And (.Items.Count) > 0)
        End With
    End Sub

#End Region

#Region "Help related code"

    ''' <summary>
    ''' Edits the selected entry in place through FAddFields, pre-filled with its name and type. It
    ''' depends on a selection existing, which CheckIfEmpty provides by enabling the button only
    ''' then. idx is read before the dialog opens, so the same position is replaced.
    ''' </summary>
    Private Sub btnRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRename.Click
        Dim sName As String = ""
        Dim sType As String = ""
        Dim aData(1) As String

        Dim idx As Integer = lstFields.SelectedIndex
        ' The entry 'Code : Integer' gives sName Code and sType Integer after trimming.
        aData = CStr(lstFields.Items(idx)).Split(CChar(":"))
        sName = aData(0).Trim
        sType = aData(1).Trim

        Dim oForm As FAddFields = New FAddFields(m_oAppSettings_HKCU, m_dteMain)
        oForm.Text = "Rename Field"

        Try
            With oForm
                .lstFields = FieldsList()
                If oForm.GetData(m_eLanguageType, sName, sType) Then
                    lstFields.Items(idx) = sName & " : " & sType
                End If
            End With

        Catch ex As Exception
            Utils.ExceptionMessage("Exception while editing additional fields.", ex)
        Finally
            oForm = Nothing
        End Try

        chkSerialization.Enabled = (lstFields.Enabled And (lstFields.Items.Count) > 0)

    End Sub
    Private Sub btnHelp_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' Topic path within the help system set up by InitHtmlHelp in Init.
            m_oSupp.htmlhelp.ShowTopic("htm/AdvCodeBuilders_ExceptionClass.htm")
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while looking for help.", ex)
        End Try
    End Sub

#End Region

    Private Sub cmbInherits_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbInherits.TextChanged
        btnInsert.Enabled = ((txtClassName.Text.Trim.Length > 0) And (cmbInherits.Text.Trim.Length > 0))
    End Sub

    ''' <summary>
    ''' Runs for Insert, Cancel and the close box alike. It stops the hint timer so no Elapsed event
    ''' reaches a closing form, then saves the modifier index, the checkboxes as 1/0 and the base
    ''' text. Last come the combo history and the window position. Each step has its own Try, so one
    ''' failure does not stop the rest.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If Not (oTmrDelayedHint Is Nothing) Then
            Try
                oTmrDelayedHint.Stop()
            Catch
            End Try
            oTmrDelayedHint = Nothing
        End If

        If Not (m_oAppSettings_HKCU Is Nothing) Then
            With m_oAppSettings_HKCU
                Try
                    ' Save settings to the user registry
                    Select Case m_eLanguageType
                        ' The modifier index is saved per language, because the two lists hold
                        ' different words at the same positions.
                        Case ELanguageType.eltVBasic
                            .SaveSetting(S_REG_KEY, "VBModifier", cmbModifiers.SelectedIndex)
                        Case ELanguageType.eltCSharp
                            .SaveSetting(S_REG_KEY, "CSModifier", cmbModifiers.SelectedIndex)
                        Case ELanguageType.eltOther
                            ' Does not apply
                    End Select
                    ' Stored as 1 or 0, the values Init reads back into the checkboxes.
                    .SaveSetting(S_REG_KEY, "Has additional fields", IIf(chkFields.Checked, 1, 0))
                    .SaveSetting(S_REG_KEY, "Add serialization methods", IIf(chkSerialization.Checked, 1, 0))
                    .SaveSetting(S_REG_KEY, "Inherits", cmbInherits.Text)
                    .SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
                    .SaveSetting(S_REG_KEY, "GenerateXmlComments", IIf(chkGenerateComments.Checked, 1, 0))

                Catch
                End Try
            End With
        End If

        Try
            ' Saved after the settings. The helper objects are then released, so each Init is
            ' matched by one close.
            m_oSmartCombo.Save()
        Catch
        End Try
        m_oSmartCombo = Nothing
        Try
            ' Save form position
            m_oFormRestore.SavePosition(Me)
        Catch
        End Try
        m_oFormRestore = Nothing
        Try
            ' Called last, so the base close handling runs after all state is saved.
            MyBase.OnClosing(e)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Returns only the field names, for the XML comment, or Nothing when the list is empty. It
    ''' reads the list only when chkFields is checked.
    ''' </summary>
    Private Function GetAdditionalFieldsForComment() As String()
        Dim sReturn As String() = Nothing
        If chkFields.Checked AndAlso lstFields.Items.Count > 0 Then
            ReDim sReturn(lstFields.Items.Count - 1)
            Dim aData(1) As String

            For i As Integer = 0 To lstFields.Items.Count - 1
                aData = lstFields.Items(i).ToString.Split(CChar(":"))
                sReturn(i) = aData(0).Trim
            Next
        End If
        Return sReturn
    End Function

#Region "Managing contextual help"

#Region "Hint related code"

#Region "Hint variables initialization"

    ' ===============================================================
    '  Variables: Hint related code
    ' ===============================================================
    Private sDelayedHint As String


    ' Declare the variabled generally
    Dim sHinttxtClassName As String
    Dim sHintcmbModifiers As String
    Dim sHintcmbInherits As String
    Dim sHintchkMessage As String
    Dim sHinttxtMessage As String
    Dim sHintchkFields As String
    Dim sHintlstFields As String
    Dim sHintcmdAdd As String
    Dim sHintcmdRemove As String
    Dim sHintbtnRename As String
    Dim sHintchkSerialization As String
    Dim sHintchkGenerateComments As String
    Dim sHintchkEncloseTheInsertedTextInARegion As String
    Dim sHintbtnCancel As String
    Dim sHintbtnHelp As String
    Dim sHintbtnInsert As String
    Dim sHintbtnStandards As String

    '
    ' Control Enter handling
    ' ----------------------
    Private Sub cmbModifiers_Enter(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles cmbModifiers.Enter
        ' Focus entering a control shows its hint at once, while mouse movement shows hints only
        ' after the timer delay.
        lblHint.Text = sHintcmbModifiers
    End Sub

    Private Sub cmbInherits_Enter(ByVal sender As Object, _
                                  ByVal e As System.EventArgs) Handles cmbInherits.Enter
        lblHint.Text = sHintcmbInherits
    End Sub

    Private Sub chkMessage_Enter(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) Handles chkMessage.Enter
        lblHint.Text = sHintchkMessage
    End Sub

    Private Sub txtMessage_Enter(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) Handles txtMessage.Enter
        lblHint.Text = sHinttxtMessage
    End Sub

    Private Sub chkFields_Enter(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles chkFields.Enter
        lblHint.Text = sHintchkFields
    End Sub

    Private Sub lstFields_Enter(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles lstFields.Enter
        lblHint.Text = sHintlstFields
    End Sub

    Private Sub cmdAdd_Enter(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles cmdAdd.Enter
        lblHint.Text = sHintcmdAdd
    End Sub

    Private Sub cmdRemove_Enter(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles cmdRemove.Enter
        lblHint.Text = sHintcmdRemove
    End Sub

    Private Sub btnRename_Enter(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles btnRename.Enter
        lblHint.Text = sHintbtnRename
    End Sub

    Private Sub chkSerialization_Enter(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) Handles chkSerialization.Enter
        lblHint.Text = sHintchkSerialization
    End Sub

    Private Sub chkGenerateComments_Enter(ByVal sender As Object, _
                                          ByVal e As System.EventArgs) Handles chkGenerateComments.Enter
        lblHint.Text = sHintchkGenerateComments
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_Enter(ByVal sender As Object, _
                                                         ByVal e As System.EventArgs) Handles chkEncloseTheInsertedTextInARegion.Enter
        lblHint.Text = sHintchkEncloseTheInsertedTextInARegion
    End Sub

    Private Sub btnCancel_Enter(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles btnCancel.Enter
        lblHint.Text = sHintbtnCancel
    End Sub

    Private Sub btnHelp_Enter(ByVal sender As Object, _
                              ByVal e As System.EventArgs) Handles btnHelp.Enter
        lblHint.Text = sHintbtnHelp
    End Sub

    Private Sub btnInsert_Enter(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles btnInsert.Enter
        lblHint.Text = sHintbtnInsert
    End Sub

    '
    ' Form_Load handling (code is autogenerated)
    ' ------------------------------------------
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        ' Errors in font setup or hint initialisation are skipped so that the form still loads.
        On Error Resume Next

        ' Call inherited form load
        MyBase.OnLoad(e)

        ' Only the four text-entry controls get the font that SetControlFont takes from the
        ' environment.
        SetControlFont(txtClassName, m_dteMain)
        SetControlFont(cmbInherits, m_dteMain)
        SetControlFont(txtMessage, m_dteMain)
        SetControlFont(lstFields, m_dteMain)


        ' Initialize local variables to hold the help hint strings
        SetHintVariables()

        ' Clear the label
        ClearDescription(-1, -1)

    End Sub

    '
    ' Button click handling (code is autogenerated)
    ' ---------------------------------------------
    Private Sub btnStandards_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles btnStandards.Click
        ' Opens the naming standards manager with the same environment objects that initialise the
        ' builder used to name generated fields and parameters.
        Try
            Dim oMgr As Standards.StandardsManager

            oMgr = New Standards.StandardsManager(m_dteMain, m_addinMain, m_oAppSettings_HKCU, m_oAppSettings_HKLM, _
                                                  m_DBPers, m_DBTeam, m_Workspace)
            oMgr.ShowManager()
            oMgr = Nothing

        Catch ex As Exception
            Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", ex)
        End Try

    End Sub

    '
    ' Button Enter handling (code is autogenerated)
    ' ---------------------------------------------
    Private Sub btnStandards_Enter(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles btnStandards.Enter

        lblHint.Text = sHintbtnStandards
    End Sub

    '
    ' Set the hint variables with the entry in the dictionary
    ' -------------------------------------------------------
    Private Sub SetHintVariables()

        ' Plain text for lblHint, shown both on focus and after the hover delay.
        sHinttxtClassName = "Enter here a valid name for the custom exception class. Please note that you should use the 'Exception' suffix."
        sHintcmbModifiers = "Select an appropriate modifier for the custom exception class."
        sHintcmbInherits = "Select the appropriate exception type from which the new exception class should inherit."
        sHintchkMessage = "Check this option if you want to provide a constant message for the new exception class."
        sHinttxtMessage = "Enter here the constant message to be provided for the new exception class."
        sHintchkFields = "Check this option if you want to have custom fields in the exception class."
        sHintlstFields = "List of additional fields that will be included in the custom exception class."
        sHintcmdAdd = "Click to add a new field to the exception class."
        sHintcmdRemove = "Click to remove the selected field from the exception class."
        sHintbtnRename = "Click to edit the exception class selected field."
        sHintchkSerialization = "Check this option if you want to add serialization and deserialization code to the exception class (for its fields)."
        sHintchkGenerateComments = "Check this option if you want to also have XML descriptive comments generated by CodeSMART."
        sHintchkEncloseTheInsertedTextInARegion = "Check this option to enclose the generated code in a region."
        sHintbtnCancel = "Click to cancel changes and close this dialog."
        sHintbtnHelp = "Click to open this subsystem's online documentation."
        sHintbtnInsert = "Click to close this dialog and insert the generated code into the active document window."
        sHintbtnStandards = "Click to review the current naming standards used when generating the code."

    End Sub

#End Region

#Region "Hint handling"

    Private Sub txtClassName_MouseMove(ByVal sender As Object, _
                                       ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            txtClassName.MouseMove

        ' Each MouseMove handler passes the position within its own control, together with that
        ' control's hint, to SetDelayedHint.
        SetDelayedHint(e.X, e.Y, sHinttxtClassName)
    End Sub

    Private Sub cmbModifiers_MouseMove(ByVal sender As Object, _
                                       ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            cmbModifiers.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmbModifiers)
    End Sub

    Private Sub cmbInherits_MouseMove(ByVal sender As Object, _
                                      ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            cmbInherits.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmbInherits)
    End Sub

    Private Sub chkMessage_MouseMove(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            chkMessage.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkMessage)
    End Sub

    Private Sub txtMessage_MouseMove(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            txtMessage.MouseMove

        SetDelayedHint(e.X, e.Y, sHinttxtMessage)
    End Sub

    Private Sub chkFields_MouseMove(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            chkFields.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkFields)
    End Sub

    Private Sub lstFields_MouseMove(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            lstFields.MouseMove

        SetDelayedHint(e.X, e.Y, sHintlstFields)
    End Sub

    Private Sub cmdAdd_MouseMove(ByVal sender As Object, _
                                 ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            cmdAdd.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmdAdd)
    End Sub

    Private Sub cmdRemove_MouseMove(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            cmdRemove.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmdRemove)
    End Sub

    Private Sub btnRename_MouseMove(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            btnRename.MouseMove

        SetDelayedHint(e.X, e.Y, sHintbtnRename)
    End Sub

    Private Sub chkSerialization_MouseMove(ByVal sender As Object, _
                                           ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            chkSerialization.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkSerialization)
    End Sub

    Private Sub chkGenerateComments_MouseMove(ByVal sender As Object, _
                                              ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            chkGenerateComments.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkGenerateComments)
    End Sub

    Private Sub chkEncloseTheInsertedTextInARegion_MouseMove(ByVal sender As Object, _
                                              ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            chkEncloseTheInsertedTextInARegion.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkEncloseTheInsertedTextInARegion)
    End Sub

    Private Sub btnCancel_MouseMove(ByVal sender As Object, _
                                 ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            btnCancel.MouseMove

        SetDelayedHint(e.X, e.Y, sHintbtnCancel)
    End Sub

    Private Sub btnHelp_MouseMove(ByVal sender As Object, _
                                  ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            btnHelp.MouseMove

        SetDelayedHint(e.X, e.Y, sHintbtnHelp)
    End Sub

    Private Sub btnInsert_MouseMove(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            btnInsert.MouseMove

        SetDelayedHint(e.X, e.Y, sHintbtnInsert)
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As Object, _
                                       ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            btnStandards.MouseMove

        SetDelayedHint(e.X, e.Y, sHintbtnStandards)
    End Sub

    '
    ' Clear the description area
    ' --------------------------
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' An empty hint makes the timer show the default prompt, and -1,-1 bypasses the position
        ' filter.
        SetDelayedHint(X, Y, "")

    End Sub

    '
    ' Set the description area with the specified information
    ' -------------------------------------------------------
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' A mouse event at the same coordinates as the previous one is ignored.
        If Not ShowDescription(X, Y) Then
            Exit Sub
        End If

        ' Moving within one control keeps the same hint, so the timer is not restarted and the
        ' pending or shown hint stays.
        If sHint = sDelayedHint Then
            Exit Sub
        End If
        sDelayedHint = sHint

        ' Created on first use. SynchronizingObject makes Elapsed run on the form's thread, so the
        ' handler can set lblHint.
        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New Timers.Timer
            ' 500 ms pass between the last hint change and the label update.
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        ' Stop followed by Start restarts the full interval, so a hint is shown only after it has
        ' stayed pending for 500 ms.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()

    End Sub

    ''' <summary>
    ''' WithEvents binds oTmrDelayedHint_Elapsed; OnClosing stops the timer and releases it.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer

    ''' <summary>
    ''' The timer stops itself, then shows the pending hint, or the default prompt when the pending
    ''' hint is empty, so each start gives one update.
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

    '
    ' Get hint status to determine if the hint text should be updated.
    ' Filters out minor mouse movements to prevent flicker in the hint area.
    ' ----------------------------------------------------------------------
    Private Function ShowDescription(Optional ByVal X As Integer = -1, _
                                     Optional ByVal Y As Integer = -1) As Boolean
        ' Static locals keep the last coordinates between calls; a single pair serves the handlers
        ' of every control.
        Static iX As Integer
        Static iY As Integer

        ' -1,-1 always passes and leaves the stored pair unchanged. Example: (12,4) followed by
        ' (12,4) returns False the second time, while (12,5) returns True and is stored.
        ' Coordinates are relative to the control that raised the event, so an identical pair on
        ' two controls is also filtered.
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf iX = X And iY = Y Then
            ShowDescription = False
        Else
            iX = X
            iY = Y
            ShowDescription = True
        End If
    End Function

    '
    ' Clear the description area
    ' --------------------------
    Private Sub Me_MouseMove(ByVal sender As Object, _
                             ByVal e As System.Windows.Forms.MouseEventArgs) Handles _
                            Me.MouseMove

        ' Hovering the form's own surface clears the pending hint, so the default prompt returns
        ' after the delay.
        ClearDescription(e.X, e.Y)
    End Sub

#End Region

#End Region
#End Region
End Class

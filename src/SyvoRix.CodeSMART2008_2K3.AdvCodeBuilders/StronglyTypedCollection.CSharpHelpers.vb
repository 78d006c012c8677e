Imports AxCsNamingStandardsNet2K3
Imports AxCsSyntaxSupportNet2K3
Imports SolvaRen
Imports SyvoRix.CodeSMART2008_2K3.Standards
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports System.io
Partial Friend Class StronglyTypedCollection
    Inherits System.Windows.Forms.Form

    Partial Private Class CGenerateCSCode
        Private Function GetStdVariableName(ByVal Name As String, ByVal TypeName As String) As String
            Dim sTypedVariable As String = Name
            ' Default the result to Name so it is returned unchanged when no naming standards
            ' object is set.
            GetStdVariableName = sTypedVariable
            If Not m_oStdNames Is Nothing Then
                sTypedVariable = m_oStdNames.GetStdVariableName(Name, TypeName, 0S, EFileType.EFile_CSharp)
            End If
            ' A blank result from the naming standards is ignored, so the caller still gets the
            ' plain Name back.
            If sTypedVariable.Trim.Length > 0 Then
                GetStdVariableName = sTypedVariable
            End If
        End Function
        Private Function GetXMLComment(ByVal SummaryComment As String) As String
            'add the XML comment tags 
            GetXMLComment = Utils.GetXmlComment(SummaryComment, "", False)
        End Function
        Private Function NewParameter(ByVal ParamName As String, ByVal ParamType As String) As String
            ' =======================================================
            'NAME:  NewParameter()
            'PURPOSE:  Returns the language-specific argument to 
            'Inputs: ParamName, value for argument name
            '        ParamType, value e.g. "String"
            'Returns: String with language code
            'CALLS: none
            'CALLED FROM: Many
            '=======================================================

            Dim sTypeName As String

            sTypeName = ParamType

            ' C# puts the type before the name, e.g. ParamType "int" and ParamName "count" give
            ' "int count".
            NewParameter = sTypeName & " " & ParamName
        End Function
    End Class

End Class

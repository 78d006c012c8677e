Partial Friend Class ImplementInterface

   '
   ' Used to create the code.
   Private Structure MemberData
      ''' <summary>
      ''' Complete source text for the member, ready to insert.
      ''' </summary>
      Public FullBody As String
      ''' <summary>
      ''' Name plus parameter list, e.g. "Dispose()".
      ''' </summary>
      Public Signature As String
      ''' <summary>
      ''' A structure always has a parameterless constructor that leaves both strings Nothing.
      ''' Passing True starts them as "" so they can be concatenated and measured.
      ''' </summary>
      Public Sub New(ByVal InitStrings As Boolean)
         If InitStrings Then
            FullBody = ""
            Signature = ""
         End If
      End Sub
   End Structure

#Region " Combo Item Class "
    ''' <summary>
    ''' One entry in the interface list. sAsm holds a file path or a strong name, depending on where
    ''' the assembly came from, and cmdOK_Click can load it from either.
    ''' </summary>
    Private Class MyComboItem

        Public sAsm As String = ""
        Public sFullName As String = ""
        Public sName As String = ""
        Public bShowNsp As Boolean
        Public Sub New(ByVal Asm As String, ByVal Name As String, ByVal FullName As String, ByVal ShowNsp As Boolean)
            sAsm = Asm
            sFullName = FullName
            sName = Name
            bShowNsp = ShowNsp
        End Sub

        'The test for equality is ultimately delegated to the Equals() method.
        'This will ensure that any calls to MyComboItem.Equals() will match those made through our
        '== operator.
        Public Shared Operator =(ByVal item1 As MyComboItem, ByVal item2 As MyComboItem) As Boolean
            ' Two Nothing values are equal; otherwise Equals handles a Nothing second item.
            If (item1 Is Nothing And item2 Is Nothing) Then
                Return True
            ElseIf (item1 Is Nothing) Then
                Return False
            End If
            Return item1.Equals(item2)
        End Operator

        'We want to ensure that this is always the logical inverse of our == operator, so we
        'implement this by negating the == operator's result.
        Public Shared Operator <>(ByVal item1 As MyComboItem, ByVal item2 As MyComboItem) As Boolean
            Return Not (item1 = item2)
        End Operator

        'Override ToString(), so that only the name string is displayed in the combo box.
        Public Overrides Function ToString() As String
            If bShowNsp AndAlso sFullName.Length > sName.Length Then
                ' The namespace is the full name with ".Name" cut off, e.g.
                ' "System.Collections.IEnumerable" shows as "IEnumerable (System.Collections)".
                Return sName & " (" & sFullName.Substring(0, sFullName.Length - sName.Length - 1) & ")"
            Else
                Return sName
            End If
        End Function

        Public Overrides Function Equals(ByVal objectToCompareWith As Object) As Boolean
            Dim AE As MyComboItem

            'If the other object is a null reference or is of a different type, we return false.
            If (objectToCompareWith Is Nothing OrElse _
                objectToCompareWith.GetType IsNot Me.GetType) Then
                Return False
            End If

            AE = CType(objectToCompareWith, MyComboItem)

            ' All four fields take part, so the same interface listed with different display
            ' settings counts as different.
            If (Not Object.Equals(sAsm, AE.sAsm)) Then Return False
            If (Not Object.Equals(sFullName, AE.sFullName)) Then Return False
            If (Not Object.Equals(sName, AE.sName)) Then Return False
            If (Not bShowNsp.Equals(AE.bShowNsp)) Then Return False


            Return True

        End Function

        Public Overrides Function GetHashCode() As Integer
            Dim iShw As Integer
            Dim r As New System.Random()
            Static i As Integer = r.Next(10000000, 99999999)

            iShw = bShowNsp.GetHashCode()

            Try
                Return Me.sAsm.GetHashCode() Xor _
                       Me.sFullName.GetHashCode() Xor _
                       Me.sName.GetHashCode() Xor _
                       iShw
            Catch
                Return MyBase.GetHashCode
            End Try
        End Function

    End Class
#End Region


End Class

Imports System

''' <summary>
''' Only DBNull.Value selects the default. Nothing and other values go through the VB conversion, so
''' CInt(Nothing) gives 0, and an unconvertible value throws InvalidCastException.
''' </summary>
Public Class NullHandler

    ''' <summary>
    ''' The default is only read and never assigned, so passing it ByRef leaves the caller's
    ''' argument unchanged.
    ''' </summary>
    Public Function NVL(ByVal Value As Object, ByRef Default_Renamed As Object) As Object
        If IsDBNull(Value) Then
            ' NVL passes any non-DBNull value through untouched, including Nothing.
            NVL = Default_Renamed
        Else
            NVL = Value
        End If
    End Function

    Public Function NVLBool(ByVal Value As Object, Optional ByRef Default_Renamed As Boolean = False) As Boolean
        If IsDBNull(Value) Then
            NVLBool = Default_Renamed
        Else
            ' CBool turns zero into False and any other number into True, so -1 and 2 both give
            ' True.
            NVLBool = CBool(Value)
        End If
    End Function

    Public Function NVLByte(ByVal Value As Object, Optional ByRef Default_Renamed As Byte = 0) As Byte
        If IsDBNull(Value) Then
            NVLByte = Default_Renamed
        Else
            ' Values outside 0..255 throw OverflowException, for example 300.
            NVLByte = CByte(Value)
        End If
    End Function

    Public Function NVLDecimal(ByVal Value As Object, Optional ByRef Default_Renamed As Decimal = 0) As Decimal
        If IsDBNull(Value) Then
            NVLDecimal = Default_Renamed
        Else
            ' A string is parsed using the current culture, so its decimal separator depends on
            ' the machine's settings.
            NVLDecimal = CDec(Value)
        End If
    End Function

    Public Function NVLDate(ByVal Value As Object, ByRef Default_Renamed As Date) As Date
        If IsDBNull(Value) Then
            NVLDate = Default_Renamed
        Else
            ' CDate parses a string using the current culture's date formats, so a text such as
            ' "03/04" can give different dates on different machines.
            NVLDate = CDate(Value)
        End If
    End Function

    Public Function NVLDbl(ByVal Value As Object, Optional ByRef Default_Renamed As Double = 0) As Double
        If IsDBNull(Value) Then
            NVLDbl = Default_Renamed
        Else
            ' A string such as "1,5" is read by the current culture's rules, so the same text can
            ' give different numbers on different machines.
            NVLDbl = CDbl(Value)
        End If
    End Function

    Public Function NVLShort(ByVal Value As Object, Optional ByRef Default_Renamed As Short = 0) As Short
        If IsDBNull(Value) Then
            NVLShort = Default_Renamed
        Else
            ' The Short range is -32768 to 32767, so 40000 throws OverflowException; fractions
            ' round half to even, as CInt does.
            NVLShort = CShort(Value)
        End If
    End Function

    Public Function NVLInt(ByVal Value As Object, Optional ByRef Default_Renamed As Integer = 0) As Integer
        If IsDBNull(Value) Then
            NVLInt = Default_Renamed
        Else
            ' CInt rounds half to even: 2.5 gives 2 and 3.5 gives 4. Values beyond the Integer
            ' range throw OverflowException.
            NVLInt = CInt(Value)
        End If
    End Function

    Public Function NVLLng(ByVal Value As Object, Optional ByRef Default_Renamed As Long = 0) As Long
        If IsDBNull(Value) Then
            NVLLng = Default_Renamed
        Else
            ' Fractions round half to even here too, so 2.5 gives 2.
            NVLLng = CLng(Value)
        End If
    End Function

    Public Function NVLSng(ByVal Value As Object, Optional ByRef Default_Renamed As Single = 0) As Single
        If IsDBNull(Value) Then
            NVLSng = Default_Renamed
        Else
            ' Single holds about seven significant digits, so 16777217 comes back as 16777216.
            NVLSng = CSng(Value)
        End If
    End Function

    Public Function NVLStr(ByVal Value As Object, Optional ByRef Default_Renamed As String = "") As String
        If IsDBNull(Value) Then
            NVLStr = Default_Renamed
        Else
            ' CStr(Nothing) returns Nothing rather than the default, and numbers are formatted
            ' with the current culture.
            NVLStr = CStr(Value)
        End If
    End Function


End Class

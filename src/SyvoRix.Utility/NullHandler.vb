Option Explicit On 
Option Strict On

''' <summary>
''' General purpose functions to handle DATABASE null values
''' </summary>
''' <remarks></remarks>
Public Class NullHandler

	'*****************************************************************************
	'** Public interface
    '*****************************************************************************

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '** Returns the given value replacing null values with the default
    '** On Parameters:
    '** On    Value = value to be checked
    '** On    Default_Renamed = default value
    '** On Returned value:
    '** On    the Value or Default_Renamed
    '** On Notes:
    ''' <summary>
    ''' Returns the given value replacing null values with the default
    ''' </summary>
    ''' <param name="Value">value to be checked</param>
    ''' <param name="Default_Renamed">Default value is value is null</param>
    ''' <returns>the Value or Default_Renamed  </returns>
    ''' <notes></notes>
    ''' <example></example>
    Public Function NVL(ByVal Value As Object, ByRef Default_Renamed As Object) As Object
        ' Only DBNull is replaced. Nothing is not, and passes through unchanged.
        If IsDBNull(Value) Then
            NVL = Default_Renamed
        Else
            NVL = Value
        End If
    End Function

    ''' <summary>
    ''' The typed variants share one rule: DBNull gives the default, and any other value goes
    ''' through CType. A value that cannot be converted throws InvalidCastException, and one out of
    ''' range (300 for NVLByte) throws OverflowException. Nothing converts to the type's zero value.
    ''' Default_Renamed is ByRef but never written.
    ''' </summary>
    Public Function NVLBool(ByVal Value As Object, Optional ByRef Default_Renamed As Boolean = False) As Boolean
        If IsDBNull(Value) Then
            NVLBool = Default_Renamed
        Else
            NVLBool = CType(Value, Boolean)
        End If
    End Function

    Public Function NVLByte(ByVal Value As Object, Optional ByRef Default_Renamed As Byte = 0) As Byte
        If IsDBNull(Value) Then
            NVLByte = Default_Renamed
        Else
            NVLByte = CType(Value, Byte)
        End If
    End Function

    Public Function NVLDecimal(ByVal Value As Object, Optional ByRef Default_Renamed As Decimal = 0) As Decimal
        If IsDBNull(Value) Then
            NVLDecimal = Default_Renamed
        Else
            NVLDecimal = CType(Value, Decimal)
        End If
    End Function

    ''' <summary>
    ''' No optional default here, so callers must supply one.
    ''' </summary>
    Public Function NVLDate(ByVal Value As Object, ByRef Default_Renamed As Date) As Date
        If IsDBNull(Value) Then
            NVLDate = Default_Renamed
        Else
            NVLDate = CType(Value, Date)
        End If
    End Function

    Public Function NVLDbl(ByVal Value As Object, Optional ByRef Default_Renamed As Double = 0) As Double
        If IsDBNull(Value) Then
            NVLDbl = Default_Renamed
        Else
            NVLDbl = CType(Value, Double)
        End If
    End Function

    Public Function NVLShort(ByVal Value As Object, Optional ByRef Default_Renamed As Short = 0) As Short
        If IsDBNull(Value) Then
            NVLShort = Default_Renamed
        Else
            NVLShort = CType(Value, Short)
        End If
    End Function

    Public Function NVLInt(ByVal Value As Object, Optional ByRef Default_Renamed As Integer = 0) As Integer
        If IsDBNull(Value) Then
            NVLInt = Default_Renamed
        Else
            NVLInt = CType(Value, Integer)
        End If
    End Function

    Public Function NVLLng(ByVal Value As Object, Optional ByRef Default_Renamed As Long = 0) As Long
        If IsDBNull(Value) Then
            NVLLng = Default_Renamed
        Else
            NVLLng = CType(Value, Long)
        End If
    End Function

    Public Function NVLSng(ByVal Value As Object, Optional ByRef Default_Renamed As Single = 0) As Single
        If IsDBNull(Value) Then
            NVLSng = Default_Renamed
        Else
            NVLSng = CType(Value, Single)
        End If
    End Function

    Public Function NVLStr(ByVal Value As Object, Optional ByRef Default_Renamed As String = "") As String
        If IsDBNull(Value) Then
            NVLStr = Default_Renamed
        Else
            ' Nothing stays Nothing here and is not turned into the default.
            NVLStr = CType(Value, String)
        End If
    End Function

End Class ' End of class

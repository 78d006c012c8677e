''' <summary>
''' Class containing a simple NVL() method
''' </summary>
Public Class NullHandler
	Inherits Object

	''' <summary>
	''' Re-implementation of the NVL() function
	''' </summary>
	''' <param name="Value">Value to be tested for IsDbNull condition</param>
	Public Function NVL(ByVal Value As Object, ByRef [Default] As Object) As Object
		' Only DBNull maps to the default; Nothing passes through unchanged.
		If IsDbNull(Value) Then
			Return [Default]
		Else
			Return Value
		End If
	End Function

	''' <summary>
	''' Typed re-implementation of the NVL() function allowing assigning 
	''' default values of a specific type
	''' </summary>
	''' <param name="Value">Value to be tested for IsDbNull condition</param>
	Public Function NVLBool(ByVal Value As Object, _
							Optional ByRef [Default] As Boolean = False) As Boolean
		If IsDbNull(Value) Then
			Return [Default]
		Else
			' Default is ByRef but never written; Nothing converts to False, not to Default.
			Return CType(Value, Boolean)
		End If
	End Function

	''' <summary>
	''' Typed re-implementation of the NVL() function allowing assigning 
	''' default values of a specific type
	''' </summary>
	''' <param name="Value">Value to be tested for IsDbNull condition</param>
	Public Function NVLByte(ByVal Value As Object, _
							Optional ByRef [Default] As Byte = 0) As Byte
		If IsDbNull(Value) Then
			Return [Default]
		Else
			' VB conversion rules apply: "12" converts, while 300 throws OverflowException.
			Return CType(Value, Byte)
		End If
	End Function

	''' <summary>
	''' Typed re-implementation of the NVL() function allowing assigning 
	''' default values of a specific type
	''' </summary>
	''' <param name="Value">Value to be tested for IsDbNull condition</param>
	Public Function NVLDecimal(ByVal Value As Object, _
							   Optional ByRef [Default] As Decimal = CDec(0)) As Decimal
		If IsDbNull(Value) Then
			Return [Default]
		Else
			Return CType(Value, Decimal)
		End If
	End Function

	''' <summary>
	''' Typed re-implementation of the NVL() function allowing assigning 
	''' default values of a specific type
	''' </summary>
	''' <param name="Value">Value to be tested for IsDbNull condition</param>
	Public Function NVLDate(ByVal Value As Object, _
							ByRef [Default] As DateTime) As DateTime
		If IsDbNull(Value) Then
			Return [Default]
		Else
			' Default is not optional here, so callers must always supply a date.
			Return CType(Value, DateTime)
		End If
	End Function

	''' <summary>
	''' Typed re-implementation of the NVL() function allowing assigning 
	''' default values of a specific type
	''' </summary>
	''' <param name="Value">Value to be tested for IsDbNull condition</param>
	Public Function NVLDbl(ByVal Value As Object, _
						   Optional ByRef [Default] As Double = 0) As Double
		If IsDbNull(Value) Then
			Return [Default]
		Else
			Return CType(Value, Double)
		End If
	End Function

	''' <summary>
	''' Typed re-implementation of the NVL() function allowing assigning 
	''' default values of a specific type
	''' </summary>
	''' <param name="Value">Value to be tested for IsDbNull condition</param>
	Public Function NVLShort(ByVal Value As Object, _
							 Optional ByRef [Default] As Short = 0) As Short
		If IsDbNull(Value) Then
			Return [Default]
		Else
			Return CType(Value, Short)
		End If
	End Function

	''' <summary>
	''' Typed re-implementation of the NVL() function allowing assigning 
	''' default values of a specific type
	''' </summary>
	''' <param name="Value">Value to be tested for IsDbNull condition</param>
	Public Function NVLInt(ByVal Value As Object, _
						   Optional ByRef [Default] As Integer = 0) As Integer
		If IsDbNull(Value) Then
			Return [Default]
		Else
			' Fractional values are rounded to even: 2.5 becomes 2, 3.5 becomes 4.
			Return CType(Value, Integer)
		End If
	End Function

	''' <summary>
	''' Typed re-implementation of the NVL() function allowing assigning 
	''' default values of a specific type
	''' </summary>
	''' <param name="Value">Value to be tested for IsDbNull condition</param>
	Public Function NVLLng(ByVal Value As Object, _
						   Optional ByRef [Default] As Long = 0) As Long
		If IsDbNull(Value) Then
			Return [Default]
		Else
			Return CType(Value, Long)
		End If
	End Function

	''' <summary>
	''' Typed re-implementation of the NVL() function allowing assigning 
	''' default values of a specific type
	''' </summary>
	''' <param name="Value">Value to be tested for IsDbNull condition</param>
	Public Function NVLSng(ByVal Value As Object, _
						   Optional ByRef [Default] As Single = 0) As Single
		If IsDbNull(Value) Then
			Return [Default]
		Else
			Return CType(Value, Single)
		End If
	End Function

	''' <summary>
	''' Typed re-implementation of the NVL() function allowing assigning 
	''' default values of a specific type
	''' </summary>
	''' <param name="Value">Value to be tested for IsDbNull condition</param>
	Public Function NVLStr(ByVal Value As Object, _
						   Optional ByRef [Default] As String = "") As String
		If IsDbNull(Value) Then
			Return [Default]
		Else
			' Non-string values are converted, so 5 becomes "5"; Nothing stays Nothing.
			Return CType(Value, String)
		End If
	End Function
End Class

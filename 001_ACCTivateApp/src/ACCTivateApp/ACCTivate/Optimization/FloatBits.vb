' Splits a Single into sign, unbiased exponent and a 25-bit mantissa and rebuilds it, and provides
' tolerance tests on raw IEEE 754 bit patterns. IsNearEqual and IsNearZero compare bit patterns
' directly, while IsNearEqualSlow works on the decoded fields. CleanFloats sorts values by their
' bits and copies each value over a near-equal neighbour, so clusters share one value.
Option Strict On
Namespace ACCTivateApp.ACCTivate.Optimization
Public Structure FloatBits
	Public Negative As Boolean
	Public Mantissa As Integer
	Public Exponent As Integer

	Private Const SignBit As Integer = &H80000000

	Public Sub New(ByVal Value As Single)
		Dim FloatBits As UInt32 = GetBits(Value)
		' The implicit leading 1 sits at bit 24, and the 23 fraction bits are shifted up by one to
		' leave a spare low bit. For example, 1.0 gives Mantissa &H1000000 and Exponent 0, and
		' zero gives Exponent -127 with the same Mantissa.
		Mantissa = CInt(&H1000000 Or ((FloatBits And &H7FFFFF) << 1))
		Exponent = CInt(((FloatBits >> 23) And &HFF) - &H7F)
		Negative = (FloatBits And &HFFFFFFFF80000000UL) <> 0
	End Sub

	Public ReadOnly Property Value() As Single
		Get
			' Normalizes the stored fields in place into &H1000000 to &H1FFFFFF before packing; a
			' zero mantissa is treated as 1 so the shifting ends. Exponents below -127 pack as
			' zero, and exponents of 128 or more pack as infinity, keeping the sign.
			If Mantissa = 0 Then Mantissa = 1
			Do While Mantissa < &H1000000
				Mantissa <<= 1
				Exponent -= 1
			Loop
			Do Until Mantissa < &H2000000
				Mantissa >>= 1
				Exponent += 1
			Loop
			If Exponent < -127 Then
				Exponent = -127
				Mantissa = &H1000000
			End If
			If Exponent >= &H80 Then
				Exponent = &H80
				Mantissa = &H1000000
			End If
			Return BitConverter.ToSingle(BitConverter.GetBytes((Mantissa >> 1 And &H7FFFFF) Or (Exponent + &H7F) << 23 Or (If(Negative, SignBit, 0))), 0)
		End Get
	End Property

	Public Shared Function IsNearEqualSlow(ByVal Value1 As Single, ByVal Value2 As Single) As Boolean
		Dim A As New FloatBits(Value1), B As New FloatBits(Value2)
		' Two zeros count as equal regardless of sign. Otherwise the smaller exponent is raised by
		' one with its mantissa halved, and the mantissas are compared in rounded steps of 4; for
		' example, &H1000000 and &H1000001 both give &H400000.
		If Math.Abs(A.Exponent - B.Exponent) > 1 Then Return False
		If A.Exponent = -127 AndAlso B.Exponent = -127 AndAlso A.Mantissa = &H1000000 AndAlso B.Mantissa = &H1000000 Then Return True
		If A.Negative <> B.Negative Then Return False
		If A.Exponent < B.Exponent Then
			A.Exponent += 1
			A.Mantissa >>= 1
		ElseIf A.Exponent > B.Exponent Then
			B.Exponent += 1
			B.Mantissa >>= 1
		End If
		Return A.Mantissa + 2 >> 2 = B.Mantissa + 2 >> 2
	End Function

	<CLSCompliant(False)>
	Public Shared Function GetBits(ByVal Value As Single) As UInt32
		Return BitConverter.ToUInt32(BitConverter.GetBytes(Value), 0)
	End Function

	<CLSCompliant(False)>
	Public Shared Function IsNearZeroBits(ByVal Value As UInt32) As Boolean
		' True for the bit patterns of +0 and the three smallest positive subnormals, and for
		' their negative counterparts.
		Return Value >= 0 AndAlso Value < 4 OrElse Value >= &H80000000UI AndAlso Value < &H80000004UI
	End Function

	Public Shared Function IsNearZero(ByVal Value As Single) As Boolean
		Return IsNearZeroBits(GetBits(Value))
	End Function

	<CLSCompliant(False)>
	Public Shared Function IsNearEqualBits(ByVal Value1 As UInt32, ByVal Value2 As UInt32) As Boolean
		' When the signs differ, the values count as equal only if both are near zero. Within one
		' sign, the patterns are ordered by magnitude, so a difference under 4 means within 3
		' units in the last place. CLng keeps the subtraction from wrapping.
		If (Value1 And &HFFFFFFFF80000000UL) <> (Value2 And &HFFFFFFFF80000000UL) Then Return IsNearZeroBits(Value1) AndAlso IsNearZeroBits(Value2)
		Return Math.Abs(CLng(Value1) - CLng(Value2)) < 4
	End Function

	Public Shared Function IsNearEqual(ByVal Value1 As Single, ByVal Value2 As Single) As Boolean
		Return IsNearEqualBits(GetBits(Value1), GetBits(Value2))
	End Function

	Private Class FloatBitValue
		Public Value As UInt32
		Public Index As Integer
	End Class

	''' <summary>
	''' Near-zero values sort as pattern 0. After the sort, a value near-equal to its predecessor
	''' takes both the predecessor's value and its sort key, so a chain does not drift. For example,
	''' with patterns x, x+3 and x+6, the second merges into x, but the third is 6 away from x and
	''' stays.
	''' </summary>
	Public Shared Sub CleanFloats(ByVal Values As List(Of Single))
		Dim BitValues As New List(Of FloatBitValue)
		For i As Integer = 0 To Values.Count - 1
			Dim fb = GetBits(Values(i))
			If IsNearZeroBits(fb) Then
				fb = 0
			End If
			BitValues.Add(New FloatBitValue With {.Value = fb, .Index = i})
		Next
		BitValues.Sort(
		  Function(X, Y)
			  Return X.Value.CompareTo(Y.Value)
		  End Function)
		For i As Integer = 1 To BitValues.Count - 1
			If IsNearEqualBits(BitValues(i - 1).Value, BitValues(i).Value) Then
				BitValues(i).Value = BitValues(i - 1).Value
				Values(BitValues(i).Index) = Values(BitValues(i - 1).Index)
			End If
		Next
	End Sub
End Structure
End Namespace

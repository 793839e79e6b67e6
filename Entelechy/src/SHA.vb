''' <summary>
''' Computes SHA-1 digests, either with a hand-written transform that has two switches or with the
''' framework's SHA1Managed. SHA1 seeds five state words, and SHA1Update pads the input and passes
''' each 64-byte block to SHA1Transform through one shared Integer array. Code page 28591 maps
''' characters to bytes one-to-one. Reverse byte-swaps the message words, the length and the output.
''' Broken changes both the padding and the message schedule.
''' </summary>
Public Module SHA
	Private Function MakeDWORD(FromVal As UInteger) As String
		Return System.Text.Encoding.GetEncoding(28591).GetString(BitConverter.GetBytes(FromVal))
	End Function

	Private Function GetDWORD(FromStr As String) As UInteger
		' Only the first four characters are used, and callers must pass at least four, which
		' SHA1Update's padding ensures.
		If FromStr.Length > 4 Then FromStr = FromStr.Substring(0, 4)
		Return BitConverter.ToUInt32(System.Text.Encoding.GetEncoding(28591).GetBytes(FromStr), 0)
	End Function

	Private Function RoL(Number As Integer, lngShift As Integer) As Integer
		Dim lngLeft As Integer
		Dim lngRight As Integer

		lngShift = lngShift And 31
		lngRight = 32 - lngShift
		lngLeft = Number << lngShift
		' The mask clears the sign bits copied in by the arithmetic right shift, keeping only the
		' wrapped bits: RoL(&H80000000, 1) gives 1.
		lngRight = CInt((Number >> lngRight) And Not (-1 << lngShift))
		Return lngLeft Or lngRight
	End Function

	Private Function ReverseVal(lIn As UInteger) As UInteger
		Dim a() As Byte
		a = BitConverter.GetBytes(lIn)
		Array.Reverse(a)
		Return BitConverter.ToUInt32(a, 0)
	End Function

	Private Sub SHA1Transform(ByRef P() As Integer, Reverse As Boolean, Broken As Boolean)
		Dim T1 As Integer
		Dim T3 As Integer
		Dim W(80) As UInteger

		For T1 = 0 To 15
			W(T1) = CUInt(IIf(Reverse, ReverseVal(P(T1 + 5)), P(T1 + 5)))
		Next T1

		For T1 = 16 To 79
			' With Broken, each word is 1 rotated left by the XOR's low five bits, not the XOR
			' rotated by one.
			W(T1) = IIf(Broken, RoL(1, (W(T1 - 16) Xor W(T1 - 8) Xor W(T1 - 14) Xor W(T1 - 3)) And 31), RoL(CInt(W(T1 - 16) Xor W(T1 - 8) Xor W(T1 - 14) Xor W(T1 - 3)), 1))
		Next T1

		Dim A As Integer = P(0)
		Dim B As Integer = P(1)
		Dim C As Integer = P(2)
		Dim D As Integer = P(3)
		Dim E As Integer = P(4)

		For T1 = 0 To 79
			T3 = CInt(RoL(A, 5) + E + W(T1))
			Select Case T1
				Case 0 To 19
					T3 = T3 + &H5A827999 + ((B And C) Or ((Not B) And D))
				Case 20 To 39
					T3 = T3 + &H6ED9EBA1 + (B Xor C Xor D)
				Case 40 To 59
					T3 = T3 + &H8F1BBCDC + ((B And C) Or (B And D) Or (C And D))
				Case 60 To 79
					T3 = T3 + &HCA62C1D6 + (B Xor C Xor D)
			End Select
			E = D
			D = C
			C = CInt(RoL(B, 30))
			B = A
			A = T3
		Next T1

		' The state carries over into the next block.
		P(0) = P(0) + A
		P(1) = P(1) + B
		P(2) = P(2) + C
		P(3) = P(3) + D
		P(4) = P(4) + E
	End Sub

	Private Sub SHA1Update(ByRef B() As Integer, S As String, Reverse As Boolean, Broken As Boolean)
		Dim X As Integer

		If Broken Then
			' Broken pads with zeros only and adds no 0x80 or length, so an empty input gives no
			' blocks and returns the initial state.
			If Len(S) Mod 64 <> 0 Then S = S & StrDup(64 - (Len(S) Mod 64), vbNullChar)
		Else
			' This pads to 56 mod 64: for 3 characters, (128-3-9) Mod 64 = 52 zeros, and 3+1+52+8
			' = 64.
			Dim Temp As String = Chr(128) & StrDup((128 - (Len(S) Mod 64) - 9) Mod 64, vbNullChar)
			If Reverse Then
				' The length holds 32 bits of bit count, and the four zero bytes fill the upper
				' half.
				S = S & Temp & StrDup(4, vbNullChar) & StrReverse(MakeDWORD(CUInt(Len(S) * 8)))
			Else
				S = S & Temp & MakeDWORD(CUInt(Len(S) * 8)) & StrDup(4, vbNullChar)
			End If
		End If

		For X = 1 To CInt(Len(S)) Step 64
			For Y As Integer = 0 To 15
				B(5 + Y) = CInt(GetDWORD(Mid(Mid(S, X, 64), (Y * 4) + 1, 4)))
			Next Y
			SHA1Transform(B, Reverse, Broken)
		Next X
	End Sub

	Public Function SHA1(S As String, Reverse As Boolean, Broken As Boolean) As String
		' B(0..4) hold the state and B(5..20) hold the current block.
		Dim B(21) As Integer
		B(0) = CInt(&H67452301)
		B(1) = CInt(&HEFCDAB89)
		B(2) = CInt(&H98BADCFE)
		B(3) = CInt(&H10325476)
		B(4) = CInt(&HC3D2E1F0)

		SHA1Update(B, S, Reverse, Broken)

		If Reverse Then
			For Temp As Integer = 0 To 4
				B(Temp) = CInt(ReverseVal(CUInt(B(Temp))))
			Next Temp
		End If
		Return MakeDWORD(CUInt(B(0))) & MakeDWORD(CUInt(B(1))) & MakeDWORD(CUInt(B(2))) & MakeDWORD(CUInt(B(3))) & MakeDWORD(CUInt(B(4)))
	End Function

	Public Function StandardSHA(S As String) As Byte()
		' This overload maps characters to bytes the same way SHA1 does.
		Dim SHA_Instance As New System.Security.Cryptography.SHA1Managed()
		SHA_Instance.Initialize()
		Return SHA_Instance.ComputeHash(System.Text.Encoding.GetEncoding(28591).GetBytes(S))
	End Function

	Public Function StandardSHA(B As Byte()) As Byte()
		Dim SHA_Instance As New System.Security.Cryptography.SHA1Managed()
		SHA_Instance.Initialize()
		Return SHA_Instance.ComputeHash(B)
	End Function
End Module

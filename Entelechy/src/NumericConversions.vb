''' <summary>
''' Converts between binary, decimal, hexadecimal and text, treating each character or byte as one
''' fixed-width group: 8 binary digits, 3 decimal digits or 2 hex digits. Numeric inputs first pass
''' through Cleanup, which uppercases and strips everything outside the base's digits, so spaced
''' output such as "41 42" is accepted back as input. A cleaned input no longer than one group
''' converts as a single unpadded value. A longer one must be a whole number of groups, each
''' converted, zero-padded and joined with single spaces, or concatenated for text. Length problems
''' return a resource message instead of throwing.
''' </summary>
Public Module NumericConversions


#Region "Private Functions"

    ''' <summary>
    ''' Uppercasing first lets lowercase hex digits survive the allow-list. Then every character Chr
    ''' yields for codes 0 to 255 that is not allowed is removed; characters outside that set stay.
    ''' Example: " 4a 6f" with hex digits allowed becomes "4A6F".
    ''' </summary>
    Private Sub Cleanup(ByRef inStr As String, ByVal allowed() As Char)
        inStr = inStr.ToUpper
        For Cnt As Integer = 0 To 255
            If Not allowed.Contains(Chr(Cnt)) Then
                inStr = inStr.Replace(Chr(Cnt), String.Empty)
            End If
        Next
    End Sub

#End Region

#Region "Binary Conversions"

    Public Function BtoD(ByVal inBin As String) As String
        Dim allowed() As Char = New Char() {"0"c, "1"c}
        Cleanup(inBin, allowed)
        If inBin.Length = 0 Then Return My.Resources.CONVERT_BINARY_LENGTH_ERR
        ' Exactly 8 bits takes the single-value branch, so "00000001" returns "1" unpadded, while
        ' "0100000101000010" returns "065 066"; a length of 12 returns the error text.
        If inBin.Length > 8 Then
            If inBin.Length Mod 8 = 0 Then
                Dim outDec As String = String.Empty
                For cnt As Integer = 0 To inBin.Length - 1 Step 8
                    Dim currByte As String = inBin.Substring(cnt, 8)
                    currByte = CStr(Convert.ToUInt64(currByte, 2))
                    If currByte.Length < 3 Then
                        'add 0s
                        currByte = StrDup(3 - currByte.Length, "0"c) & currByte
                    End If
                    outDec &= currByte & " "
                Next
                ' Drops the separator added after the last group.
                Return outDec.Substring(0, outDec.Length - 1)
            Else
                Return My.Resources.CONVERT_BINARY_LENGTH_ERR
            End If
        Else
            Return CStr(Convert.ToUInt64(inBin, 2))
        End If
    End Function

    Public Function BtoH(ByVal inBin As String) As String
        Dim allowed() As Char = New Char() {"0"c, "1"c}
        Cleanup(inBin, allowed)
        If inBin.Length = 0 Then Return My.Resources.CONVERT_BINARY_LENGTH_ERR
        If inBin.Length > 8 Then
            If inBin.Length Mod 8 = 0 Then
                Dim outHex As String = String.Empty
                For cnt As Integer = 0 To inBin.Length - 1 Step 8
                    Dim currByte As String = inBin.Substring(cnt, 8)
                    ' Hex writes uppercase digits, padded to two, so "0100000101000010" gives "41
                    ' 42"; a short input like "1010" takes the single branch and gives "A".
                    currByte = Hex(Convert.ToUInt64(currByte, 2))
                    If currByte.Length < 2 Then
                        'add 0s
                        currByte = StrDup(2 - currByte.Length, "0"c) & currByte
                    End If
                    outHex &= currByte & " "
                Next
                Return outHex.Substring(0, outHex.Length - 1)
            Else
                Return My.Resources.CONVERT_BINARY_LENGTH_ERR
            End If
        Else
            Return Hex(Convert.ToUInt64(inBin, 2))
        End If
    End Function

    Public Function BtoT(ByVal inBin As String) As String
        Dim allowed() As Char = New Char() {"0"c, "1"c}
        Cleanup(inBin, allowed)
        If inBin.Length = 0 Then Return My.Resources.CONVERT_BINARY_LENGTH_ERR
        If inBin.Length > 8 Then
            If inBin.Length Mod 8 = 0 Then
                Dim outText As String = String.Empty
                ' Characters are concatenated without separators: "0100000101000010" gives "AB".
                For cnt As Integer = 0 To inBin.Length - 1 Step 8
                    Dim currByte As String = inBin.Substring(cnt, 8)
                    ' Val and CStr drop leading zeros ("01000001" becomes "1000001"), which leaves
                    ' the base-2 value parsed next unchanged, here 65.
                    currByte = CStr(Val(currByte))
                    currByte = ChrW(CInt(Convert.ToUInt64(currByte, 2)))
                    outText &= currByte
                Next
                Return outText
            Else
                Return My.Resources.CONVERT_BINARY_LENGTH_ERR
            End If
        Else
            Return ChrW(CInt(Convert.ToUInt64(inBin, 2)))
        End If
    End Function

#End Region

#Region "Decimal Conversions"

    Public Function DtoB(ByVal inDec As String) As String
        Dim allowed() As Char = New Char() {"0"c, "1"c, "2"c, "3"c, "4"c, _
                                                    "5"c, "6"c, "7"c, "8"c, "9"c}
        Cleanup(inDec, allowed)
        If inDec.Length = 0 Then Return My.Resources.CONVERT_DECIMAL_LENGTH_ERR
        ' Up to 3 digits converts as one unpadded value ("5" gives "101"); longer input must split
        ' into 3-digit groups, so "065066" gives "01000001 01000010" and "1000" returns the error
        ' text.
        If inDec.Length > 3 Then
            If inDec.Length Mod 3 = 0 Then
                Dim outBin As String = String.Empty
                For cnt As Integer = 0 To inDec.Length - 1 Step 3
                    Dim currByte As String = inDec.Substring(cnt, 3)
                    currByte = Convert.ToString(CInt(currByte), 2)
                    ' Padding only raises short results to 8 bits; a group above 255, such as
                    ' "999", stays at its full 10 bits.
                    If currByte.Length < 8 Then
                        'add 0s
                        currByte = StrDup(8 - currByte.Length, "0"c) & currByte
                    End If
                    outBin &= currByte & " "
                Next
                Return outBin.Substring(0, outBin.Length - 1)
            Else
                Return My.Resources.CONVERT_DECIMAL_LENGTH_ERR
            End If
        Else
            Return Convert.ToString(CInt(inDec), 2)
        End If
    End Function

    Public Function DtoH(ByVal inDec As String) As String
        Dim allowed() As Char = New Char() {"0"c, "1"c, "2"c, "3"c, "4"c, _
                                                    "5"c, "6"c, "7"c, "8"c, "9"c}
        Cleanup(inDec, allowed)
        If inDec.Length = 0 Then Return My.Resources.CONVERT_DECIMAL_LENGTH_ERR
        If inDec.Length > 3 Then
            If inDec.Length Mod 3 = 0 Then
                Dim outHex As String = String.Empty
                For cnt As Integer = 0 To inDec.Length - 1 Step 3
                    Dim currByte As String = inDec.Substring(cnt, 3)
                    ' Base 16 here writes lowercase digits, unlike BtoH, so "010255" gives "0a
                    ' ff".
                    currByte = Convert.ToString(CInt(currByte), 16)
                    If currByte.Length < 2 Then
                        'add 0s
                        currByte = StrDup(2 - currByte.Length, "0"c) & currByte
                    End If
                    outHex &= currByte & " "
                Next
                Return outHex.Substring(0, outHex.Length - 1)
            Else
                Return My.Resources.CONVERT_DECIMAL_LENGTH_ERR
            End If
        Else
            Return Convert.ToString(CInt(inDec), 16)
        End If
    End Function

    Public Function DtoT(ByVal inDec As String) As String
        ' Spaced input skips Cleanup and the 3-digit grouping: each token is a decimal code of any
        ' length, so "65 66" gives "AB".
        If inDec.Contains(" ") Then 'Array input
            Dim chars() As String = Split(inDec, " ")
            Dim Temp As String = String.Empty
            For i As Integer = 0 To chars.Length - 1
                Temp &= ChrW(CInt(chars(i)))
            Next
            Return Temp
        Else 'Single char input
            Dim allowed() As Char = New Char() {"0"c, "1"c, "2"c, "3"c, "4"c, _
                                                        "5"c, "6"c, "7"c, "8"c, "9"c}
            Cleanup(inDec, allowed)
            If inDec.Length = 0 Then Return My.Resources.CONVERT_DECIMAL_LENGTH_ERR
            ' Without spaces the DtoB grouping applies: "65" gives "A" and "065066" gives "AB".
            If inDec.Length > 3 Then
                If inDec.Length Mod 3 = 0 Then
                    Dim outText As String = String.Empty
                    For cnt As Integer = 0 To inDec.Length - 1 Step 3
                        Dim currByte As String = inDec.Substring(cnt, 3)
                        outText &= ChrW(CInt(currByte))
                    Next
                    Return outText
                Else
                    Return My.Resources.CONVERT_DECIMAL_LENGTH_ERR
                End If
            Else
                Return ChrW(CInt(inDec))
            End If
        End If
    End Function

#End Region

#Region "Hexadecimal Conversions"

    Public Function HtoB(ByVal inHex As String) As String
        Dim allowed() As Char = New Char() {"0"c, "1"c, "2"c, "3"c, "4"c, _
                                                    "5"c, "6"c, "7"c, "8"c, "9"c, _
                                                    "A"c, "B"c, "C"c, "D"c, "E"c, "F"c}
        Cleanup(inHex, allowed)
        If inHex.Length = 0 Then Return My.Resources.CONVERT_HEXADECIMAL_LENGTH_ERR
        ' Two or fewer digits convert as one unpadded value, so "41" gives "1000001" and "F" gives
        ' "1111"; longer input needs an even length, each pair becoming 8 padded bits.
        If inHex.Length > 2 Then
            If inHex.Length Mod 2 = 0 Then
                Dim outBin As String = String.Empty
                For cnt As Integer = 0 To inHex.Length - 1 Step 2
                    Dim currByte As String = inHex.Substring(cnt, 2)
                    ' Widening to Long selects the Convert.ToString overload that takes a target
                    ' base.
                    currByte = Convert.ToString(CLng(Convert.ToUInt32(currByte, 16)), 2)
                    If currByte.Length < 8 Then
                        'add 0s
                        currByte = StrDup(8 - currByte.Length, "0"c) & currByte
                    End If
                    outBin &= currByte & " "
                Next
                Return outBin.Substring(0, outBin.Length - 1)
            Else
                Return My.Resources.CONVERT_HEXADECIMAL_LENGTH_ERR
            End If
        Else
            Return Convert.ToString(CLng(Convert.ToUInt32(inHex, 16)), 2)
        End If
    End Function


    Public Function HtoD(ByVal inHex As String) As String
        Dim allowed() As Char = New Char() {"0"c, "1"c, "2"c, "3"c, "4"c, _
                                                    "5"c, "6"c, "7"c, "8"c, "9"c, _
                                                    "A"c, "B"c, "C"c, "D"c, "E"c, "F"c}
        Cleanup(inHex, allowed)
        If inHex.Length = 0 Then Return My.Resources.CONVERT_HEXADECIMAL_LENGTH_ERR
        ' "4142" gives "065 066" and "FF" gives "255".
        If inHex.Length > 2 Then
            If inHex.Length Mod 2 = 0 Then
                Dim outDec As String = String.Empty
                For cnt As Integer = 0 To inHex.Length - 1 Step 2
                    Dim currByte As String = inHex.Substring(cnt, 2)
                    currByte = CStr(Convert.ToUInt32(currByte, 16))
                    If currByte.Length < 3 Then
                        'add 0s
                        currByte = StrDup(3 - currByte.Length, "0"c) & currByte
                    End If
                    outDec &= currByte & " "
                Next
                Return outDec.Substring(0, outDec.Length - 1)
            Else
                Return My.Resources.CONVERT_HEXADECIMAL_LENGTH_ERR
            End If
        Else
            Return CStr(Convert.ToUInt32(inHex, 16))
        End If
    End Function

    Public Function HtoT(ByVal inHex As String) As String
        Dim allowed() As Char = New Char() {"0"c, "1"c, "2"c, "3"c, "4"c, _
                                                    "5"c, "6"c, "7"c, "8"c, "9"c, _
                                                    "A"c, "B"c, "C"c, "D"c, "E"c, "F"c}
        Cleanup(inHex, allowed)
        ' Empty input enters the loop branch with even length 0 and returns an empty string rather
        ' than the error text, so an empty hex value decrypts to empty in StoredPassword. Odd
        ' lengths above 2 return the error text; one or two digits give one character, and "4142"
        ' gives "AB".
        If inHex.Length > 2 OrElse inHex.Length = 0 Then
            If inHex.Length Mod 2 = 0 Then
                Dim outText As String = String.Empty
                For cnt As Integer = 0 To inHex.Length - 1 Step 2
                    Dim currByte As String = inHex.Substring(cnt, 2)
                    outText &= ChrW(CInt(Convert.ToUInt32(currByte, 16)))
                Next
                Return outText
            Else
                Return My.Resources.CONVERT_HEXADECIMAL_LENGTH_ERR
            End If
        Else
            Return ChrW(CInt(Convert.ToUInt32(inHex, 16)))
        End If
    End Function

#End Region

#Region "Text Conversions"

    ''' <summary>
    ''' Null or empty returns Nothing. Each UTF-16 code unit is written in base 2, padded to at
    ''' least 8 bits, so "AB" gives "01000001 01000010"; a code above 255 yields a longer group that
    ''' breaks the 8-bit grouping BtoD, BtoH and BtoT expect.
    ''' </summary>
    Public Function TtoB(ByVal inText As String) As String
        If String.IsNullOrEmpty(inText) Then
            Return Nothing
        End If
        Dim outBin As String = String.Empty
        For cnt As Integer = 0 To inText.Length - 1
            Dim currByte As String = inText.Substring(cnt, 1)
            currByte = Convert.ToString(AscW(currByte), 2)
            If currByte.Length < 8 Then
                'add 0s
                currByte = StrDup(8 - currByte.Length, "0") & currByte
            End If
            outBin &= currByte & " "
        Next
        Return outBin.Substring(0, outBin.Length - 1)
    End Function

    ''' <summary>
    ''' Codes pad to three digits, so "A" gives "065"; a code of 1000 or more gives four or more
    ''' digits.
    ''' </summary>
    Public Function TtoD(ByVal inText As String) As String
        If String.IsNullOrEmpty(inText) Then
            Return Nothing
        End If
        Dim outDec As String = String.Empty
        For cnt As Integer = 0 To inText.Length - 1
            Dim currByte As String = inText.Substring(cnt, 1)
            currByte = CStr(AscW(currByte))
            If currByte.Length < 3 Then
                'add 0s
                currByte = StrDup(3 - currByte.Length, "0") & currByte
            End If
            outDec &= currByte & " "
        Next
        Return outDec.Substring(0, outDec.Length - 1)
    End Function

    ''' <summary>
    ''' Empty input skips the loop and TrimEnd returns an empty string. Digits are lowercase, padded
    ''' to two, so "AB" gives "41 42" and a line feed gives "0a"; HtoT reads this back because
    ''' Cleanup uppercases and strips the spaces.
    ''' </summary>
    Public Function TtoH(ByVal inText As String) As String
        Dim outHex As String = String.Empty
        For cnt As Integer = 0 To inText.Length - 1
            Dim currByte As String = inText.Substring(cnt, 1)
            currByte = Convert.ToString(AscW(currByte), 16)
            If currByte.Length < 2 Then
                'add 0s
                currByte = StrDup(2 - currByte.Length, "0") & currByte
            End If
            outHex &= currByte & " "
        Next
        Return outHex.TrimEnd(" "c)
    End Function

#End Region

End Module

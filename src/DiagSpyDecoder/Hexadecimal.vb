' Converts between byte arrays and hexadecimal text, two characters per byte with the high nibble
' first. Decoding runs from FromHex(String) through the buffer-filling overload and the
' two-character FromHex down to FromHexNibble, which accepts upper- or lowercase digits. Encoding
' runs from ToHex(Byte()) into a pre-sized StringBuilder via ToHexNibble, which emits uppercase
' only.
Option Strict On
Option Explicit On 

Public Class Hexadecimal

#Region "Convert string/bytes to hexa"

#Region "Hexadecimal to byte conversion"

    ''' <summary>
    ''' Subtracts successive offsets from the character code: 'b' (98) gives 98-48=50, minus 7 is
    ''' 43, minus 32 is 11. Codes that land below 10 after a shift, such as ':' or 'G', fall between
    ''' digit ranges and are rejected.
    ''' </summary>
    Public Shared Function FromHexNibble(ByVal c As Char) As Integer
        Dim result As Integer = AscW(c)
        result = result - AscW("0"c)
        If result < 0 Then
            Throw New Exception("not an hexadecimal charecter")
        ElseIf result < 10 Then
            Return result
        End If

        result = result - (AscW("A"c) - AscW("0"c) - 10)
        If result < 10 Then
            Throw New Exception("not an hexadecimal charecter")
        ElseIf result < 16 Then
            Return result
        End If

        result = result - (AscW("a"c) - AscW("A"c))
        If result < 10 Then
            Throw New Exception("not an hexadecimal charecter")
        ElseIf result < 16 Then
            Return result
        End If
        Throw New Exception("not an hexadecimal charecter")
	End Function

    Private Shared Function ToHexNibble(ByVal i As Integer) As Char
        If i < 10 Then
            Return ChrW(AscW("0"c) + i)
        Else
            Return ChrW(AscW("A"c) + i - 10)
        End If
	End Function

	Public Shared Function FromHex(ByVal s As String, ByVal index As Integer) As Integer
		Return FromHexNibble(s.Chars(index)) * 16 + FromHexNibble(s.Chars(index + 1))
	End Function

	Public Shared Sub FromHex(ByVal b As Byte(), ByVal offset As Integer, ByVal s As String, ByVal index As Integer, ByVal count As Integer)
		For i As Integer = 0 To count - 1
			b(offset) = CByte(FromHex(s, index))
			index += 2
			offset += 1
		Next
	End Sub

	Public Shared Function FromHex(ByVal s As String) As Byte()
		' An odd-length string yields Length \ 2 bytes, so its last character is ignored.
		Dim count As Integer = (s.Length) \ 2
		Dim b As Byte() = New Byte(count - 1) {}
		FromHex(b, 0, s, 0, count)
		Return b
	End Function

#End Region

#Region "Byte to hexadecimal conversion"


    ''' <summary>
    ''' Overwrites existing characters rather than appending, so s.Length must already reach index +
    ''' 2 * count.
    ''' </summary>
    Public Shared Sub ToHex(ByVal s As System.Text.StringBuilder, ByVal index As Integer, ByVal b As Byte(), ByVal offset As Integer, ByVal count As Integer)
        For i As Integer = 0 To count - 1
            Dim v As Integer = b(offset)
            offset += 1
            s.Chars(index) = ToHexNibble(v >> 4)
            s.Chars(index + 1) = ToHexNibble(v And 15)
            index += 2
        Next
    End Sub


    Public Shared Function ToHex(ByVal b As Byte()) As String
        Dim size As Integer = b.Length
        Dim s As System.Text.StringBuilder = New System.Text.StringBuilder(size << 1)
        ' Setting Length fills the builder so the Chars assignments in the overload are in range.
        s.Length = size << 1
        ToHex(s, 0, b, 0, size)
        Return s.ToString()
	End Function

#End Region

#End Region

End Class

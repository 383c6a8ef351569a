' Reads and displays fields stored inside a raw byte buffer, and defines small holders for item
' values, masks and changes. DataFormat locates a field by its byte offset and bit count, and
' exposes it as raw bytes, hex text or a byte mask of 0 or 255. AsciiDataFormat reads the field as
' characters, and NumericDataFormat extracts a bit field as an integer. ScaledDataFormat and
' EnumeratedDataFormat turn that integer into a scaled number or a label. Every accessor takes the
' buffer as its argument, so one format object can be applied to many buffers.
Option Strict Off
Option Explicit On 

Imports System.Xml.XPath
Imports DDT2000BuilderLibXml

Public Class DataFormat
    ' base class of data interpretation. 
    ' can translate bytes to/from:
    '   * text
    '   * numerical value
    '   * masked value

    Protected ByteOffset As Integer
    ''' <summary>
    ''' Number of bits the field spans; the byte-based accessors cover (BitCount + 7) \ 8 bytes, so
    ''' 12 bits occupy 2 bytes.
    ''' </summary>
    Protected BitCount As Integer

    Public Unit As String

    Default Public Overridable Property Value(ByVal b() As Byte) As Object
        Get
            ' The getter returns a fresh copy of the field's bytes, while the setter writes the
            ' whole given array at ByteOffset whatever its length.
            Dim L As Integer = ((BitCount + 7) \ 8)
            Value = New Byte((L - 1)) {}
            Array.Copy(b, ByteOffset, CType(Value, Byte()), 0, L)
        End Get
        Set(ByVal Value As Object)
            Array.Copy(CType(Value, Byte()), 0, b, ByteOffset, CType(Value, Byte()).Length)
        End Set
    End Property

    Public Overridable Property Text(ByVal b() As Byte) As String
        Get
            Dim L As Integer = (BitCount + 7) \ 8
            Dim SB As New System.Text.StringBuilder(2 * L)
            ' Hex uses two characters per byte, so the builder is sized to 2 * L before the digits
            ' are filled in.
            SB.Length = 2 * L
            Hexadecimal.ToHex(SB, 0, b, ByteOffset, L)
            Return (SB.ToString)
        End Get
        Set(ByVal Value As String)
            Dim SB As New System.Text.StringBuilder(Value.Length)
            SB.Insert(0, Value)
            ' The byte count passed is half the text length, so "1A2B" asks for 2 bytes starting
            ' at ByteOffset.
            Hexadecimal.FromHex(b, ByteOffset, SB.ToString, 0, SB.Length \ 2)
        End Set
    End Property

    Public Overridable WriteOnly Property Mask(ByVal b() As Byte) As Boolean
        Set(ByVal Value As Boolean)
            ' set all bytes identified by this data to b(i)=255 if value is true, else they are cleared to 0.
            Dim L As Integer = ((BitCount + 7) \ 8)
            If Value Then
                For i As Integer = 0 To L - 1
                    b(ByteOffset + i) = CByte(255)
                Next
            Else
                Array.Clear(b, ByteOffset, L)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Leaves BitCount at 0 for derived classes that set it themselves.
    ''' </summary>
    Protected Sub New(ByVal Bo As Integer)
        ByteOffset = Bo : Unit = ""
    End Sub

    Public Sub New(ByVal Bo As Integer, ByVal ByteCount As Integer)
        ByteOffset = Bo : BitCount = 8 * ByteCount : Unit = ""
    End Sub
End Class

Public Class AsciiDataFormat
    Inherits DataFormat

    Default Public Overrides Property Value(ByVal b() As Byte) As Object
        Get
            Return (Text(b))
        End Get
        Set(ByVal Value As Object)
            Text(b) = CType(Value, String)
        End Set
    End Property

    Public Overrides Property Text(ByVal b() As Byte) As String
        Get
            Dim L As Integer = ((BitCount + 7) \ 8)
            Dim SB As New System.Text.StringBuilder(L) : SB.Length = L
            Dim i As Integer
            For i = 0 To L - 1
                ' Each byte becomes the character with that code.
                SB.Chars(i) = Chr(b(ByteOffset + i))
            Next
            Return (SB.ToString)
        End Get
        Set(ByVal Value As String)
            Dim SB As New System.Text.StringBuilder(Value.Length)
            SB.Insert(0, Value)
            ' One byte is written per character, so the string length sets the count rather than
            ' BitCount.
            For i As Integer = 0 To SB.Length - 1
                b(ByteOffset + i) = CByte(Asc(SB.Chars(i)))
            Next
        End Set
    End Property

    Public Sub New(ByVal Bo As Integer, ByVal ByteCount As Integer)
        MyBase.New(Bo, ByteCount)
    End Sub
End Class

Public Class NumericDataFormat
    Inherits DataFormat

    ''' <summary>
    ''' Bit position within the first byte, 0 to 7; the constructor folds whole bytes into
    ''' ByteOffset, so 19 becomes ByteOffset 2 and BitOffset 3.
    ''' </summary>
    Private BitOffset As Integer
    Private Endian As EndianMode
    Private Signed As Boolean
    Private UMask As Integer

    Default Public Overrides Property Text(ByVal b() As Byte) As String
        Get
            Return CStr(ToInt(b))
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Public Overrides Property Value(ByVal b() As Byte) As Object
        Get
            Return (ToInt(b))
        End Get
        Set(ByVal Value As Object)
        End Set
    End Property

    Public Overridable Property Number(ByVal b() As Byte) As Single
        Get
            Return (CSng(ToInt(b)))
        End Get
        Set(ByVal Value As Single)
        End Set
    End Property

    Public Function ToInt(ByVal b() As Byte) As Integer
        Dim dx As Integer, ByteIndex As Integer, Shift As Integer
        Dim BEndPos As Integer = BitCount + BitOffset
        Select Case Endian
            Case EndianMode.Big
                ' Bytes are read first-to-last with the first one most significant. The
                ' accumulated value keeps its low 32 bits.
                For ByteIndex = 0 To (BEndPos - 1) \ 8
                    dx = (dx << 8) + b(ByteOffset + ByteIndex)
                Next
                ' The field ends BEndPos bits in, and (-BEndPos) And 7 is the distance from there
                ' to the next byte boundary. For example, BitOffset 2 with 10 bits gives BEndPos
                ' 12, reads two bytes and shifts right by 4.
                Shift = -BEndPos
            Case EndianMode.Little
                ' The last byte is read first, so it ends up most significant, and the field
                ' starts BitOffset bits into the lowest byte. For example, BitOffset 3 with 5 bits
                ' reads one byte and shifts by 3.
                For ByteIndex = (BEndPos - 1) \ 8 To 0 Step -1
                    dx = (dx << 8) + b(ByteOffset + ByteIndex)
                Next
                Shift = BitOffset
        End Select
        dx = dx >> (Shift And 7)
        ' UMask has every bit above the field set, so its lowest set bit, UMask Xor (UMask << 1),
        ' is the field's sign bit. If that bit is set, OR-ing with UMask sign-extends. For
        ' example, 8 signed bits holding 200 give 200 Or -128 = -56.
        If Signed AndAlso (dx And (UMask Xor (UMask << 1))) <> 0 Then Return dx Or UMask
        Return dx And (Not UMask)
    End Function

    Public Sub New(ByVal BitOffset As Integer, Optional ByVal numBits As Integer = 8, _
    Optional ByVal Endian As EndianMode = EndianMode.Little, Optional ByVal isSigned As Boolean = False)
        ' Whole bytes of the bit offset go to ByteOffset and the remainder stays in BitOffset.
        MyBase.New(BitOffset \ 8)
        Me.BitOffset = BitOffset Mod 8
        BitCount = numBits
        Me.Endian = Endian
        Me.Signed = isSigned
        UMask = -1
        Dim i As Integer
        If isSigned Then
            ' Doubling -1 numBits - 1 times gives -1 shifted left by numBits - 1, for example -128
            ' for 8 bits, so the mask also covers the sign bit.
            For i = 0 To numBits - 2 : UMask += UMask : Next
        Else
            ' Starting from -1, each shift brings in a zero, leaving UMask = -1 shifted
            ' left by numBits (0 for 32 bits). For example, 8 unsigned bits give -256, and
            ' Not UMask = 255 keeps the field.
            For i = 0 To numBits - 1 : UMask <<= 1 : Next
        End If
    End Sub

    Public Overrides WriteOnly Property Mask(ByVal b() As Byte) As Boolean
        Set(ByVal Value As Boolean)
            Dim L As Integer = (BitCount + 7) \ 8
            If Value Then
                ' Only interior bytes are changed, because the field may fill the first and last
                ' bytes only in part. With L of 1 or 2 nothing changes, and with L = 3 only the
                ' middle byte is set or cleared.
                For i As Integer = ByteOffset + 1 To ByteOffset + L - 2
                    b(i) = CType(255, Byte)
                Next
            Else
                If (L - 2) > 0 Then Array.Clear(b, ByteOffset + 1, L - 2)
            End If
        End Set
    End Property
End Class
Public Class ScaledDataFormat
    Inherits NumericDataFormat

    ' scaled data are displayed as (numerical-value * step + offset)/div
    Public a As Single
    Public b As Single
    Public c As Single

    Default Public Overrides Property Text(ByVal b() As Byte) As String
        Get
            ' "0.###" keeps up to three decimals and drops trailing zeros, so 10.25 shows as
            ' "10.25" and 3.14159 as "3.142".
            Return (String.Format("{0:0.###}", Number(b)))
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Public Overrides Property Value(ByVal b() As Byte) As Object
        Get
            Return (Number(b))
        End Get
        Set(ByVal Value As Object)
        End Set
    End Property

    Public Overrides Property Number(ByVal b() As Byte) As Single
        Get
            ' Me.b is needed because b here names the buffer parameter. For example, a = 0.5, b =
            ' -40 and c = 1 turn a raw 100 into 10; with c = 0 the Single division gives Infinity
            ' or NaN instead of throwing.
            Return (a * ToInt(b) + Me.b) / c
        End Get
        Set(ByVal Value As Single)
        End Set
    End Property

    Public Sub New(ByVal BitOffset As Integer, Optional ByVal numBits As Integer = 8, _
    Optional ByVal Endian As EndianMode = EndianMode.Little, Optional ByVal isSigned As Boolean = False)
        MyBase.New(BitOffset, numBits, Endian, isSigned)
        ' These defaults make Number equal the raw integer.
        Me.a = 1 : Me.b = 0 : Me.c = 1
    End Sub
End Class

Public Class EnumeratedDataFormat
    Inherits NumericDataFormat
    Private ToText As New Generic.Dictionary(Of Integer, String)
    Default Public Overrides Property Text(ByVal b() As Byte) As String
        Get
            Dim v As Integer = ToInt(b)
            If ToText.ContainsKey(v) Then
                Return (ToText(v))
            Else
                ' Values without a label show as hex between markers, so 26 gives "##1A ##".
                Return String.Format("##{0:X} ##", v)
            End If
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Public Overrides Property Value(ByVal b() As Byte) As Object
        Get
            Return (ToInt(b))
        End Get
        Set(ByVal Value As Object)
        End Set
    End Property

    Public Overrides Property Number(ByVal b() As Byte) As Single
        Get
            Return (CSng(ToInt(b)))
        End Get
        Set(ByVal Value As Single)
        End Set
    End Property

    Public Sub New(ByVal BitOffset As Integer, Optional ByVal numBits As Integer = 8, _
    Optional ByVal Endian As EndianMode = EndianMode.Little, Optional ByVal isSigned As Boolean = False)
        MyBase.New(BitOffset, numBits, Endian, isSigned)
    End Sub

    Public Sub Add(ByVal i As Integer, ByVal s As String)
        ' Dictionary.Add throws ArgumentException if the value already has a label.
        ToText.Add(i, s)
    End Sub
End Class
Public Class data
Inherits DDT2000BuilderLibXml.DataItemClass
Private value As Long
Private Text As String
''' <summary>
''' One flag per screen index; it stays Nothing until setScreen is called, so addToScreen,
''' RemoveToScreen and getScreenIndexState need that call first.
''' </summary>
Private Screen() As Boolean
Public listReqForData As ArrayList
Public Function getValue() As Integer
   Return (value)
End Function

Public Sub setValue(ByVal val As Integer)
   value = val
End Sub
Public Function nextValue(ByVal v As Integer)
    value = v
End Function

Public Function setText(ByVal val As String)
   Text = val
End Function

Public Function getText() As String
   Return (Text)
End Function

''' <summary>
''' Builds a big-endian image of value in (NumberBits + 7) \ 8 bytes. For example, 16 bits holding
''' &amp;H1A3 give "1A3", then "01A3", then bytes &amp;H01 and &amp;HA3. Only numeric, non-ASCII
''' items are filled; otherwise the array stays all zeros.
''' </summary>
Public Function getValueByByte() As Byte()
    Dim valueByByte() As Byte
    If (NumberBits Mod 8) = 0 Then
        ReDim valueByByte(NumberBits \ 8 - 1)
    Else
        ReDim valueByByte(NumberBits \ 8)
    End If
    Dim i As Short
    If Not Ascii And numerique Then
        Dim tmp() As Char = Hex(value).ToCharArray(0, Hex(value).Length())
        ' Hex characters are paired into bytes, so an odd-length string gets one leading zero.
        If ((tmp).Length Mod 2) <> 0 Then tmp = "0" & tmp
        Do While (tmp.Length < valueByByte.Length * 2)
            tmp = "00" & tmp
        Loop
        ' Pairs are taken from the front, so the most significant byte lands at index 0.
        For i = 0 To (tmp.Length() - 1) Step 2
            valueByByte(CInt(i / 2)) = stringToHex(tmp(i).ToString & tmp(i + 1).ToString)
        Next
    End If
    Return (valueByByte)
End Function

Public Sub addToScreen(ByVal numberScreen As Short)
    Screen(numberScreen) = True
End Sub
Public Sub RemoveToScreen(ByVal numberScreen As Short)
    Screen(numberScreen) = False
End Sub

Public Function getScreenIndexState(ByVal index As Short) As Boolean
    Return (Screen(index))
End Function
Public Function getScreen() As Boolean()
    Return (Screen)
End Function

Public Sub setScreen(ByVal Screen() As Boolean)
    ' Stores the caller's array itself, so later flag changes are seen through both references.
    Me.Screen = Screen
End Sub


Public Shared Function stringToHex(ByVal b As String) As Integer
    ' Parses hex digits, so "A3" gives 163; text that is not hex makes Integer.Parse throw
    ' FormatException.
    Return Integer.Parse(b, System.Globalization.NumberStyles.HexNumber)
End Function
End Class
Public Class DataMask
Public mask() As Byte
Private name As String
Public Sub New(ByVal name As String, Optional ByVal taille As Short = 1)
    Me.name = name
    ' The mask holds taille bytes, one by default.
    ReDim mask(taille - 1)
End Sub


Public Sub RedimMask(ByVal longueur As Short)
    ' ReDim without Preserve discards the old bytes, so the new mask starts all zeros.
    ReDim mask(longueur - 1)
End Sub

Public Function getName() As String
    Return (name)
End Function
End Class
Public Class DataChange
Inherits SimulateurLibrary.DataMask
Public value As Object
Public Sub New(ByVal Name As String, ByVal value As Object)
    ' The base constructor gives the change a one-byte mask.
    MyBase.New(Name)
    Me.value = value
End Sub
End Class

' Decodes fields out of a diagnostic byte buffer. DataFormat places a field by ByteOffset and
' BitCount and shows it as raw bytes, hex or filtered ASCII; Mask fills it with &HFF or clears it.
' AsciiDataFormat shows the bytes as plain characters. NumericDataFormat pulls out a bit field as
' an Integer through ToInt, with endianness and sign handling; ScaledDataFormat turns that into a
' linear number and EnumeratedDataFormat into a name. An instance keeps only its layout and reads
' the array passed to each call, so that array must cover the whole field. Every Set accessor
' except Mask is empty.
Option Explicit On

Imports System.Text


Public Class DataFormat
    Protected ByteOffset As Integer

    ''' <summary>
    ''' Width of the field in bits. The byte-level members round it up with (BitCount + 7) &gt;&gt;
    ''' 3, so 12 bits cover 2 bytes.
    ''' </summary>
    Protected BitCount As Integer
    Public Unit As String
    Default Public Overridable Property Value(ByVal b() As Byte) As Object
        Get
            Dim l As Integer = (BitCount + 7) >> 3
            Dim bytes(l - 1) As Byte
            ' Array.Copy throws when the field runs past the end of b.
            Array.Copy(b, ByteOffset, bytes, 0, l)
            Return bytes
        End Get
        Set(ByVal Value As Object)

        End Set
    End Property
    Public Overridable Property Text(ByVal b() As Byte) As String
        Get
            Dim l As Integer = (BitCount + 7) >> 3
            Dim sb As New StringBuilder(2 * l)
            sb.Length = 2 * l
            ' Each byte gives two hex characters, so the builder is sized to 2 * l before ToHex
            ' writes into it in place.
            Hexadecimal.ToHex(sb, 0, b, ByteOffset, l)
            Return sb.ToString
        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    Public Overridable Property Ascii(ByVal b() As Byte) As String
        Get
            Dim l As Integer = (BitCount + 7) >> 3
            Dim a As String
            For i As Integer = ByteOffset To ByteOffset + l - 1
                ' Control bytes and bytes above &H7F become "?" so the result stays printable.
                If b(i) < &H20 Or b(i) > &H7F Then
                    a &= "?"
                Else : a &= Chr(b(i))
                End If
            Next
            Return a
        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    Public Overridable WriteOnly Property Mask(ByVal b() As Byte) As Boolean
        Set(ByVal v As Boolean)
            Dim L As Integer = (BitCount + 7) >> 3
            If v Then
                For i As Integer = 0 To L - 1
                    b(ByteOffset + i) = &HFF
                Next
            Else : Array.Clear(b, ByteOffset, L)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Leaves BitCount at zero, because NumericDataFormat sets it from a bit offset.
    ''' </summary>
    Protected Sub New(ByVal Bo As Integer)
        ByteOffset = Bo
        Unit = ""
    End Sub
    Public Sub New(ByVal Bo As Integer, ByVal ByteCount As Integer)
        ByteOffset = Bo
        BitCount = ByteCount << 3
        Unit = ""
    End Sub
End Class

Public Class AsciiDataFormat
    Inherits DataFormat
    Default Public Overrides Property Value(ByVal b() As Byte) As Object
        Get
            Return Text(b)
        End Get
        Set(ByVal Value As Object)

        End Set
    End Property
    Public Overrides Property Text(ByVal b() As Byte) As String
        Get
            Dim l As Integer = (BitCount + 7) >> 3
            Dim Sb As New StringBuilder(l)
            Sb.Length = l
            For i As Integer = 0 To l - 1
                ' Unlike Ascii, every byte goes through Chr, control bytes included.
                Sb.Chars(i) = Chr(b(ByteOffset + i))
            Next
            Return Sb.ToString
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Sub New(ByVal Bo As Integer, ByVal ByteCount As Integer)
        MyBase.New(Bo, ByteCount)
    End Sub
End Class

Public Class NumericDataFormat
    Inherits DataFormat

    ''' <summary>
    ''' Bit position inside the first byte (0 to 7), once the constructor has moved whole bytes into
    ''' ByteOffset.
    ''' </summary>
    Private BitOffset As Integer
    Private Endian As EndianMode
    Private Signed As Boolean
    Private UMask As Integer

    Default Public Overrides Property Text(ByVal b() As Byte) As String
        Get
            Return ToInt(b).ToString
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Overrides Property Value(ByVal b() As Byte) As Object
        Get
            Return ToInt(b)
        End Get
        Set(ByVal Value As Object)

        End Set
    End Property
    Public Overridable Property Number(ByVal b() As Byte) As Single
        Get
            Return ToInt(b)
        End Get
        Set(ByVal Value As Single)

        End Set
    End Property
    Public Function ToInt(ByVal b() As Byte) As Integer
        Dim Shift As Integer
        Dim n As Integer
        Dim i As Integer
        Select Case Endian
            Case EndianMode.Big
                ' Big-endian reads the spanned bytes with the first one most significant, and
                ' BitOffset counts from the top of the first byte. Shift And 7 is then the count
                ' of unused low bits in the last byte: BitOffset 2 with BitCount 4 reads one byte,
                ' shifts right by 2 (-6 And 7) and keeps 4 bits.
                For i = 0 To (BitOffset + BitCount - 1) >> 3
                    n = (n << 8) + b(ByteOffset + i)
                Next
                Shift = -BitCount - BitOffset
            Case EndianMode.Little
                ' Little-endian reads from the last byte back to the first, so the first byte is
                ' least significant, and BitOffset low bits are dropped. BitOffset 4 with BitCount
                ' 8 reads b(1) * 256 + b(0) and shifts right by 4.
                For i = (BitOffset + BitCount - 1) >> 3 To 0 Step -1
                    n = (n << 8) + b(ByteOffset + i)
                Next
                Shift = BitOffset
        End Select
        n >>= (Shift And 7)
        ' Unsigned, Not UMask keeps the low BitCount bits. Signed, -UMask is the sign bit alone,
        ' and Or UMask sign-extends: 8 bits with raw &HF0 gives -16.
        If Signed AndAlso (n And -UMask) <> 0 Then Return n Or UMask Else Return n And Not UMask
    End Function

    Public Sub New(ByVal BitOffset As Integer, Optional ByVal bitcount As Integer = 8, Optional ByVal Endian As EndianMode = EndianMode.Little, Optional ByVal signed As Boolean = False)
        ' Splits an absolute bit offset: 13 gives ByteOffset 1 and BitOffset 5.
        MyBase.New(BitOffset >> 3)
        Me.BitOffset = BitOffset And 7
        Me.BitCount = bitcount
        Me.Endian = Endian
        Me.Signed = signed
        If signed Then
            ' &HFFFFFFFF is the Integer -1, so UMask holds every bit from the sign bit (signed) or
            ' from BitCount (unsigned) upward.
            UMask = &HFFFFFFFF << (bitcount - 1)
        Else : UMask = &HFFFFFFFF << bitcount
        End If

    End Sub

    Public Overrides WriteOnly Property Mask(ByVal b() As Byte) As Boolean
        Set(ByVal v As Boolean)
            ' L counts every byte the bits touch. True sets them all to &HFF. False clears only
            ' the bytes between the first and the last, so a field over 2 bytes or fewer is left
            ' as it is.
            Dim L As Integer = (BitOffset + BitCount + 7) >> 3
            If v Then
                For i As Integer = ByteOffset To ByteOffset + L - 1
                    b(i) = &HFF
                Next
            ElseIf L > 2 Then
                Array.Clear(b, ByteOffset + 1, L - 2)
            End If
        End Set
    End Property
End Class

Public Class ScaledDataFormat
    Inherits NumericDataFormat
    ''' <summary>
    ''' Number is (a * raw + b) / c; the defaults give the raw value.
    ''' </summary>
    Public a As Single = 1
    Public b As Single = 0
    Public c As Single = 1
    Default Public Overrides Property Text(ByVal b() As Byte) As String
        Get
            ' Up to three decimals with trailing zeros dropped, so 30.5 shows as "30.5".
            Return String.Format("{0:0.###}", Number(b))
        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    Public Overrides Property Value(ByVal b() As Byte) As Object
        Get
            Return Number(b)
        End Get
        Set(ByVal Value As Object)

        End Set
    End Property
    Public Overrides Property Number(ByVal b() As Byte) As Single
        Get
            ' Me.b is needed because the parameter b hides the field. With a = 1, b = -40 and c =
            ' 2, raw 100 gives 30.
            Return (a * ToInt(b) + Me.b) / c
        End Get
        Set(ByVal Value As Single)

        End Set
    End Property

    Public Sub New(ByVal BitOffset As Integer, Optional ByVal bitcount As Integer = 8, Optional ByVal Endian As EndianMode = EndianMode.Little, Optional ByVal signed As Boolean = False)
        MyBase.New(BitOffset, bitcount, Endian, signed)
    End Sub
End Class

Public Class EnumeratedDataFormat
    Inherits NumericDataFormat

    Private ToText As New Hashtable
    Default Public Overrides Property Text(ByVal b() As Byte) As String
        Get
            Dim n As Integer = ToInt(b)
            ' Keys are Integers, matching ToInt. An unknown value shows in hex between markers, so
            ' 26 gives "##1A ##".
            If ToText.ContainsKey(n) Then
                Return CStr(ToText(n))
            Else : Return String.Format("##{0:X} ##", n)
            End If
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Overrides Property Value(ByVal b() As Byte) As Object
        Get
            Return ToInt(b)
        End Get
        Set(ByVal Value As Object)

        End Set
    End Property

    Public Overrides Property Number(ByVal b() As Byte) As Single
        Get
            Return ToInt(b)
        End Get
        Set(ByVal Value As Single)

        End Set
    End Property

    Public Sub New(ByVal BitOffset As Integer, Optional ByVal bitcount As Integer = 8, Optional ByVal Endian As EndianMode = EndianMode.Little, Optional ByVal signed As Boolean = False)
        MyBase.New(BitOffset, bitcount, Endian, signed)
    End Sub
    Public Sub Add(ByVal i As Integer, ByVal s As String)
        ' Hashtable.Add throws when the value is already mapped.
        ToText.Add(i, s)
    End Sub
End Class

' BufferDescription keeps, by data name, the DataFormat that says where each data lies in an
' answer buffer and how to read it. NewDataFormat builds that format from an XPath navigator on a
' data item, climbing to the sibling Datas list for the data's definition. NewDataFormatTest
' builds the same format from an already parsed DataPositionItem. Bits data become scaled or
' enumerated formats placed by a bit position, and Bytes data become ASCII or raw formats placed
' by a byte offset. Setting Mask passes one flag to every stored format for a given buffer.
Option Strict Off
Option Explicit On 

Imports System.Xml.XPath
Imports DDT2000BuilderLibXml

Public Class BufferDescription
    ''' <summary>
    ''' Keyed by data name; Hashtable.Add throws on a name already present, so each data can be
    ''' added only once.
    ''' </summary>
    Private dfs As New Hashtable
    Public Sub Add(ByVal DataName As String, ByVal df As DataFormat)
        dfs.Add(DataName, df)
    End Sub

    Public Sub Add(ByVal DataName As String, ByVal d As XPathNavigator)
        dfs.Add(DataName, NewDataFormat(d, DataName))
    End Sub

    Public ReadOnly Property count() As Integer
        Get
            Return (dfs.Count)
        End Get
    End Property

    Public ReadOnly Property Keys() As IEnumerable
        Get
            Return (dfs.Keys)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Name As String) As DataFormat
        Get
            ' An unknown name finds nothing in the Hashtable, so this returns Nothing rather than
            ' throwing.
            Return (CType(dfs(Name), DataFormat))
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Shared Function NewDataFormat(ByVal d As XPathNavigator, ByVal DataName As String) As DataFormat
        ' FirstByte counts from 1, so FirstByte 3 gives offset 2.
        Dim ByteOffset As Integer = CInt(d.GetAttribute("FirstByte", "")) - 1
        Dim ByteCount As Integer
        Dim StrEndian As String = d.GetAttribute("Endian", "")
        ' Without its own Endian, the item takes the one three levels up; if that is also missing
        ' the result is "", which later selects Little.
        If (Len(StrEndian) = 0) Then StrEndian = CStr(d.Evaluate("string(../../../@Endian)"))

        Dim DataList As XPathNodeIterator
        ' InStr gives a position, which Option Strict Off treats as True when nonzero: a name
        ' holding an apostrophe is quoted with double quotes so the XPath literal stays whole.
        If InStr(DataName, "'") Then
            DataList = d.Select("../../../../*[local-name()='Datas']/*[local-name()='Data' and @Name=" + Chr(34) + DataName + Chr(34) + "]")
        Else
            DataList = d.Select("../../../../*[local-name()='Datas']/*[local-name()='Data' and @Name='" + DataName + "']")
        End If
        DataList.MoveNext()
        Dim Data As XPathNavigator = DataList.Current
        Dim DataboolList As XPathNodeIterator = Data.Select("*[local-name()='Bits']")
        ' A Bits child makes the data numeric and bit-addressed; otherwise control falls through
        ' to the Bytes branch below.
        If DataboolList.MoveNext() Then
            Dim BOString As String = d.GetAttribute("BitOffset", "")
            Dim BitOffset As Integer
            If BOString.Length = 0 Then
                BitOffset = 0
            Else
                BitOffset = CInt(BOString)
            End If

            Dim Endian As EndianMode = EndianMode.Little
            If StrComp(StrEndian, "Big") = 0 Then Endian = EndianMode.Big
            Dim bits As XPathNavigator = DataboolList.Current
            Dim count As String = bits.GetAttribute("count", "")
            Dim Signed As Boolean = (StrComp(bits.GetAttribute("signed", ""), "1") = 0)
            If count.Length = 0 Then
                ' In this branch ByteCount holds a number of bits, 8 when count is absent.
                ByteCount = 8
            Else
                ByteCount = CInt(count)
            End If
            ' Scaled data
            Dim ScaledList As XPathNodeIterator = bits.Select("*[local-name()='Scaled']")
            If ScaledList.MoveNext() Then
                Dim ScaledInfo As XPathNavigator = ScaledList.Current
                ' The start is a bit position: FirstByte 3 with BitOffset 4 gives 8 * 2 + 4 = 20.
                Dim ds As New ScaledDataFormat(8 * ByteOffset + BitOffset, ByteCount, Endian, Signed)
                ds.Unit = ScaledInfo.GetAttribute("Unit", "")
                Dim t As String = ScaledInfo.GetAttribute("Step", "")
                ' Step, Offset and DivideBy are copied into a, b and c only when present, so
                ' absent ones keep the format's own defaults.
                If Len(t) > 0 Then ds.a = CType(Val(t), Single)
                t = ScaledInfo.GetAttribute("Offset", "")
                If Len(t) > 0 Then ds.b = CType(Val(t), Single)
                t = ScaledInfo.GetAttribute("DivideBy", "")
                If Len(t) > 0 Then ds.c = CType(Val(t), Single)
                Return (ds)
            End If
            ' Enumerated data
            Dim ListList As XPathNodeIterator = bits.Select("*[local-name()='List']")
            ' A Bits element without Scaled is read as a list of values.
            ListList.MoveNext()
            Dim ListInfo As XPathNavigator = ListList.Current
            Dim ds1 As New EnumeratedDataFormat(8 * ByteOffset + BitOffset, ByteCount, Endian, Signed)
            Dim ItemList As XPathNodeIterator = ListInfo.Select("*[local-name()='Item']")
            Do While ItemList.MoveNext()
                ' Each Item maps its numeric Value to its Text.
                ds1.Add(CInt(ItemList.Current.GetAttribute("Value", "")), ItemList.Current.GetAttribute("Text", ""))
            Loop
            Return (ds1)
        End If
        ' just ascii data or raw bytes
        Dim BytesList As XPathNodeIterator = Data.Select("*[local-name()='Bytes']")
        BytesList.MoveNext()
        Dim Bycount As XPathNavigator = BytesList.Current
        Dim countB As String = Bycount.GetAttribute("count", "")
        If countB.Length = 0 Then
            ' Without count a Bytes data is one byte long, placed by byte offset rather than by
            ' bit position.
            ByteCount = 1
        Else
            ByteCount = CInt(countB)
        End If
        If StrComp(Bycount.GetAttribute("ascii", ""), "1") = 0 Then
            Return (New AsciiDataFormat(ByteOffset, ByteCount))
        Else
            Return (New DataFormat(ByteOffset, ByteCount))
        End If
    End Function
    Public Shared Function NewDataFormatTest(ByVal d As DataPositionItem, ByVal DataName As String) As DataFormat
        Dim ByteCount As Integer
        ' StartOctet also counts from 1, as FirstByte does in NewDataFormat.
        Dim ByteOffset As Integer = d.StartOctet - 1
        Dim StrEndian As String
        ' The flag goes through the same "Big" or "Little" text as NewDataFormat, so both
        ' functions choose the endianness the same way.
        If d.LittleEndian Then
            StrEndian = "Little"
        Else
            StrEndian = "Big"
        End If
        If d.data.numerique Then
            Dim BitOffset As Integer
            BitOffset = d.StartBit
            Dim Endian As EndianMode = EndianMode.Little
            If StrComp(StrEndian, "Big") = 0 Then Endian = EndianMode.Big
            Dim Signed As Boolean = d.data.Signe
            ' NumberBits is the bit length, as the Bits count is above.
            ByteCount = d.data.NumberBits
            ' Scaled data
            If Not d.data.liste Then
                Dim ds As New ScaledDataFormat(8 * ByteOffset + BitOffset, ByteCount, Endian, Signed)
                ds.Unit = d.data.Unite
                ds.a = d.data.CoeffA
                ds.b = d.data.CoeffB
                ds.c = d.data.CoeffC
                Return ds
            End If
            ' Enumerated data
            Dim ds1 As New EnumeratedDataFormat(8 * ByteOffset + BitOffset, ByteCount, Endian, Signed)
            For Each itemDatalist As DataListeItem In d.data.DataListes
                ds1.Add(itemDatalist.Valeur, itemDatalist.libelle)
            Next
            Return (ds1)

        End If
        ' just ascii data or raw bytes
        ByteCount = d.data.NumberBits
        If (d.data.Ascii) Then
            Return (New AsciiDataFormat(ByteOffset, ByteCount))
        Else
            Return (New DataFormat(ByteOffset, ByteCount))
        End If
    End Function

    Public WriteOnly Property Mask(ByVal b() As Byte) As Boolean
        Set(ByVal Value As Boolean)
            ' Every stored format receives the same flag for the buffer b, in the Hashtable's own
            ' order.
            Dim i As IDictionaryEnumerator = dfs.GetEnumerator()
            While i.MoveNext()
                Dim d As DataFormat = CType(i.Value, DataFormat)
                d.Mask(b) = Value
            End While
        End Set
    End Property

End Class
''' <summary>
''' Little is 0, so it is the default value of the type.
''' </summary>
Public Enum EndianMode
    Little = 0
    Big = 1
End Enum

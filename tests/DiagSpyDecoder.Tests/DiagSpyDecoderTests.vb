''' <summary>
''' Exercises the trace decoder's parts on small inputs built in memory or in temporary files. A
''' trace XML becomes per-id statistics and an event list. CAN frames pass through the segmentation
''' handler, which returns joined messages and its own flow-control frames. Addressing lists,
''' bit-field formats, reply layouts and message sets are read from XPath nodes. Form1 is driven
''' through reflection and its list views.
''' </summary>
Public Class DiagSpyTraceTests
    <Fact>
    Public Sub TraceGivesTimesIdsKBytesAndBreaks()
        ' Seven records: three CAN frames, one bare break, one break with data and two K bytes;
        ' the frames and the bare break become events 0 to 3, the break with data is dropped, and
        ' the K bytes at 70 and 71 ms become events 4 and 5.
        Dim xml = "<?CANBaudRate 500000?><?timings 1,5?><s>" &
            "<r i='2016'><t>10</t><d>0221800000000000</d></r><r i='2024'><t>15</t><d>0361800400000000</d></r>" &
            "<r i='2016'><t>40</t><d>02</d></r><k><t>50</t><bk/></k><k><t>60</t><bk/><d>00</d></k>" &
            "<k><t>70</t><d>8A</d></k><k><t>71</t><d>f1</d></k></s>"
        Dim tr As New DiagSpyTrace(New MemoryStream(Text.Encoding.UTF8.GetBytes(xml)))
        Assert.Equal(500000, tr.CANBaudRate)
        ' timings is in milliseconds, with a comma as decimal separator: 1.5 ms past a whole second.
        Assert.Equal(15000, tr.StartTime.Ticks Mod TimeSpan.TicksPerSecond)
        Assert.Equal(2, tr.Ids.Count)
        ' Id 2016 is seen at 10 and 40 ms, so its count is 2, and its first and last times are
        ' those offsets from StartTime.
        Assert.Equal(2, tr.Ids.Item(2016).Count)
        Assert.Equal(10, (tr.Ids.Item(2016).FirstTime - tr.StartTime).TotalMilliseconds)
        Assert.Equal(40, (tr.Ids.Item(2016).LastTime - tr.StartTime).TotalMilliseconds)
        ' Event 2 is the third CAN record, the one-byte frame 02 at 40 ms, so data holds only the
        ' bytes given.
        Assert.Equal(New Byte() {2}, CType(tr.Events(2), CANFRame).data)
        ' A break carrying data adds no event; K statistics count bytes only.
        Assert.Equal(6, tr.Events.Count)
        Assert.IsType(Of KBreak)(tr.Events(3))
        Assert.Equal(&HF1, CType(tr.Events(5), KByte).b)
        ' Kstats counts the bytes 8A and F1 and starts at the first of them, 70 ms; the breaks at
        ' 50 and 60 ms are not counted.
        Assert.Equal(2, tr.Kstats.Count)
        Assert.Equal(70, (tr.Kstats.FirstTime - tr.StartTime).TotalMilliseconds)
    End Sub
End Class

Public Class SegmentationTests
    Private ReadOnly h As New DiagnosticOnCANSegmentationHandler
    Private ReadOnly got As New List(Of String)
    Private ReadOnly sent As New List(Of String)

    Public Sub New()
        h.RId = &H7E0
        ' Joined payloads and outgoing frames are kept as hex strings so whole sequences can be
        ' compared.
        h.DiagHandler = Sub(b) got.Add(Hexadecimal.ToHex(b))
        h.CANHandler = Sub(i, n, d) sent.Add(Hex(i) & ":" & Hexadecimal.ToHex(d))
    End Sub

    Private Sub Frames(ParamArray ByVal hex() As String)
        For Each d In hex
            h.Handler(New CANFRame(Date.Now, &H7E8, d))
        Next
    End Sub

    <Fact>
    Public Sub SingleFrameIsDeliveredAtOnce()
        ' First nibble 0 is a single frame of length 3, so 61 80 04 is delivered at once and
        ' nothing is sent.
        Frames("0361800400000000")
        Assert.Equal({"618004"}, got)
        Assert.Empty(sent)
    End Sub

    <Fact>
    Public Sub FirstAndConsecutiveFramesAreJoinedWithAFlowControlEach()
        ' 10 14 opens a 20-byte message carrying 6 bytes; frames 21 and 22 add 7 each, 6+7+7 = 20,
        ' so the payload comes out whole after the third frame.
        Frames("1014010203040506", "2107080910111213", "2214151617181920")
        Assert.Equal({"0102030405060708091011121314151617181920"}, got)
        ' A flow control with block size 1 follows the first frame and the first consecutive
        ' frame; after the last one the message is complete and none is sent.
        Assert.Equal({"7E0:3001000000000000", "7E0:3001000000000000"}, sent)
    End Sub

    <Fact>
    Public Sub FlowControlFrameAbandonsTheMessage()
        ' A frame with first nibble 3 arriving mid-message drops the part already held, so 21 and
        ' 22 complete nothing.
        Frames("1014010203040506", "3000000000000000", "2107080910111213", "2214151617181920")
        Assert.Empty(got)
    End Sub
End Class

Public Class DiagOnCANAddressingTests
    ''' <summary>Runs f while a background thread closes the message boxes it shows (tests run under Xvfb).</summary>
    Private Shared Function ClosingMessageBoxes(Of T)(ByVal f As Func(Of T)) As T
        ' done is set in Finally, so the closer stops even when f throws.
        Dim done As Boolean
        Dim closer As New Threading.Thread(Sub()
                                               While Not done
                                                   Threading.Thread.Sleep(50)
                                                   Try
                                                       For Each frm As Form In Application.OpenForms
                                                           ' BeginInvoke runs Close on each form's own thread;
                                                           ' the empty Catch swallows errors such as the form
                                                           ' collection changing during enumeration.
                                                           frm.BeginInvoke(New MethodInvoker(AddressOf frm.Close))
                                                       Next
                                                   Catch
                                                   End Try
                                               End While
                                           End Sub)
        closer.IsBackground = True
        closer.Start()
        Try
            Return f()
        Finally
            done = True
        End Try
    End Function

    <Fact>
    Public Sub RepeatedIdKeepsTheFirstFunction()
        Dim doc As New XPathDocument(New StringReader("<Functions xmlns='DiagnosticAddressingSchema.xml'>" &
            "<Function Name='INJ' Address='122'><XId>2016</XId><RId>2024</RId></Function>" &
            "<Function Name='BVA' Address='110'><XId>2016</XId><RId>2025</RId></Function></Functions>"))
        Dim a = ClosingMessageBoxes(Function() New DiagOnCANAddressing(doc.CreateNavigator.Select("/*/*")))
        ' Both functions use XId 2016; that id returns INJ, the first one read, as a request,
        ' while 2025 is BVA's RId and so a reply.
        Assert.Equal("INJ", a.Item(2016).FunctionName)
        Assert.True(a.Item(2016).IsRequest)
        Assert.Equal("BVA", a.Item(2025).FunctionName)
        Assert.False(a.Item(2025).IsRequest)
        Assert.Equal(110, a.Item("BVA").Address)
        Assert.Equal(2016, a.Item("BVA").XId)
    End Sub
End Class

Public Class DataFormatTests
    Private ReadOnly b As Byte() = {&HAB, &HCD, &HF0, &H34, &H12, &H64, &H1A}

    <Fact>
    Public Sub BigEndianStartsAtTheFirstByteAndItsHighBit()
        ' Big-endian, bit 0 is the high bit of AB: 12 bits take AB and the C of CD, giving ABC,
        ' and one bit gives the leading 1 of A.
        Assert.Equal(&HABC, New NumericDataFormat(0, 12, EndianMode.Big).ToInt(b))
        Assert.Equal(1, New NumericDataFormat(0, 1, EndianMode.Big).ToInt(b))
    End Sub

    <Fact>
    Public Sub LittleEndianStartsAtTheLastByteAndTheLowBit()
        ' At bit 24, byte 3 (34) gives the low 8 bits and byte 4 (12) the high ones, so 1234; 4
        ' bits at 0 are the low nibble B of AB.
        Assert.Equal(&H1234, New NumericDataFormat(24, 16).ToInt(b))
        Assert.Equal(&HB, New NumericDataFormat(0, 4).ToInt(b))
    End Sub

    <Fact>
    Public Sub FieldAcrossAByteBoundaryReadsBothBytes()
        Assert.Equal(&HBC, New NumericDataFormat(4, 8, EndianMode.Big).ToInt(b))
        ' Little-endian, bits 4 to 11 take A from AB as the low nibble and D from CD as the high
        ' one, giving DA.
        Assert.Equal(&HDA, New NumericDataFormat(4, 8).ToInt(b))
    End Sub

    <Fact>
    Public Sub SignedValueIsSignExtended()
        ' Byte 2 is F0: signed it reads -16, unsigned 240.
        Assert.Equal(-16, New NumericDataFormat(16, 8, EndianMode.Little, True).ToInt(b))
        Assert.Equal(240, New NumericDataFormat(16, 8).ToInt(b))
    End Sub

    <Fact>
    Public Sub ScaledValueAppliesStepOffsetAndDivisor()
        ' Byte 5 is 64, i.e. 100: (100*2 - 40) / 4 = 40.
        Dim s As New ScaledDataFormat(40) With {.a = 2, .b = -40, .c = 4}
        Assert.Equal(40.0F, s.Number(b))
        Assert.Equal("40", s.Text(b))
    End Sub

    <Fact>
    Public Sub EnumeratedValueShowsItsTextOrItsHexWhenUnknown()
        Dim e As New EnumeratedDataFormat(40)
        e.Add(100, "Hundred")
        Assert.Equal("Hundred", e.Text(b))
        Assert.Equal("##1A ##", New EnumeratedDataFormat(48).Text(b))
    End Sub
End Class

Public Class BufferDescriptionTests
    <Fact>
    Public Sub DescriptionFileGivesTheReplyLayout()
        Dim file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        IO.File.WriteAllText(file, "<xml><Target xmlns='http://www-diag.jalberex.com/2002/ECU' Name='E'>" &
            "<Requests Endian='Big'><Request Name='R'><Sent><SentBytes>2101</SentBytes></Sent><Received MinBytes='9'>" &
            "<DataItem Name='Temp' FirstByte='3'/><DataItem Name='Speed' FirstByte='4' Endian='Little'/>" &
            "<DataItem Name='Fan' FirstByte='6' BitOffset='1'/><DataItem Name='Code' FirstByte='6'/>" &
            "<DataItem Name='Supplier' FirstByte='7'/></Received></Request></Requests><Datas>" &
            "<Data Name='Temp'><Bits count='8' signed='1'><Scaled Offset='-40' Unit='C'/></Bits></Data>" &
            "<Data Name='Speed'><Bits count='16'><Scaled DivideBy='4'/></Bits></Data>" &
            "<Data Name='Fan'><Bits count='2'><List><Item Value='1' Text='Low'/></List></Bits></Data>" &
            "<Data Name='Code'><Bytes count='1'/></Data><Data Name='Supplier'><Bytes count='3' ascii='1'/></Data>" &
            "</Datas></Target></xml>")
        ' local-name() matches DataItem whatever its namespace; the document is in memory before
        ' the file is deleted.
        Dim it = New XPathDocument(file).CreateNavigator.Select("//*[local-name()='DataItem']")
        IO.File.Delete(file)
        Dim bd As New BufferDescription
        While it.MoveNext
            bd.Add(it.Current.GetAttribute("Name", ""), it.Current)
        End While
        ' FirstByte counts from 1: Temp is F0, -16 plus offset -40 = -56; Speed reads B8 0B
        ' little-endian, 3000 / 4 = 750; Fan is bits 1 and 2 from the high bit of A0, 01, listed
        ' as Low.
        Dim r = Hexadecimal.FromHex("6101F0B80BA0414243")
        Assert.Equal("-56", bd("Temp").Text(r))
        Assert.Equal("C", bd("Temp").Unit)
        Assert.Equal("750", bd("Speed").Text(r))
        Assert.Equal("Low", bd("Fan").Text(r))
        Assert.Equal("A0", bd("Code").Text(r))
        Assert.Equal("ABC", bd("Supplier").Text(r))
    End Sub
End Class

Public Class CANMessageSetTests
    <Fact>
    Public Sub RequestLongerThanACanIdDoesNotStopTheSet()
        ' Wheel's SentBytes 3B0 becomes CAN id 3B0; Command's eight bytes do not fit an id, yet
        ' Wheel is still found.
        Dim nav = New XPathDocument(New StringReader("<Target Name='BODY'><Requests>" &
            "<Request Name='Wheel'><Sent><SentBytes>3B0</SentBytes></Sent></Request>" &
            "<Request Name='Command'><Sent><SentBytes>2E01020304050607</SentBytes></Sent></Request></Requests></Target>")).CreateNavigator
        nav.MoveToFirstChild()
        Dim s As New CANMessageSet(nav)
        Assert.Equal("BODY", s.Name)
        Assert.Equal("Wheel", s.Item(&H3B0).GetAttribute("Name", ""))
    End Sub
End Class

''' <summary>
''' Form1 on a plain CAN id whose message set is picked in the database, driven through its lists.
''' The trace goes in as the open dialog would put it, since that dialog waits for a user.
''' </summary>
Public Class Form1Tests
    <Fact>
    Public Sub SelectAllKeepsTheMessageDecoderOfAPlainCanId()
        Dim file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        IO.File.WriteAllText(file, "<xml><Target xmlns='http://www-diag.jalberex.com/2002/ECU' Name='BODY'><Requests Endian='Big'>" &
            "<Request Name='Wheel'><Sent><SentBytes>3B0</SentBytes></Sent><Received><DataItem Name='Speed' FirstByte='1'/></Received></Request>" &
            "</Requests><Datas><Data Name='Speed'><Bits count='8'><Scaled/></Bits></Data></Datas></Target></xml>")
        Dim trace = "<?CANBaudRate 500000?><s><r i='944'><t>5</t><d>0123</d></r><r i='944'><t>12</t><d>4567</d></r></s>"
        Dim priv = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Using f As New Form1
            f.Show()
            Application.DoEvents()
            GetType(Form1).GetField("tr", priv).SetValue(f, New DiagSpyTrace(New MemoryStream(Text.Encoding.UTF8.GetBytes(trace))))
            Dim ids = CType(f.Controls.Find("ListView1", True)(0), ListView)
            ' The row follows ListView1's columns: id 944 in decimal, 03B0 in hex, first and last
            ' times in seconds, then the count.
            ids.Items.Add(New ListViewItem({"944", "03B0", "0.005", "0.012", "2", "", "", ""}))
            ' The selector's handler is invoked directly with the temp file as the database, so
            ' BODY's layout applies to id 3B0.
            GetType(Form1).GetMethod("D2kDatabaseSelector1_EcuSelected", priv).Invoke(f, {"BODY", New Uri(file), 0L, "Body"})
            IO.File.Delete(file)
            ids.Items(0).Selected = True
            Dim raw = CType(f.Controls.Find("ListViewRaw", True)(0), ListView)
            Dim decode = CType(f.Controls.Find("ListViewDecode", True)(0), ListView)
            Assert.Equal(2, raw.Items.Count)
            ' Ctrl+A through the protected OnKeyUp selects both raw rows.
            GetType(Control).GetMethod("OnKeyUp", priv).Invoke(raw, {New KeyEventArgs(Keys.Control Or Keys.A)})
            Assert.Equal(2, raw.SelectedItems.Count)
            raw.Items(0).Selected = False
            ' With only the 12 ms frame selected, Speed's first byte 45 decodes as 69.
            Assert.Equal("69", decode.Items(0).SubItems(1).Text)
        End Using
    End Sub
End Class

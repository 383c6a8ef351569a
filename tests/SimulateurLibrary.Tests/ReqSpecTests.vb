''' <summary>
''' ReqSpec_module with its DTC_Control and ShowReply, driven through their controls as the user
''' drives them, on a description file written to a temp folder.
''' </summary>
Public Class ReqSpecTests
    Implements IDisposable
    Private Const Ecu As String = "<xml><Target xmlns='http://www-diag.jalberex.com/2002/ECU' Name='RS'><Requests Endian='Big'>" &
        "<Request Name='Ident'><Sent><SentBytes>2180</SentBytes></Sent><Received MinBytes='4'><ReplyBytes>6180</ReplyBytes><DataItem Name='Speed' FirstByte='3'/></Received></Request>" &
        "<Request Name='DTC'><Sent><SentBytes>17FF00</SentBytes></Sent><Received MinBytes='2'><DataItem Name='FirstDTC' FirstByte='3'/>" &
        "<DataItem Name='TestFailed' FirstByte='5' BitOffset='7'/><DataItem Name='Confirmed' FirstByte='5' BitOffset='4'/><DataItem Name='Raw' FirstByte='5'/></Received></Request>" &
        "</Requests><Datas><Data Name='Speed'><Bits count='16'/></Data><Data Name='FirstDTC'><Bits count='16'/></Data>" &
        "<Data Name='TestFailed'><Bits count='1'><List><Item Value='0' Text='No'/><Item Value='1' Text='Yes'/></List></Bits></Data>" &
        "<Data Name='Confirmed'><Bits count='1'/></Data><Data Name='Raw'><Bytes count='1'/></Data></Datas></Target></xml>"
    ''' <summary>
    ''' Each instance gets a fresh random folder, and xUnit builds a new instance for every test, so
    ''' no test sees another test's file or records.
    ''' </summary>
    Private ReadOnly dir As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    Private ReadOnly f As Fonction
    Private ReadOnly m As New ReqSpec_module
    Private ReadOnly frm As New Form

    Public Sub New()
        IO.Directory.CreateDirectory(dir)
        IO.File.WriteAllText(IO.Path.Combine(dir, "ecu.xml"), Ecu)
        ' The description file is written before Fonction is built from its path.
        f = New Fonction(IO.Path.Combine(dir, "ecu.xml"), &H7E0, &H7E8)
        m.Dock = DockStyle.Fill
        frm.Controls.Add(m)
        frm.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing the form also disposes the module it contains.
        frm.Dispose()
        IO.Directory.Delete(dir, True)
    End Sub

    Private Function C(ByVal name As String) As Control
        ' Find searches nested controls too, and indexing the empty array it returns for an
        ' unknown name fails the test at once.
        Return m.Controls.Find(name, True)(0)
    End Function

    ' Raises Click as a mouse click does.
    Private Sub Click(ByVal name As String)
        ' OnClick is invoked through reflection because it is protected, and because ListView has
        ' no PerformClick.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(C(name), {EventArgs.Empty})
    End Sub

    Private Function Rows() As String()
        ' Row texts come back in display order, and the expected answers below are built from that
        ' order.
        Return CType(C("ListView1"), ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
    End Function

    Private Sub SelectRow(ByVal list As String, ByVal text As String)
        CType(C(list), ListView).Items.Cast(Of ListViewItem).First(Function(i) i.Text = text).Selected = True
    End Sub

    <Fact>
    Public Sub DtcAnswerIsBuiltFromTheRecordsInTheirOrder()
        Dim r As Requete = f.Requetes.findRequestByName("DTC")
        m.InitModule(r, f)
        ' Each record copies the ECU's values when it is added, and keeps them.
        f.donnees.findDataByName("FirstDTC").setValue(&H1234)
        f.donnees.findDataByName("Confirmed").setValue(1)
        Click("ButtonAdd")
        f.donnees.findDataByName("FirstDTC").setValue(&HABCD)
        f.donnees.findDataByName("Confirmed").setValue(0)
        Click("ButtonAdd")
        Dim status As New Dictionary(Of String, String) From {{"1234", "08"}, {"ABCD", "00"}}
        ' The answer is 57, then the record count, then each code followed by its status byte in
        ' row order, for example 5702 1234 08 ABCD 00; as a Func it is rebuilt from the rows on
        ' every call.
        Dim expected As Func(Of String) = Function() "5702" & String.Join("", Rows.Select(Function(x) x & status(x)))
        ' Only the set of rows is checked here, so the display order is left to the code under
        ' test.
        Assert.Equal(New String() {"1234", "ABCD"}, Rows.OrderBy(Function(x) x))
        Assert.Equal(expected(), Fonction.byteToString(r.getFixedAnswer(Nothing)))
        ' TestFailed of ABCD set to Yes in the DataModification list.
        SelectRow("ListView1", "ABCD")
        SelectRow("ListView2", "TestFailed")
        ' The second list entry sets TestFailed to 1, and because TestFailed is BitOffset 7 of
        ' byte 5, ABCD's status becomes 01.
        CType(C("ListView5"), ListView).Items(1).Selected = True
        Click("ListView5")
        status("ABCD") = "01"
        Assert.Equal(expected(), Fonction.byteToString(r.getFixedAnswer(Nothing)))
        Dim before As String() = Rows()
        ' Moving the second row up swaps two rows, so the order reverses and expected() follows
        ' it.
        SelectRow("ListView1", before(1))
        Click("ButtonUp")
        Assert.Equal(before.Reverse, Rows)
        Assert.Equal(expected(), Fonction.byteToString(r.getFixedAnswer(Nothing)))
        ' The moved row is still selected, so removing it leaves before(0) alone and the count
        ' drops to 01.
        Click("ButtonRemove")
        Assert.Equal("5701" & before(0) & status(before(0)), Fonction.byteToString(r.getFixedAnswer(Nothing)))
    End Sub

    <Fact>
    Public Sub RemovingADtcKeepsTheOthersInTheirOrder()
        Dim r As Requete = f.Requetes.findRequestByName("DTC")
        m.InitModule(r, f)
        For Each v As Integer In {&H1111, &H2222, &H3333}
            f.donnees.findDataByName("FirstDTC").setValue(v)
            Click("ButtonAdd")
        Next
        Dim before As String() = Rows()
        SelectRow("ListView1", before(1))
        Click("ButtonRemove")
        Assert.Equal(New String() {before(0), before(2)}, Rows)
        ' No status data was set on this fresh Fonction, so each remaining code is followed by 00.
        Assert.Equal("5702" & before(0) & "00" & before(2) & "00", Fonction.byteToString(r.getFixedAnswer(Nothing)))
    End Sub

    <Fact>
    Public Sub ListClickWithNothingSelectedKeepsTheValue()
        m.InitModule(f.Requetes.findRequestByName("DTC"), f)
        Click("ButtonAdd")
        ' A record added without setting FirstDTC shows as 0000.
        SelectRow("ListView1", "0000")
        SelectRow("ListView2", "TestFailed")
        Dim list As ListView = CType(C("ListView5"), ListView)
        list.Items(1).Selected = True
        Click("ListView5")
        ' A click with nothing selected must leave the earlier Yes (1) in place.
        list.Items(1).Selected = False
        Click("ListView5")
        ' Each row's Tag holds that record's own datas.
        Assert.Equal(1, CType(CType(C("ListView1"), ListView).Items(0).Tag, datas).findDataByName("TestFailed").getValue)
    End Sub

    <Fact>
    Public Sub StatusChangeStoresASharedRawDataAsTwoHexDigits()
        Dim conf As New DTCClass(f.Requetes.findRequestByName("DTC"))
        Dim record As New datas
        record.add(CType(f.donnees.findDataByName("Raw").clone(), data))
        Dim failed As data = f.donnees.findDataByName("TestFailed")
        failed.setValue(1)
        ' The arguments 5, 1 and 7 match TestFailed's byte, width and offset; Raw covers all of
        ' byte 5, so it reads 01.
        conf.udpateDtcDataPosition("TestFailed", failed, 5, 1, 7, record)
        Assert.Equal("01", record.findDataByName("Raw").getText)
        ' Without a record the same change stores nothing.
        conf.udpateDtcDataPosition("TestFailed", failed, 5, 1, 7, Nothing)
    End Sub

    <Fact>
    Public Sub AddedAnswersAreSentInTurnAndShown()
        Dim r As Requete = f.Requetes.findRequestByName("Ident")
        m.InitModule(r, f)
        ' Speed is still 0 here, so the first added answer is 61800000.
        Click("Button4")
        f.dataChanged("Speed", &H1234, "-*@NOT@*-", False)
        Click("Button4")
        Click("RadioButtonListAnswer")
        Click("ShowReplyButton")
        ' The mark > shows the next answer to send, and the other answers are indented.
        Assert.Equal(New String() {"> 61800000", "   61801234"}, CType(C("ListBox1"), ListBox).Items.Cast(Of String))
        ' Each request returns the next answer in turn and wraps back to the first after the last,
        ' giving the 04 length, four answer bytes and 000000 padding to eight bytes.
        For Each sent As String In {"0461800000", "0461801234", "0461800000"}
            Assert.Contains("<d>" & sent & "000000</d>", f.getReponse("0221800000000000", Nothing, False).xml)
        Next
        Click("ShowReplyButton")
        ' After three sends the second answer is next.
        Assert.Equal("> 61801234", CType(C("ListBox1"), ListBox).Items(1))
        Click("RadioButtonNoAnswer")
        ' With no answer selected, nextAnswer returns the single byte FF.
        Assert.Equal(New Byte() {&HFF}, r.nextAnswer(r.requete))
    End Sub
End Class

''' <summary>
''' Fonction and Requete as the simulator joins them: a description file written to a temp folder,
''' tester CAN frames in, the scripts for the board out.
''' </summary>
Public Class FonctionTests
    ''' <summary>
    ''' FirstByte counts from 1, and data items take the big-endian order of Requests unless they
    ''' say Little.
    ''' </summary>
    Private Const Ecu As String = "<xml><Target xmlns='http://www-diag.jalberex.com/2002/ECU' Name='TEST'><Requests Endian='Big'>" &
        "<Request Name='Extended'><Sent><SentBytes>10C0</SentBytes></Sent><Received MinBytes='2'/></Request>" &
        "<Request Name='Session'><Sent><SentBytes>1000</SentBytes><DataItem Name='Sid' FirstByte='2'/></Sent><Received MinBytes='2'/></Request>" &
        "<Request Name='Ident'><Sent><SentBytes>2180</SentBytes></Sent><Received MinBytes='16'><ReplyBytes>6180</ReplyBytes>" &
        "<DataItem Name='Supplier' FirstByte='3'/><DataItem Name='Speed' FirstByte='9'/><DataItem Name='Mode' FirstByte='11'/><DataItem Name='Temp' FirstByte='12'/></Received></Request>" &
        "<Request Name='Values'><Sent><SentBytes>2101</SentBytes></Sent><Received MinBytes='6'><ReplyBytes>6101</ReplyBytes>" &
        "<DataItem Name='Speed' FirstByte='3' Endian='Little'/><DataItem Name='Mode' FirstByte='5' BitOffset='6'/><DataItem Name='Nibble' FirstByte='6' BitOffset='2' Endian='Little'/><DataItem Name='SpeedHi' FirstByte='4'/></Received></Request>" &
        "<Request Name='High'><Sent><SentBytes>2102</SentBytes></Sent><Received MinBytes='3'><DataItem Name='SpeedHi' FirstByte='3'/></Received></Request>" &
        "<Request Name='Write'><Sent><SentBytes>3B010000</SentBytes><DataItem Name='Speed' FirstByte='3'/></Sent><Received MinBytes='2'><ReplyBytes>7B01</ReplyBytes></Received></Request>" &
        "<Request Name='WriteSupplier'><Sent><SentBytes>3B02000000000000</SentBytes><DataItem Name='Supplier' FirstByte='3'/></Sent><Received MinBytes='2'><ReplyBytes>7B02</ReplyBytes></Received></Request>" &
        "<Request Name='DTC'><Sent><SentBytes>17FF00</SentBytes></Sent><Received MinBytes='2'><DataItem Name='FirstDTC' FirstByte='3'/></Received></Request>" &
        "</Requests><Datas><Data Name='Sid'><Bits/></Data><Data Name='Supplier'><Bytes count='6' ascii='1'/></Data><Data Name='Speed'><Bits count='16'/></Data>" &
        "<Data Name='Mode'><Bits count='2'><List><Item Value='0' Text='Off'/><Item Value='2' Text='Sport'/></List></Bits></Data>" &
        "<Data Name='Temp'><Bits signed='1'><Scaled Step='0.5' Offset='-40'/></Bits></Data><Data Name='Nibble'><Bits count='4'/></Data>" &
        "<Data Name='SpeedHi'><Bits/></Data><Data Name='FirstDTC'><Bits count='16'/></Data></Datas></Target></xml>"

    Private Shared Function Load() As Fonction
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "FonctionTests_ecu.xml")
        IO.File.WriteAllText(file, Ecu)
        ' Tester frames come on id 7E0 (2016) and answers go out on 7E8 (2024).
        Return New Fonction(file, &H7E0, &H7E8)
    End Function

    ' The frames the script sends, and whether it waits for the expected flow control.
    Private Shared Function Frames(ByVal f As Fonction, ByVal frame As String, Optional ByVal resend As Boolean = False) As String
        Dim doc As New Xml.XmlDocument
        doc.LoadXml(f.getReponse(frame, Nothing, resend).xml)
        ' The script must hold one exchange from 2016 to 2024 whose last r element has n='s'.
        Assert.NotNull(doc.SelectSingleNode("/can/x[@i='2016'][i='2024']/r[@n='s'][last()=position()]"))
        ' Sent frames and expected flow controls are joined in document order.
        Return String.Join(" ", doc.SelectNodes("/can/x/s/d | /can/x/r/c").Cast(Of Xml.XmlNode).Select(Function(n) n.InnerText))
    End Function

    <Fact>
    Public Sub RequestFoundThroughItsMaskIsAnswered_UnknownGetsNegative()
        Dim f As Fonction = Load()
        Assert.Equal("TEST", f.name)
        ' 04 3B 01 12 34 matches Write though its data bytes differ; the reply 7B 01, length 02,
        ' is padded to eight bytes.
        Assert.Equal("027B010000000000", Frames(f, "043B011234000000"))
        ' No request starts 22 01, so the answer is negative: 7F 22 11.
        Assert.Equal("037F221100000000", Frames(f, "0222010000000000"))
    End Sub

    <Fact>
    Public Sub WriteParameterReachesTheDataAndEveryAnswerHoldingIt()
        Dim f As Fonction = Load()
        Frames(f, "043B01BEEF000000")
        Assert.Equal(&HBEEF, f.donnees.findDataByName("Speed").getValue)
        Assert.Equal("066101EFBE000000", Frames(f, "0221010000000000"))
        ' Ident needs 16 bytes: a first frame 10 10, a wait for 3000, then bytes 7 to 13, where
        ' Speed sits at bytes 9 and 10 as BE EF.
        Assert.StartsWith("1010618000000000 3000 210000BEEF", Frames(f, "0221800000000000"))
        ' SpeedHi shares Speed's high byte in Values, so its own answer follows.
        Assert.Equal(&HBE, f.donnees.findDataByName("SpeedHi").getValue)
        Assert.Equal("036102BE00000000", Frames(f, "0221020000000000"))
    End Sub

    <Fact>
    Public Sub ListNegativeAndNoReplyAnswers()
        Dim f As Fonction = Load()
        Dim r As Requete = f.Requetes.findRequestByName("High")
        r.AnswerByList = True
        r.addAnswer(New Byte() {&H61, &H2, &H55})
        r.addAnswer(New Byte() {0})
        ' The list is used in turn and wraps, so the third call gives the first answer again.
        Assert.Equal("0361025500000000", Frames(f, "022102"))
        Assert.Equal("0361020000000000", Frames(f, "022102"))
        Assert.Equal("0361025500000000", Frames(f, "022102"))
        r.AnswerByList = False
        r.NegativeAnswer = True
        r.NegativeCode = &H22
        ' The negative answer names service 21 and code 22.
        Assert.Equal("037F212200000000", Frames(f, "022102"))
        r.Noreply = True
        ' Noreply leaves no frame to send.
        Assert.Equal("", Frames(f, "022102"))
    End Sub

    <Fact>
    Public Sub OutOfSessionAnswersNegative80()
        Dim f As Fonction = Load()
        ' 10 92 is accepted with 50 92 and becomes the current session, in which 21 02 is refused
        ' with 80 until 10 C0 is sent.
        Assert.Equal("0250920000000000", Frames(f, "0210920000000000"))
        Assert.Equal(New Byte() {&H10, &H92}, f.getCurrentSession())
        Assert.Equal("037F218000000000", Frames(f, "0221020000000000"))
        Frames(f, "0210C00000000000")
        Assert.Equal("0361020000000000", Frames(f, "0221020000000000"))
    End Sub

    <Fact>
    Public Sub MultiFrameAnswerAndResendWithBlockSize()
        Dim f As Fonction = Load()
        f.dataChanged("Supplier", Long.MinValue, "ABCDEF", False)
        f.dataChanged("Temp", -3, "-*@NOT@*-", False)
        ' Supplier's bytes 41 to 46 fill bytes 3 to 8, and Temp -3 is FD at byte 12; one flow
        ' control 3000 is awaited after the first frame.
        Assert.Equal("1010618041424344 3000 214546000000FD00 2200000000000000", Frames(f, "0221800000000000"))
        f.ChangeFlowControl("3001050000000000")
        ' Block size 1 in the new flow control makes one awaited after each consecutive frame; an
        ' empty frame with resend true sends the last answer again.
        Assert.Equal("1010618041424344 300105 214546000000FD00 300105 2200000000000000", Frames(f, "", True))
    End Sub

    <Fact>
    Public Sub FirstFrameIsCompletedThroughTheBoard()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "FonctionTests_board")
        IO.Directory.CreateDirectory(dir)
        Dim inFile As String = IO.Path.Combine(dir, "FTBOARD.in")
        IO.File.WriteAllText(inFile, "2158590000000000" & vbLf)
        IO.File.Delete(IO.Path.ChangeExtension(inFile, ".out"))
        Dim board As New DiagDevDiagXML.DiagDevDiagInterface
        ' The board reads the variable while BoardName is set, so it is cleared right after.
        Environment.SetEnvironmentVariable("DIAGBOARD_IN", inFile)
        board.Interface.BoardName = "FTBOARD"
        Environment.SetEnvironmentVariable("DIAGBOARD_IN", Nothing)
        Dim f As Fonction = Load()
        ' The first frame opens an 8-byte message with 3B 02 55 56 57 58; the board's file
        ' supplies 21 58 59, and the simulator's flow control 3000 goes to the .out file.
        Assert.Contains("027B02", f.getReponse("10083B0255565758", board, False).xml)
        Assert.Equal("3000000000000000", IO.File.ReadAllText(IO.Path.ChangeExtension(inFile, ".out")).Trim())
        ' Supplier's six bytes from byte 3 are 55 56 57 58 58 59.
        Assert.Equal("UVWXXY", f.donnees.findDataByName("Supplier").getText)
    End Sub

    <Fact>
    Public Sub DtcRequestIsDetectedBy17FF00()
        Dim f As Fonction = Load()
        Assert.True(f.Requetes.findRequestByName("DTC").isDtc)
        Assert.False(f.Requetes.findRequestByName("Ident").isDtc)
        ' Until an answer is set, DTC answers 57 00.
        Assert.Equal("0257000000000000", Frames(f, "0317FF00"))
        ' A data of the DTC request changed elsewhere leaves its answer to its records.
        f.Requetes.findRequestByName("DTC").setFixAnswer(Fonction.getByteArrayByString("5701C12300", -1))
        f.dataChanged("FirstDTC", &H1111, "-*@NOT@*-", False)
        Assert.Equal("055701C123000000", Frames(f, "0317FF00"))
    End Sub

    <Fact>
    Public Sub UpdateDataPlacesBitsInBigAndLittleEndian()
        Dim f As Fonction = Load()
        Dim r As Requete = f.Requetes.findRequestByName("Values")
        r.UpdateData("Mode", 2)
        r.UpdateData("Nibble", &HF)
        r.UpdateData("Speed", &H1234)
        ' Speed little-endian at byte 3 is 34 12; Mode 2 at offset 6 from the high bit of byte 5
        ' gives 02; Nibble F at bits 2 to 5 from the low bit of byte 6 gives 3C.
        Assert.Equal(New Byte() {&H61, &H1, &H34, &H12, &H2, &H3C}, r.getFixedAnswer(Nothing))
        ' A value wider than its field keeps its low bits: 1F23 in the 2-bit Mode gives 3.
        r.UpdateData("Mode", &H1F23)
        Assert.Equal(&H3, r.getFixedAnswer(Nothing)(4))
        r = f.Requetes.findRequestByName("Ident")
        r.UpdateData("Mode", 2)
        ' In Ident, Mode sits at offset 0 of byte 11, so 2 sets its top two bits: 80.
        Assert.Equal(&H80, r.getFixedAnswer(Nothing)(10))
    End Sub
End Class

''' <summary>
''' The data formats' writing and 32-bit fields, the request lists, and the simulation loop of the
''' simulator panel through the stand-in board.
''' </summary>
Public Class DataFormatWriteTests
    <Fact>
    Public Sub TextIsWrittenAtTheFieldsOffset_32BitFieldsRead()
        Dim b(5) As Byte
        Dim raw As New DataFormat(1, 2)
        raw.Text(b) = "A1B2"
        Assert.Equal(New Byte() {0, &HA1, &HB2, 0, 0, 0}, b)
        Assert.Equal("A1B2", raw.Text(b))
        Dim ascii As New AsciiDataFormat(3, 3)
        ascii.Value(b) = "XYZ"
        Assert.Equal(New Byte() {0, &HA1, &HB2, &H58, &H59, &H5A}, b)
        Assert.Equal("XYZ", ascii.Text(b))
        Dim n() As Byte = {&H1, &H2, &H3, &H4, &HFF, &HFF, &HFF, &HFE}
        Assert.Equal(&H1020304, New NumericDataFormat(0, 32, EndianMode.Big).ToInt(n))
        Assert.Equal(-2, New NumericDataFormat(32, 32, EndianMode.Big, True).ToInt(n))
        Assert.Equal(&H4030201, New NumericDataFormat(0, 32, EndianMode.Little, True).ToInt(n))
    End Sub
End Class

Public Class RequetesTests
    Private Const Ecu As String = "<xml><Target xmlns='http://www-diag.jalberex.com/2002/ECU' Name='RQ'><Requests Endian='Big'>" &
        "<Request Name='Ident'><Sent><SentBytes>2180</SentBytes></Sent><Received MinBytes='2'><ReplyBytes>6180</ReplyBytes></Received></Request>" &
        "<Request Name='Write'><Sent><SentBytes>3B0100</SentBytes><DataItem Name='Speed' FirstByte='3'/></Sent><Received MinBytes='2'><ReplyBytes>7B01</ReplyBytes></Received></Request>" &
        "<Request Name='Values'><Sent><SentBytes>2101</SentBytes></Sent><Received MinBytes='3'><ReplyBytes>6101</ReplyBytes><DataItem Name='Speed' FirstByte='3'/></Received></Request>" &
        "</Requests><Datas><Data Name='Speed'><Bits/></Data></Datas></Target></xml>"

    <Fact>
    Public Sub RequestAddedAgainOrRemovedByPositionKeepsTheLists()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "RequetesTests_ecu.xml")
        IO.File.WriteAllText(file, Ecu)
        Dim rs As Requetes = New Fonction(file, &H7E0, &H7E8).Requetes
        Dim values As Requete = rs.findRequestByName("Values")
        Dim write As Requete = rs.findRequestByName("Write")
        Dim answers As ArrayList = write.getListAnswer
        ' Values, third of all requests, is the second unmasked one; Write is the only masked one.
        rs.add(values)
        Assert.Same(answers, write.getListAnswer)
        Assert.Equal(3, rs.CollRequete.Count)
        rs.add(write)
        Assert.Same(answers, write.getListAnswer)
        ' Removed by its position, the first request leaves every list.
        rs.remove(CByte(0))
        Assert.Equal({"Write", "Values"}, rs.CollRequete.Cast(Of Requete).Select(Function(r) r.Nom))
        Assert.Equal({"Values"}, rs.CollRequeteWithoutMask.Cast(Of Requete).Select(Function(r) r.Nom))
        Assert.Equal({"Write"}, rs.CollRequeteMask.Cast(Of Requete).Select(Function(r) r.Nom))
    End Sub
End Class

Public Class SimulateurComTests
    Private Const Ecu As String = "<xml><Target xmlns='http://www-diag.jalberex.com/2002/ECU' Name='SCT'><Requests Endian='Big'>" &
        "<Request Name='Values'><Sent><SentBytes>2101</SentBytes></Sent><Received MinBytes='3'><ReplyBytes>6101</ReplyBytes>" &
        "<DataItem Name='Speed' FirstByte='3'/></Received></Request></Requests><Datas><Data Name='Speed'><Bits/></Data></Datas></Target></xml>"

    Private Shared ReadOnly Temp As String = IO.Path.GetTempPath()
    ' The board keeps how far it read each frame file: each test has files of its own.
    Private ReadOnly InFile As String = IO.Path.Combine(IO.Directory.CreateDirectory(Temp & Guid.NewGuid.ToString).FullName, "SCTBOARD.in")
    Private ReadOnly OutFile As String = IO.Path.ChangeExtension(InFile, ".out")

    ' A project of one ECU, opened in the panel, on the board of the test's frame files.
    Private Function Open(ByVal frm As Form) As Ihm1
        Dim folder As String = IO.Path.GetDirectoryName(Application.LocalUserAppDataPath) & "\Project\SimulateurComTests\"
        IO.File.WriteAllText(Temp & "SimulateurComTests_ecu.xml", Ecu)
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(folder & "SCTAnswer.xml", "<Answers/>")
        IO.File.WriteAllText(folder & "SCTData.xml", "<Datas><Data name='Speed' value='85' text=''/></Datas>")
        IO.File.WriteAllText(Temp & "SimulateurComTests.xml", "<Project><EcuCollection><Ecu name='SCT' url='" & Temp & "SimulateurComTests_ecu.xml' Xid='2016' Rid='2024'/></EcuCollection></Project>")
        IO.File.WriteAllText(InFile, "")
        Environment.SetEnvironmentVariable("DIAGBOARD_IN", InFile)
        Dim ihm As New Ihm1 With {.Dock = DockStyle.Fill}
        frm.Controls.Add(ihm)
        frm.Show()
        ihm.openProject(Temp & "SimulateurComTests.xml")
        Return ihm
    End Function

    ' Appends a tester frame and gives the board's frames once the answer is there (or after 5 s).
    Private Function Exchange(ByVal frame As String) As String
        IO.File.AppendAllText(InFile, frame & vbLf)
        For i As Integer = 1 To 50
            Application.DoEvents()
            If IO.File.Exists(OutFile) AndAlso IO.File.ReadAllText(OutFile).Contains("036101") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return If(IO.File.Exists(OutFile), IO.File.ReadAllText(OutFile), "")
    End Function

    Private Shared Sub Pump(ByVal tenths As Integer)
        For i As Integer = 1 To tenths
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Next
    End Sub

    Private Shared Function Ended(ByVal ihm As Ihm1) As Boolean
        For i As Integer = 1 To 50
            Application.DoEvents()
            If ihm.EndDiagSession() Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    <Fact>
    Public Sub SimulationStartsFromTheTestersFirstFrameOnly()
        Try
            Using frm As New Form
                Dim ihm As Ihm1 = Open(frm)
                Dim com As Control = ihm.Controls.Find("SimulateurCom1", True)(0)
                CType(com.Controls.Find("CheckBox1", True)(0), CheckBox).Checked = True
                Dim start As Button = ihm.Controls.Find("ButtonStart", True)(0)
                start.PerformClick()
                Assert.Equal("0361015500000000", Exchange("0221010000000000").Trim())
                start.PerformClick()
                Assert.True(Ended(ihm))
                ' The board list read when the panel loaded is no request of the tester.
                Assert.DoesNotContain("SCTBOARD", com.Controls.Find("TextBox1", True)(0).Text)
            End Using
        Finally
            Environment.SetEnvironmentVariable("DIAGBOARD_IN", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub SimulationOutlivesAFailedAnswerAndStartsAgainAfterAFailedPoll()
        Try
            Using frm As New Form
                Dim ihm As Ihm1 = Open(frm)
                Dim start As Button = ihm.Controls.Find("ButtonStart", True)(0)
                ' An answer that cannot be sent (its file is a folder) is dropped; the next one goes out.
                IO.Directory.CreateDirectory(OutFile)
                start.PerformClick()
                IO.File.AppendAllText(InFile, "0221010000000000" & vbLf)
                Pump(10)
                IO.Directory.Delete(OutFile)
                Assert.Equal("0361015500000000", Exchange("0221010000000000").Trim())
                ' Polling, once the answer's wait for a next frame (1 s) is over, the tester's frames
                ' cannot be read (the file is held): the next start answers again.
                Pump(15)
                Using held As New IO.FileStream(InFile, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                    Assert.True(Ended(ihm))
                End Using
                IO.File.Delete(OutFile)
                start.PerformClick()
                Assert.Contains("0361015500000000", Exchange("0221010000000000"))
                start.PerformClick()
                Assert.True(Ended(ihm))
            End Using
        Finally
            Environment.SetEnvironmentVariable("DIAGBOARD_IN", Nothing)
        End Try
    End Sub
End Class

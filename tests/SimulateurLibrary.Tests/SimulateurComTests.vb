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

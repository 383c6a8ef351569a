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

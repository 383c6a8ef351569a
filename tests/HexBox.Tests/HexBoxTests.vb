Public Class HexBoxTests
    <Fact>
    Public Sub ValueSetWritesHexDigits()
        Dim box As New Global.HexBox.hexBox
        box.Value = 4660
        Assert.Equal("1234", box.Text)
    End Sub

    <Fact>
    Public Sub ValueGetReadsHexText()
        Dim box As New Global.HexBox.hexBox
        box.Text = "1A2B"
        Assert.Equal(6699D, box.Value)
    End Sub

    <Fact>
    Public Sub OddDigitCountIsPaddedBeforeTheCaret()
        ' Setting Text leaves the caret at 0, so the pad goes in front and the value is kept.
        Dim box As New Global.HexBox.hexBox
        box.Value = &HABC
        Assert.Equal("0ABC", box.Text)
    End Sub

    <Fact>
    Public Sub OddDigitTypedAtTheEndGetsASelectedZero()
        Dim box As New Global.HexBox.hexBox
        box.Text = "AB"
        box.AppendText("C")
        Assert.Equal("ABC0", box.Text)
        Assert.Equal(3, box.SelectionStart)
        Assert.Equal(1, box.SelectionLength)
    End Sub
End Class

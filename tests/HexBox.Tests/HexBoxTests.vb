''' <summary>
''' Checks how hexBox turns its Value into hex digits and back, keeps an even digit count while text
''' is set or typed, and handles keys sent to it as window messages.
''' </summary>
Public Class HexBoxTests
    <Fact>
    Public Sub ValueSetWritesHexDigits()
        Dim box As New Global.HexBox.hexBox
        ' 4660 is 1234 in hex.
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
        ' The caret ends after C, so the pad zero goes behind it and stays selected for the next
        ' digit to replace.
        box.AppendText("C")
        Assert.Equal("ABC0", box.Text)
        Assert.Equal(3, box.SelectionStart)
        Assert.Equal(1, box.SelectionLength)
    End Sub

    <Fact>
    Public Sub BackspaceDeletesOnlyTheSelectedDigits()
        ' Keys reach the box as the window system sends them: key down, its character, key up.
        Using form As New Form
            Dim box As New Global.HexBox.hexBox
            form.Controls.Add(box)
            form.Show()
            Dim wndProc = GetType(TextBox).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim press As Action(Of String) = Sub(keys)
                                                 For Each k As Char In keys
                                                     For Each msg As Integer In {&H100, &H102, &H101}
                                                         ' Each character's code goes in wParam, with lParam
                                                         ' zero.
                                                         wndProc.Invoke(box, {Message.Create(box.Handle, msg, New IntPtr(AscW(k)), IntPtr.Zero)})
                                                     Next
                                                 Next
                                             End Sub
            box.Select(0, 2)
            press("1234")
            Assert.Equal("1234", box.Text)
            box.Select(1, 2)
            press(ChrW(8))
            ' Backspace removes only the selected 23 of 1234, leaving 14.
            Assert.Equal("14", box.Text)
        End Using
    End Sub
End Class

' Edits one data value and shows one of three panels: numeric with a list, numeric without a list,
' or text. ShowDataModification must run first, because it stores the data in mvar_data, which
' every handler then reads and updates through setValue or setText before raising DataChange. In
' the numeric panel, NumericUpDown1 holds the raw value, HexBox1 shows it in hex (two's complement
' when signed), and NumericUpDown2 shows the scaled value (CoeffA*raw+CoeffB)/CoeffC. The control
' Tags and fromHexBox act as guards so the linked handlers do not re-trigger each other.
Imports DDT2000BuilderLibXml

Public Class DataModification

    ''' <summary>
    ''' Raised with mvar_data after each user edit that reaches the data, so listeners read the new
    ''' value from the same object.
    ''' </summary>
    Public Event DataChange(ByVal data As data)
    Dim mvar_data As data
    ''' <summary>
    ''' Copied from data.Ascii; it selects whether Ascii_box takes characters or only hex digits.
    ''' </summary>
    Public isAscii As Boolean
    ' True while HexBox1_KeyUp sets NumericUpDown1 from the hex box.
    Dim fromHexBox As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' All three panels sit at the origin, stacked on each other; ShowDataModification makes
        ' only one of them visible and sizes it to the control.
        NUMERICLISTGROUP.Left = 0
        NUMERICLISTGROUP.Top = 0
        BCDHEXAGROUP.Left = 0
        BCDHEXAGROUP.Top = 0
        NUMERICGROUP.Left = 0
        NUMERICGROUP.Top = 0
    End Sub

    Public Sub ShowDataModification(ByVal data As data)
        mvar_data = data
        ' numerique picks the text panel or a numeric panel, and liste picks between the two
        ' numeric panels.
        Select Case mvar_data.numerique
            Case False
                NUMERICLISTGROUP.Visible = False
                NUMERICGROUP.Visible = False
                BCDHEXAGROUP.Visible = True
                BCDHEXAGROUP.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                BCDHEXAGROUP.Left = 0
                BCDHEXAGROUP.Top = 0
                BCDHEXAGROUP.Height = Me.Height
                BCDHEXAGROUP.Width = Me.Width
            Case True
                If mvar_data.liste = True Then
                    NUMERICLISTGROUP.Visible = True
                    NUMERICLISTGROUP.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                    NUMERICLISTGROUP.Left = 0
                    NUMERICLISTGROUP.Top = 0
                    NUMERICLISTGROUP.Height = Me.Height
                    NUMERICLISTGROUP.Width = Me.Width
                    NUMERICGROUP.Visible = False
                    BCDHEXAGROUP.Visible = False
                Else
                    NUMERICLISTGROUP.Visible = False
                    NUMERICGROUP.Visible = True
                    NUMERICGROUP.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                    NUMERICGROUP.Left = 0
                    NUMERICGROUP.Top = 0
                    NUMERICGROUP.Height = Me.Height
                    NUMERICGROUP.Width = Me.Width
                    BCDHEXAGROUP.Visible = False
                End If
        End Select
        'Numérique  liste
        If mvar_data.liste Then
            ListView5.Items.Clear()
            Dim DataListeItem As DataListeItem
            ' Each row holds the label, the decimal value and the hex value (255 shows as FF), and
            ' the row matching the current value is selected.
            For Each DataListeItem In mvar_data.DataListes
                Dim newItem As New ListViewItem
                newItem.Text = DataListeItem.libelle
                newItem.SubItems.Add(DataListeItem.Valeur.ToString)
                newItem.SubItems.Add(Hex(DataListeItem.Valeur))
                newItem.Tag = mvar_data
                ListView5.Items.Add(newItem)
                If DataListeItem.Valeur = mvar_data.getValue Then
                    newItem.Selected = True
                End If
            Next
            Lbl_listval.Text = mvar_data.getValue.ToString
            Numeric_DecVal.Tag = mvar_data
            Numeric_DecVal.Value = mvar_data.getValue
            HexBox2.Value = mvar_data.getValue
        End If
        'numérique sans liste
        If mvar_data.numerique And Not mvar_data.liste Then
            ' Until the Tag is set again below, NumericUpDown1's changes are not the user's.
            NumericUpDown1.Tag = Nothing
            Lbl_Unit.Text = "Unit : " + mvar_data.Unite
            If Not mvar_data.Signe Then
                ' Unsigned range 0 to 2^bits-1, for example 0 to 255 for 8 bits.
                NumericUpDown1.Maximum = CDec(2 ^ mvar_data.NumberBits) - 1
                NumericUpDown1.Minimum = 0
                HexBox1.Signed = False
            Else
                ' For 8 bits, 255/2 is 127.5, which CInt rounds to the even 128, so the maximum is
                ' 127 and the minimum is -128.
                NumericUpDown1.Maximum = CInt((CDec(2 ^ mvar_data.NumberBits) - 1) / 2) - 1
                NumericUpDown1.Minimum = -NumericUpDown1.Maximum - 1
                HexBox1.Signed = True
            End If
            ' The scaled range is the raw bounds passed through the same formula, for example A=1,
            ' B=0, C=10 turns 255 into 25.5.
            NumericUpDown2.Maximum = ((mvar_data.CoeffA * CDbl(NumericUpDown1.Maximum)) + mvar_data.CoeffB) / (mvar_data.CoeffC)
            NumericUpDown2.Minimum = ((mvar_data.CoeffA * CDbl(NumericUpDown1.Minimum)) + mvar_data.CoeffB) / (mvar_data.CoeffC)
            ' If the stored value or its scaled form cannot be set on the spinners, both spinners
            ' fall back to their maxima.
            Try
                NumericUpDown1.Value = CDec(mvar_data.getValue)
                NumericUpDown2.Value = ((mvar_data.CoeffA * CDbl(mvar_data.getValue)) + mvar_data.CoeffB) / (mvar_data.CoeffC)
            Catch
                NumericUpDown1.Value = NumericUpDown1.Maximum
                NumericUpDown2.Value = NumericUpDown2.Maximum
            End Try
            ' Below 8 bits, hex entry and scaled entry are disabled, and only the raw spinner can
            ' edit the value.
            If mvar_data.NumberBits >= 8 Then
                ' Two hex digits per started byte, for example 4 digits for 10, 12 or 16 bits.
                HexBox1.MaxLength = CShort(Math.Ceiling(mvar_data.NumberBits / 8)) * 2
                HexBox1.Value = CDec(mvar_data.getValue)
                HexBox1.Enabled = True
                NumericUpDown2.Enabled = True
            Else
                HexBox1.Text = ""
                HexBox1.Enabled = False
                NumericUpDown2.Enabled = False

            End If

            ' Setting the Tag last lets NumericUpDown1_ValueChanged act on user changes again.
            NumericUpDown1.Tag = mvar_data
        End If

        If Not mvar_data.numerique And Not mvar_data.liste Then
            CheckBox1.Checked = mvar_data.Ascii
            CheckBox2.Checked = Not mvar_data.Ascii
            Ascii_box.Visible = True
            isAscii = mvar_data.Ascii
            AsciicodeChar.Visible = isAscii
            Label17.Visible = isAscii
            ' Shows the byte count, for example 3 for 24 bits.
            Lbl_Byte.Text = (mvar_data.NumberBits / 8).ToString
            If isAscii Then
                ' In ASCII mode each byte is one character and two hex digits. Otherwise Ascii_box
                ' itself holds hex, so it allows two characters per byte.
                Ascii_box.MaxLength = CInt(mvar_data.NumberBits / 8)
                AsciicodeChar.MaxLength = CInt(mvar_data.NumberBits / 8) * 2
                ' With Ascii_box marked "ok" as the source, AsciicodeChar_KeyUp leaves the text
                ' alone until a hex key is typed.
                AsciicodeChar.Tag = "NotOk"
                Ascii_box.Tag = "ok"
            Else
                Ascii_box.MaxLength = CInt(mvar_data.NumberBits / 8) * 2
            End If
            Ascii_box.Text = mvar_data.getText

        End If
    End Sub
    ' numérique sans liste
    Private Sub NumericUpDown1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown1.Click
        ' This is the common path for ValueChanged and KeyUp too: store the raw value, then
        ' refresh the hex and scaled views.
        mvar_data.setValue(CInt(NumericUpDown1.Value))
        If HexBox1.Signed = True Then
            If NumericUpDown1.Value >= 0 Then
                HexBox1.Value = NumericUpDown1.Value
            Else
                ' Converts a negative value to two's complement, for example -1 at 8 bits gives -1
                ' + 127*2 + 2 = 255.
                HexBox1.Value = NumericUpDown1.Value + (NumericUpDown1.Maximum * 2) + 2
            End If

        Else
            HexBox1.Value = NumericUpDown1.Value
        End If
        Try
            ' A scaled value the spinner rejects shows as 0 and does not block the event.
            NumericUpDown2.Value = ((mvar_data.CoeffA * CDbl(NumericUpDown1.Value)) + mvar_data.CoeffB) / (mvar_data.CoeffC)
        Catch
            NumericUpDown2.Value = 0
        End Try
        RaiseEvent DataChange(mvar_data)
    End Sub
    ' numérique sans liste
    Private Sub NumericUpDown1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        ' Mono raises neither Click nor KeyUp for the spin buttons or a typed value. Values set by
        ' ShowDataModification (Tag not set yet) or by HexBox1_KeyUp are not applied here.
        If NumericUpDown1.Tag IsNot Nothing And Not fromHexBox Then NumericUpDown1_Click(sender, e)
    End Sub
    ' numérique sans liste
    Private Sub NumericUpDown1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumericUpDown1.KeyUp
        ' The arguments are unused by the Click handler, so Nothing is passed.
        NumericUpDown1_Click(Nothing, Nothing)
    End Sub
    ' numérique sans liste
    Private Sub HexBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles HexBox1.KeyUp
        ' Keeps NumericUpDown1_ValueChanged from calling the Click handler while this method sets
        ' NumericUpDown1.
        fromHexBox = True
        If HexBox1.Signed Then
            Try
                If HexBox1.Value <= NumericUpDown1.Maximum Then
                    NumericUpDown1.Value = HexBox1.Value
                Else
                    ' Hex values above the signed maximum are read back as two's complement, for
                    ' example 255 at 8 bits gives -(127 - 128 + 2) = -1.
                    NumericUpDown1.Value = -(NumericUpDown1.Maximum - (HexBox1.Value - NumericUpDown1.Maximum) + 2)
                End If
                mvar_data.setValue(CInt(NumericUpDown1.Value))


            Catch
                ' If the value is out of range, the spinner clamps to its maximum, and setValue is
                ' skipped because the exception comes before it.
                NumericUpDown1.Value = NumericUpDown1.Maximum
            End Try
        Else
            Try

                NumericUpDown1.Value = HexBox1.Value
                mvar_data.setValue(CInt(HexBox1.Value))
            Catch
                NumericUpDown1.Value = NumericUpDown1.Maximum
            End Try
        End If
        fromHexBox = False

        ' Before ShowDataModification finishes, the scaled view is not updated and no event is
        ' raised.
        If NumericUpDown1.Tag Is Nothing Then Return
        Try
            NumericUpDown2.Value = ((mvar_data.CoeffA * CDbl(NumericUpDown1.Value)) + mvar_data.CoeffB) / (mvar_data.CoeffC)
        Catch
            NumericUpDown2.Value = 0
        End Try
        If NumericUpDown1.Tag Is Nothing Then Return
        RaiseEvent DataChange(mvar_data)
    End Sub
    ' numérique sans liste
    Private Sub NumericUpDown2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown2.Leave

        Try
            ' Inverts the scaling, for example 25.5 with A=1, B=0, C=10 gives 255. A value that
            ' changes here also makes ValueChanged run the Click handler, which already raises
            ' DataChange once.
            NumericUpDown1.Value = CDec((mvar_data.CoeffC * CDbl(NumericUpDown2.Value) - mvar_data.CoeffB) / (mvar_data.CoeffA))
        Catch
            ' If A is zero, the division gives Infinity and CDec throws, so the raw value clamps
            ' to its maximum.
            NumericUpDown1.Value = NumericUpDown1.Maximum
        End Try
        If HexBox1.Signed = True Then
            If NumericUpDown1.Value >= 0 Then
                HexBox1.Value = NumericUpDown1.Value
            Else
                HexBox1.Value = NumericUpDown1.Value + (NumericUpDown1.Maximum * 2) + 2
            End If

        Else
            HexBox1.Value = NumericUpDown1.Value
        End If
        mvar_data.setValue(CInt(NumericUpDown1.Value))
        RaiseEvent DataChange(mvar_data)

    End Sub

    Private Sub NumericUpDown2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NumericUpDown2.KeyPress
        ' Enter (code 13) applies the scaled value just as leaving the box does.
        If (Asc(e.KeyChar) = 13) Then
            NumericUpDown2_Leave(Nothing, New System.EventArgs)
        End If

    End Sub
    Private Sub Dec_Val_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Dec_Val.CheckedChanged
        ' The two radio buttons swap which editor is visible, either decimal or hex.
        HexBox2.Visible = Not Dec_Val.Checked
        Numeric_DecVal.Visible = Dec_Val.Checked
    End Sub

    Private Sub Heval_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Heval.CheckedChanged
        HexBox2.Visible = Heval.Checked
        Numeric_DecVal.Visible = Not Heval.Checked
        HexBox2.Value = Numeric_DecVal.Value
    End Sub

    Private Sub HexBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HexBox2.TextChanged
        Try
            ' When the hex text cannot be converted, the value and label stay unchanged, but
            ' DataChange is still raised below.
            mvar_data.setValue(CInt(HexBox2.Value))
            Lbl_listval.Text = HexBox2.Value.ToString
        Catch
        End Try
        Try
            ' Only the visible editor pushes its value to the other one, so each editor follows
            ' the one the user is typing in.
            If HexBox2.Visible = True Then
                Numeric_DecVal.Value = HexBox2.Value
            End If
        Catch
            Numeric_DecVal.Value = Numeric_DecVal.Maximum
        End Try
        RaiseEvent DataChange(mvar_data)

    End Sub

    Private Sub Numeric_DecVal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Numeric_DecVal.TextChanged
        Try
            mvar_data.setValue(CInt(Numeric_DecVal.Value))
            Lbl_listval.Text = Numeric_DecVal.Value.ToString
        Catch
        End Try
        Try
            If Numeric_DecVal.Visible = True Then
                HexBox2.Value = Numeric_DecVal.Value
            End If
        Catch
        End Try
        RaiseEvent DataChange(mvar_data)
    End Sub

    Private Sub ListView5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView5.Click
        Dim nItem As Integer
        nItem = -1
        If ListView5.SelectedIndices.Count > 0 Then nItem = ListView5.SelectedIndices(0)
        If nItem <> -1 Then
            ' The value comes from the decimal column (subitem 1), not from the hex column.
            mvar_data.setValue(Integer.Parse(ListView5.Items(nItem).SubItems(1).Text))
            ' The row Tag is mvar_data itself, so this reads back the value just set.
            Lbl_listval.Text = CType(ListView5.Items(nItem).Tag, data).getValue.ToString
            Numeric_DecVal.Value = CDec(Integer.Parse(Lbl_listval.Text))
            Numeric_DecVal.Value = Numeric_DecVal.Value
            RaiseEvent DataChange(mvar_data)
        End If
    End Sub
    ' text
    Private Sub Ascii_box_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Ascii_box.KeyPress
        If Not isAscii Then
            ' In hex mode, only hex digits and backspace (8) are accepted.
            If (e.KeyChar >= "0"c And e.KeyChar <= "9"c) Or (e.KeyChar >= "A"c And e.KeyChar <= "F"c) Or (e.KeyChar >= "a"c And e.KeyChar <= "f"c) Then
                e.Handled = False
            ElseIf (Asc(e.KeyChar) = 8) Then
                e.Handled = False
            Else
                e.Handled = True
            End If
        Else
            ' In ASCII mode, typing characters makes Ascii_box the source for the next KeyUp.
            AsciicodeChar.Tag = "NotOk"
            Ascii_box.Tag = "ok"
        End If
    End Sub
    ' ascii(hexa)
    Private Sub AsciicodeChar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AsciicodeChar.KeyPress
        ' Typing hex digits or backspace makes the hex field the source, so its KeyUp may rebuild
        ' the text.
        If (e.KeyChar >= "0"c And e.KeyChar <= "9"c) Or (e.KeyChar >= "A"c And e.KeyChar <= "F"c) Or (e.KeyChar >= "a"c And e.KeyChar <= "f"c) Then
            e.Handled = False
            AsciicodeChar.Tag = "ok"
            Ascii_box.Tag = "NotOk"
        ElseIf (Asc(e.KeyChar) = 8) Then
            e.Handled = False
            AsciicodeChar.Tag = "ok"
            Ascii_box.Tag = "NotOk"
        Else
            e.Handled = True
        End If
    End Sub
    ' ascii(hexa) -> text
    Private Sub AsciicodeChar_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AsciicodeChar.KeyUp
        Dim HexaCode As String
        HexaCode = AsciicodeChar.Text
        ' Converts only when the digits form whole pairs, for example "41" gives 65, which becomes
        ' "A".
        If HexaCode.Length Mod 2 = 0 Then
            ' Skips the rebuild when the text box is the source.
            If CStr(Ascii_box.Tag) = "ok" Then Exit Sub
            Ascii_box.Text = ""
            Dim i As Integer
            For i = 1 To HexaCode.Length Step 2
                Dim HexaChar As Integer
                HexaChar = CInt("&h" + Mid(HexaCode, i, 2))
                Ascii_box.Text += Chr(HexaChar)
                AsciicodeChar.Tag = "ok"
            Next
            mvar_data.setText(Ascii_box.Text)
            Ascii_box.Tag = "ok"
            RaiseEvent DataChange(mvar_data)
        End If
    End Sub
    'text -> ascii(hexa)
    Private Sub Ascii_box_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Ascii_box.KeyUp
        Dim i As Integer
        mvar_data.setText(Ascii_box.Text)
        ' Rebuilds the hex codes unless the hex field is the source, for example "AB" gives
        ' "4142".
        If CStr(AsciicodeChar.Tag) <> "ok" Then
            AsciicodeChar.Text = ""
            For i = 0 To Ascii_box.TextLength - 1
                AsciicodeChar.Text += Format(Asc(Ascii_box.Text(i)), "X2")
            Next
        End If
        ' Marks the hex field as up to date, so later KeyUps do not rebuild it until
        ' Ascii_box_KeyPress resets the Tag.
        AsciicodeChar.Tag = "ok"

        RaiseEvent DataChange(mvar_data)
    End Sub

End Class

Public Class hexBox

    Public Sub New()
        MyBase.New()

        Me.CharacterCasing = CharacterCasing.Upper

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.Text = "00"
    End Sub

    Private delkey As Boolean
    Private Sub hexBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' And binds tighter than Or, so this accepts 0-9, A-F, a-f and backspace; lower case
        ' is shown in upper case by CharacterCasing.
        If Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Or Asc(e.KeyChar) >= 65 And Asc(e.KeyChar) <= 70 Or Asc(e.KeyChar) >= 97 And Asc(e.KeyChar) <= 102 Or e.KeyChar = ControlChars.Back Then
            e.Handled = False
        Else
            e.Handled = True
        End If
        ' Tells the next TextChanged whether the change came from backspace on the caret or on one
        ' selected digit (the "0" the padding selects); a selection of several digits is only
        ' deleted, and a backspace at the start changes nothing, so neither sets it.
        If e.KeyChar = ControlChars.Back And Me.SelectionLength < 2 And Me.SelectionStart + Me.SelectionLength > 0 Then delkey = True Else delkey = False
    End Sub

    Public Property Value() As Decimal
        Get
            Try
                ' Empty or unparsable text reads as 0; the Signed flag is not consulted here.
                Value = Convert.ToInt64(Me.Text, 16)
            Catch
                Value = 0
            End Try

        End Get
        Set(ByVal Value As Decimal)
            Me.Text = Hex(Value)
        End Set
    End Property
    Dim PropertyValueSigned As Boolean
    Public Property Signed() As Boolean
        Get
            Return PropertyValueSigned
        End Get
        Set(ByVal Value As Boolean)
            PropertyValueSigned = Value
        End Set
    End Property

    Private Sub hexBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged
        If Not delkey Then
            ' An odd digit count gets a "0" at the caret, selected so the next key overwrites it:
            ' "AB" plus "C" at the end gives "ABC0".
            If Me.Text.Length Mod 2 <> 0 Then
                If Me.SelectionStart <> Me.Text.Length Then
                    Dim cursor As Integer = Me.SelectionStart
                    If cursor < 0 Then Exit Sub
                    Dim s As String = Me.Text.Substring(0, Me.SelectionStart) & "0" & Me.Text.Substring(cursor, Me.Text.Length - cursor)
                    Me.Text = s
                    Me.SelectionStart = cursor
                    Me.SelectionLength = 1
                Else
                    Me.Text = Me.Text & "0"
                    Me.SelectionStart = Me.Text.Length - 1
                    Me.SelectionLength = 1
                End If
            End If
        Else
            ' Cleared before Text is set, so the re-raised TextChanged takes the padding path.
            ' Backspace also drops the character before the caret: "ABCD" becomes "AB".
            delkey = False
            If Me.SelectionStart > 1 Then
                Dim cursor As Integer = Me.SelectionStart
                Dim s As String = Me.Text.Substring(0, cursor - 1)
                s = s & Me.Text.Substring(cursor, Me.Text.Length - cursor)
                Me.Text = s
                Me.SelectionStart = cursor - 1
            Else
                Dim cursor As Integer = Me.SelectionStart
                If cursor = 0 Then
                    Dim s As String = "0" & Me.Text.Substring(cursor, Me.Text.Length - cursor)
                    Me.Text = s
                    Me.SelectionStart = 0
                    Me.SelectionLength = 1
                Else
                    Dim s As String = Me.Text.Substring(cursor, Me.Text.Length - cursor)
                    Me.Text = s
                    Me.SelectionStart = 0
                End If
            End If
        End If
    End Sub
End Class

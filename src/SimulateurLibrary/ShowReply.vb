''' <summary>
''' Lists the answers a request sends in turn in list mode, in hex; ">" marks the next one to be sent.
''' </summary>
Public Class ShowReply
    Public Event OkButonClick()

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub init(ByVal request As Requete)
        Label1.Text = request.Nom & " : List Answer"
        ListBox1.Items.Clear()
        For Each answer As Byte() In request.getListAnswer
            ListBox1.Items.Add(IIf(ListBox1.Items.Count = request.getAswerIndex, "> ", "   ") & Fonction.byteToString(answer))
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent OkButonClick()
    End Sub
End Class

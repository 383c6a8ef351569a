''' <summary>
''' Exception that carries a numeric code and a message; ToString returns the message and adds an
''' out-of-range note when the code equals 1.
''' </summary>
Public Class ExceptionEr
    Inherits Exception

    Private CodeErreur As Double
    Private Text As String

    Public Sub New(ByVal codeErreur As Double, ByVal text As String)
        Me.CodeErreur = codeErreur
        Me.Text = text
    End Sub

    Public Overrides Function ToString() As String
        If Me.CodeErreur = 1.0 Then
            Return Me.Text & " Description : Length or position of parameter is out of range."
        End If
        Return Me.Text
    End Function
End Class

''' <summary>
''' Modal dialog that shows installation details. VsdInformation writes its seven strings into
''' Label1 as labelled lines, and Form1 calls it before ShowDialog so the text is already there when
''' the dialog opens.
''' </summary>
Public Class About
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>Shows the installation values, one a line.</summary>
    Public Sub VsdInformation(ByVal server As String, ByVal doNotUseWeb As String, ByVal licenseTo As String, ByVal expirationDate As String, ByVal setupVersion As String, ByVal dataServerInstall As String, ByVal supplierName As String)
        ' Each value is inserted as given, so an empty string leaves nothing after its colon.
        Label1.Text = "Server : " & server & vbCrLf & "Do not use web : " & doNotUseWeb & vbCrLf & "License to : " & licenseTo & vbCrLf & _
                      "Expiration date : " & expirationDate & vbCrLf & "Setup version : " & setupVersion & vbCrLf & _
                      "Data server install : " & dataServerInstall & vbCrLf & "Supplier : " & supplierName
    End Sub

End Class

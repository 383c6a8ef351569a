Imports System.IO

Public Class Form2
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>Shows the log file that Fonction.WriteTextToFile writes; empty when there is none yet.</summary>
    Public Sub setShow()
        Me.Text = SimulateurLibrary.Fonction.LogFile
        If File.Exists(SimulateurLibrary.Fonction.LogFile) Then TextBox1.Text = File.ReadAllText(SimulateurLibrary.Fonction.LogFile)
    End Sub

End Class

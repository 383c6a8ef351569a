''' <summary>
''' Entry point that runs the message loop until Form1 closes.
''' </summary>
Module Program
    Sub Main()
        Application.Run(New Form1)
    End Sub
End Module

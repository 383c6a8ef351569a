''' <summary>
''' Serializable record holding one data item's name, integer value and text, built by
''' DTCClass.exportDtctoList for each item.
''' </summary>
<Serializable()> _
Friend Class ExportDtc
    Public dataName As String
    Public dataValue As Integer
    Public datatext As String

    Public Sub New(ByVal newDataName As String, ByVal dataValue As Integer, ByVal datatext As String)
        Me.dataName = newDataName
        Me.datatext = datatext
        Me.dataValue = dataValue
    End Sub
End Class

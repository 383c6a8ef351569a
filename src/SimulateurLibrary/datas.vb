' Keeps data objects in a Hashtable keyed by dataName, and looking up a name that is not there
' yields Nothing.
Option Strict Off
Option Explicit On 

Public Class datas

    Private DataFonction As Hashtable

    Sub New()
        MyBase.New()
        Me.DataFonction = New Hashtable
    End Sub
    Public Sub add(ByVal d As data)
        ' Assigning through Item rather than Add lets a second object with the same name replace
        ' the first instead of throwing.
        Me.DataFonction.Item(d.dataName) = d
    End Sub
    Public Sub remove(ByVal d As data)
        Me.DataFonction.Remove(d.dataName)
    End Sub
    Public Sub remove(ByVal name As String)
        Me.DataFonction.Remove(name)
    End Sub
    Default Public Property item(ByVal name As String) As data
        Get
            item = DataFonction.Item(name)
        End Get
        Set(ByVal Value As data)
            ' Renames the stored object to its key, so a later remove(d) finds it.
            Value.dataName = name
            DataFonction.Item(name) = Value
        End Set
    End Property

    Public Function findDataByName(ByVal name As String) As data
        findDataByName = DataFonction.Item(name)
    End Function
    Public ReadOnly Property keys() As IEnumerable
        Get
            keys = DataFonction.Keys
        End Get
    End Property
    Function Values() As IEnumerable
        Values = DataFonction.Values
    End Function
End Class

' Keeps an ordered set of DTC records, each a datas collection, in a Hashtable keyed by position
' from 1. addDtc appends at Count+1, RemoveDtc renumbers the keys after a removal, and the move
' methods swap a record with its neighbour in enumeration order. udpateDtcDataPosition takes the
' data positions of the parent Requete, rebuilds the bytes of items that share octet 5 with a
' changed item, decodes them and writes the results into one record. The change-tracking lists are
' shared between that method and isDatainListDataChanged, and they are emptied when each update
' finishes.
Imports DDT2000BuilderLibXml

Public Class DTCClass
    ''' <summary>
    ''' Count of records, refreshed by addDtc and RemoveDtc; the move methods leave it unchanged
    ''' because they only swap records under existing keys.
    ''' </summary>
    Friend NumberDtc As Integer
    ''' <summary>
    ''' Maps integer position keys to datas records; the keys run 1..Count after each add and
    ''' remove.
    ''' </summary>
    Friend DTCList As Hashtable
    Friend FirstDTC As data
    ''' <summary>
    ''' Supplies the data position table read by udpateDtcDataPosition.
    ''' </summary>
    Friend ParentReq As Requete
    ''' <summary>
    ''' Names checked by isDatainListDataChanged; a name listed here stops a DataChange from being
    ''' queued in listdatachanged.
    ''' </summary>
    Friend DataInListDataChanged As ArrayList
    ''' <summary>
    ''' A name listed here blocks writing a decoded numeric value into the record.
    ''' </summary>
    Friend ModiedDatainList As ArrayList
    ''' <summary>
    ''' Numeric DataChange entries queued during one update.
    ''' </summary>
    Friend listdatachanged As ArrayList
    ''' <summary>
    ''' Text DataChange entries queued during one update.
    ''' </summary>
    Private DataListe As ArrayList

    Public Sub New(ByVal parent As Requete)
        Me.ParentReq = parent
        Me.DTCList = New Hashtable()
        Me.DataInListDataChanged = New ArrayList()
        Me.ModiedDatainList = New ArrayList()
        Me.listdatachanged = New ArrayList()
        Me.DataListe = New ArrayList()
    End Sub

    Public Sub addDtc(ByVal dataList As datas)
        ' The new key is the next position, so with three records the new one gets key 4.
        ' Hashtable.Add throws if that key already exists.
        Me.DTCList.Add(Me.DTCList.Count + 1, dataList)
        Me.NumberDtc = Me.DTCList.Count
    End Sub

    Public Sub RemoveDtc(ByVal value As datas)
        Dim enumerator As IDictionaryEnumerator = Me.DTCList.GetEnumerator()
        Dim key As Integer = 1
        Dim newList As New Hashtable()
        While enumerator.MoveNext()
            ' Matching is by reference, so a distinct datas with equal content is not removed.
            If enumerator.Value Is value Then
                Me.DTCList.Remove(enumerator.Key)
                Me.NumberDtc = Me.DTCList.Count
                ' Leaving right after Remove avoids advancing an enumerator over a table that has
                ' just changed, which would throw.
                Exit While
            End If
        End While
        ' Renumbers the remaining records to 1..Count in the order of their old keys, so the
        ' next addDtc key stays free.
        Dim oldKeys As New ArrayList(Me.DTCList.Keys)
        oldKeys.Sort()
        For Each oldKey As Integer In oldKeys
            newList.Add(key, Me.DTCList(oldKey))
            key += 1
        Next
        Me.DTCList = newList
    End Sub

    Public Function getDTCdatalist(ByVal Value As Integer) As datas
        Return CType(Me.DTCList(Value), datas)
    End Function

    Public Function getDTCValue() As Integer()
        ' Slots for records without a FirstDTC item stay 0, and the order follows the Hashtable's
        ' enumeration, which need not match key order.
        Dim values As Integer() = New Integer(Me.DTCList.Keys.Count - 1) {}
        Dim index As Integer = 0
        For Each dtcData As datas In Me.DTCList.Values
            Dim firstData As data = dtcData.findDataByName("FirstDTC")
            If firstData IsNot Nothing Then
                values(index) = firstData.getValue()
            End If
            index += 1
        Next
        Return values
    End Function

    Public ReadOnly Property keys() As IEnumerable
        Get
            Return Me.DTCList.Keys
        End Get
    End Property

    Public Function Values() As IEnumerable
        Return Me.DTCList.Values
    End Function

    Public Function moveDtcDown(ByVal value As datas) As Boolean
        Dim enumerator As IDictionaryEnumerator = Me.DTCList.GetEnumerator()
        enumerator.Reset()
        While enumerator.MoveNext()
            If enumerator.Value Is value Then
                Dim datas1 As datas = CType(enumerator.Value, datas)
                Dim Key1 As Object = enumerator.Key
                ' The partner is whatever entry the enumerator yields next, which for a Hashtable
                ' need not be the next key. If the match comes last, nothing moves and False is
                ' returned.
                If enumerator.MoveNext() Then
                    Dim datas2 As datas = CType(enumerator.Value, datas)
                    Dim Key2 As Object = enumerator.Key
                    ' Both keys are kept and only their records trade places, so the keys still
                    ' run 1..Count.
                    Me.DTCList.Remove(Key1)
                    Me.DTCList.Remove(Key2)
                    Me.DTCList.Add(Key1, datas2)
                    Me.DTCList.Add(Key2, datas1)
                    Return True
                End If
                Exit While
            End If
        End While
        Return False
    End Function

    Public Function moveDtcUp(ByVal value As datas) As Boolean
        Dim enumerator As IDictionaryEnumerator = Me.DTCList.GetEnumerator()
        enumerator.Reset()
        ' The first entry has no predecessor, so it can never be moved up. Matching starts
        ' with the second entry; an empty table moves nothing.
        If Not enumerator.MoveNext() Then Return False
        Dim Key1 As Object = enumerator.Key
        Dim datas1 As datas = CType(enumerator.Value, datas)
        While enumerator.MoveNext()
            If enumerator.Value Is value Then
                Dim datas2 As datas = CType(enumerator.Value, datas)
                Dim Key2 As Object = enumerator.Key
                If Key1 <> Key2 Then
                    Me.DTCList.Remove(Key1)
                    Me.DTCList.Remove(Key2)
                    Me.DTCList.Add(Key1, datas2)
                    Me.DTCList.Add(Key2, datas1)
                    Return True
                End If
            End If
            ' The current entry becomes the predecessor for the next comparison.
            Key1 = enumerator.Key
            datas1 = CType(enumerator.Value, datas)
        End While
        Return False
    End Function

    Public Function getKeyBydtcList(ByVal value As datas) As Integer
        Dim enumerator As IDictionaryEnumerator = Me.DTCList.GetEnumerator()
        enumerator.Reset()
        While enumerator.MoveNext()
            If enumerator.Value Is value Then
                Return CInt(enumerator.Key)
            End If
        End While
        ' 0 means not found, since keys start at 1.
        Return 0
    End Function

    Public Sub udpateDtcDataPosition(ByVal Dataname As String, ByVal dataChanged As data, ByVal dfirstbyte As Integer, ByVal dlen As Integer, ByVal doffset As Integer, ByVal DTCList As datas)
        ' Inside this method DTCList is the single record passed in, while Me.DTCList is the table
        ' of all records.
        Dim positionItems As DataPositionItems = Me.ParentReq.getDatapos()
        Dim changedPosition As DataPositionItem = positionItems.ItemName(Dataname)
        ' Only items narrower than a byte are passed on to their neighbours.
        If changedPosition.data.NumberBits > 7 Then
            Return
        End If
        For Each otherPosition As DataPositionItem In positionItems
            ' Candidates are the other items placed in octet 5.
            If otherPosition.dataName <> Dataname And otherPosition.StartOctet = 5 Then
                If otherPosition.StartBit + otherPosition.data.NumberBits <= changedPosition.StartBit + changedPosition.data.NumberBits Then
                    ' Together with the previous test, this keeps items that end at or before the
                    ' changed item's end and either start at or after its start or end exactly
                    ' where it ends. For a changed item at bit 2 with 4 bits, ending at 6, an item
                    ' at bit 3 with 2 bits is kept, while one at bit 0 with 2 bits is skipped.
                    If Not (otherPosition.StartBit < changedPosition.StartBit And otherPosition.data.NumberBits + otherPosition.StartBit < changedPosition.StartBit + changedPosition.data.NumberBits) Then
                        Dim buffer As Byte() = New Byte(Requete.byteCount(otherPosition.data.NumberBits, otherPosition.StartBit) - 1) {}
                        For index As Integer = otherPosition.StartOctet - 1 To otherPosition.StartOctet - 1 + Requete.byteCount(otherPosition.data.NumberBits, otherPosition.StartBit) - 1
                            ' Each byte of the buffer gets the changed item's whole value. The
                            ' index is shifted back by StartOctet-1 so the buffer starts at 0.
                            buffer(index - (otherPosition.StartOctet - 1)) = CByte(dataChanged.getValue())
                        Next
                        Dim mode As EndianMode
                        If Not otherPosition.LittleEndian Then
                            mode = EndianMode.Big
                        Else
                            mode = EndianMode.Little
                            If Not otherPosition.data.numerique Then
                                ' Little-endian text items have their byte order reversed here;
                                ' numeric items pass the mode to NumericDataFormat instead.
                                Array.Reverse(buffer)
                            End If
                        End If
                        If otherPosition.data.numerique Then
                            Dim value As Integer = New NumericDataFormat(otherPosition.StartBit, otherPosition.data.NumberBits, mode, otherPosition.data.Signe).ToInt(buffer)
                            ' The value is written only when a record is given, the name is not in
                            ' ModiedDatainList and the table holds at least one record.
                            If DTCList IsNot Nothing AndAlso (Not Me.ModiedDatainList.Contains(otherPosition.dataName) And Me.DTCList.Count > 0) Then
                                DTCList.findDataByName(otherPosition.dataName).setValue(value)
                            End If
                            If Not Me.isDatainListDataChanged(otherPosition.dataName) Then
                                Me.listdatachanged.Add(New DataChange(otherPosition.dataName, value))
                            End If
                        Else
                            ' Reads NumberBits/8 characters from the buffer.
                            Dim text As String = New AsciiDataFormat(0, CInt(otherPosition.data.NumberBits / 8)).Text(buffer)
                            If Not otherPosition.data.Ascii Then
                                text = ""
                                For index As Integer = 0 To buffer.Length - 1
                                    ' Each byte is written as two hex digits, for example 5
                                    ' becomes "05" and 26 becomes "1A".
                                    text = text & buffer(index).ToString("X2")
                                Next
                            End If
                            If Not otherPosition.data.Ascii And text.Length Mod 2 <> 0 Then
                                text &= "0"
                            End If
                            If DTCList IsNot Nothing Then DTCList.findDataByName(otherPosition.dataName).setText(text)
                            Me.DataListe.Add(New DataChange(otherPosition.dataName, text))
                        End If
                    End If
                End If
            End If
        Next
        ' The tracking lists are replaced with empty ones, so entries gathered here do not carry
        ' into the next call.
        Me.DataInListDataChanged = New ArrayList()
        Me.ModiedDatainList = New ArrayList()
        Me.listdatachanged = New ArrayList()
        Me.DataListe = New ArrayList()
    End Sub

    Public Function isDatainListDataChanged(ByVal name As String) As Boolean
        ' Sorting reorders the shared list in place before the equality lookup.
        Me.DataInListDataChanged.Sort()
        Return Me.DataInListDataChanged.Contains(name)
    End Function

    Public Function exportDtctoList() As ArrayList
        Dim records As New ArrayList()
        For Each dtcData As datas In Me.DTCList.Values
            Dim recordData As New ArrayList()
            ' Each record becomes its own inner list of ExportDtc entries, in the record's item
            ' order.
            For Each item As data In dtcData.Values()
                recordData.Add(New ExportDtc(item.dataName, item.getValue(), item.getText()))
            Next
            records.Add(recordData)
        Next
        Return records
    End Function
End Class

Imports DDT2000BuilderLibXml

''' <summary>
''' Edits the DTC records of a DTC request (17 FF 00): one row per record, in the order the answer
''' is built, showing its FirstDTC in hex; the data of the selected record; the selected data in a
''' DataModification.
''' </summary>
Public Class DTC_Control
    ''' <summary>
    ''' DTCListChanged is raised after a record is added, removed or moved; DataChanged is raised
    ''' after a data of a record is edited.
    ''' </summary>
    Public Event DTCListChanged()
    Public Event DataChanged()
    Private SelectedRequest As Requete
    Private Selectedfonction As Fonction

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Call init before the user acts on the lists or buttons, since every handler reads
    ''' SelectedRequest and ButtonAdd also reads Selectedfonction.
    ''' </summary>
    Public Sub init(ByVal request As Requete, ByVal ecuFunction As Fonction)
        SelectedRequest = request
        Selectedfonction = ecuFunction
        showDtcList(Nothing)
    End Sub

    ''' <summary>
    ''' Rebuilds the record list in DTCConf order and empties the data list and editor; the record
    ''' passed is selected again, and Nothing leaves no row selected.
    ''' </summary>
    Private Sub showDtcList(ByVal selected As datas)
        ListView1.Items.Clear()
        ListView2.Items.Clear()
        DataModification1.Visible = False
        For Each dtc As datas In SelectedRequest.DTCConf.Values
            Dim newItem As New ListViewItem(dtcText(dtc))
            newItem.Tag = dtc
            ListView1.Items.Add(newItem)
            If dtc Is selected Then newItem.Selected = True
        Next
    End Sub

    ''' <summary>
    ''' The hex text is left-padded to one digit per 4 bits: a 16-bit FirstDTC of 0x12A shows
    ''' "012A". A record without FirstDTC shows "----".
    ''' </summary>
    Private Shared Function dtcText(ByVal dtc As datas) As String
        Dim firstDtc As data = dtc.findDataByName("FirstDTC")
        If firstDtc Is Nothing Then Return "----"
        Return Hex(firstDtc.getValue).PadLeft(firstDtc.NumberBits \ 4, "0"c)
    End Function

    ''' <summary>
    ''' Numeric data show their raw value from getValue; any other data shows its text.
    ''' </summary>
    Private Shared Function dataText(ByVal d As data) As String
        If d.numerique Then Return d.getValue.ToString
        Return d.getText
    End Function

    ''' <summary>
    ''' The data list and editor are cleared before the empty-selection check, so a deselected
    ''' record leaves no stale data on screen.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ListView2.Items.Clear()
        DataModification1.Visible = False
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        For Each d As data In CType(ListView1.SelectedItems(0).Tag, datas).Values
            Dim newItem As New ListViewItem(d.dataName)
            newItem.SubItems.Add(dataText(d))
            newItem.Tag = d
            ListView2.Items.Add(newItem)
        Next
    End Sub

    Private Sub ListView2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged
        If ListView2.SelectedItems.Count = 0 Then Exit Sub
        DataModification1.Visible = True
        DataModification1.ShowDataModification(CType(ListView2.SelectedItems(0).Tag, data))
    End Sub

    ''' <summary>
    ''' The editor changes the record's own data object, so the matching cell is refreshed. The
    ''' record row is also recomputed, because the edited data may be its FirstDTC.
    ''' </summary>
    Private Sub DataModification1_DataChange(ByVal d As data) Handles DataModification1.DataChange
        For Each itm As ListViewItem In ListView2.Items
            If itm.Tag Is d Then itm.SubItems(1).Text = dataText(d)
        Next
        If ListView1.SelectedItems.Count > 0 Then ListView1.SelectedItems(0).Text = dtcText(CType(ListView1.SelectedItems(0).Tag, datas))
        RaiseEvent DataChanged()
    End Sub

    Private Sub ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        ' The new record holds its own copy of each data of the answer, with the ECU's current values.
        Dim dtc As New datas
        For Each itm As DataPositionItem In SelectedRequest.getDatapos
            ' Each data is a clone found by name in the ECU's data, so later edits to the record
            ' leave the ECU's values unchanged; the record keeps the request's data-position
            ' order.
            dtc.add(CType(Selectedfonction.donnees.findDataByName(itm.dataName).clone(), data))
        Next
        SelectedRequest.DTCConf.addDtc(dtc)
        showDtcList(dtc)
        RaiseEvent DTCListChanged()
    End Sub

    Private Sub ButtonRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRemove.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        SelectedRequest.DTCConf.RemoveDtc(CType(ListView1.SelectedItems(0).Tag, datas))
        showDtcList(Nothing)
        RaiseEvent DTCListChanged()
    End Sub

    ''' <summary>
    ''' ButtonUp and ButtonDown share this handler, and sender chooses the direction.
    ''' </summary>
    Private Sub ButtonUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUp.Click, ButtonDown.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim dtc As datas = CType(ListView1.SelectedItems(0).Tag, datas)
        Dim moved As Boolean
        If sender Is ButtonUp Then
            moved = SelectedRequest.DTCConf.moveDtcUp(dtc)
        Else
            moved = SelectedRequest.DTCConf.moveDtcDown(dtc)
        End If
        ' The list is rebuilt and the event raised only when DTCConf reports that the record
        ' moved.
        If moved Then
            showDtcList(dtc)
            RaiseEvent DTCListChanged()
        End If
    End Sub
End Class

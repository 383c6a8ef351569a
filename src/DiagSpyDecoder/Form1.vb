' Decodes recorded diagnostic bus traces in a Windows Forms window. Opening a trace lists every
' recorded CAN id and the K line with timing and counts. Selecting one of them rebuilds the raw
' frame list, and selecting a raw row decodes its bytes field by field in the decode list.
' Form1_Load must run first: it reads registry settings, loads the function addressing that names
' ids, and builds the fixed byte layouts, and only then enables the open-trace menu item.
' DisplayIdDetail reassembles multi-frame messages into payloads, colours requests green and
' replies yellow, and loads per-ECU descriptions through FindEcuHref or the database selector.
' ClearDisplay detaches both raw-row handlers before each rebuild, so exactly one,
' DiagnosticRowHandler or MessageSetRowHandler, serves the id shown.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports DDT2000dbMgr
Imports Microsoft.Win32

''' <summary>
''' The form keeps the loaded trace, the addressing tables, the ECU descriptions and the byte
''' layouts as shared state. Every handler below reads that state, so the order is load settings,
''' open a trace, select an id, then select a raw row.
''' </summary>
Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Per-user registry path and value names that the installation reader below uses for the
    ''' server name and the data server install setting.
    ''' </summary>
    Const C_DDTREG_DDTROOT = "Software\VB and VBA Program Settings\DDT\"
    Const C_DDTREG_GENERAL = "General"
    Const C_DDTREG_SERVERNAME = "ServerName"
    Const C_DDTREG_DATASERVERINSTALL = "DDT2000 Data InstallServer"

    ''' <summary>
    ''' Machine-wide registry path and value names. In no-web mode the install folder value is
    ''' stored as the server name.
    ''' </summary>
    Const C_DDTREG_LM_DDTROOT = "Software\Jalberex\DDT\"
    Const C_DDTREG_LM_VERSION = "Version"
    Const C_DDTREG_LM_FOLDER = "InstallFolder"
    Const C_DDTREG_LM_DoNotUseWeb = "DoNotUseWeb"

    Const C_DDTREG_LM_LICENSETO = "LicenseTo"
    Const C_DDTREG_LM_EXPIREDATE = "ExpireDate"

    ''' <summary>
    ''' In no-web mode an empty supplier name lets Form1_Load pass the data server install setting
    ''' to the database selector.
    ''' </summary>
    Const C_DDTREG_LM_SUPPLIERNAME = "SupplierName"
    ''' <summary>
    ''' Settings filled from the registry by the installation reader. Each becomes an empty string
    ''' when its value is missing.
    ''' </summary>
    Dim DDT_ServerName As String
    Dim DDT_DoNotUseWeb As Boolean
    Dim DDT_LicenseTo As String
    Dim DDT_ExpirationDate As String
    Dim DDT_SetupVersion As String
    Dim DDT_DataServerInstall As String
    Dim DDT_SupplierName As String
    ''' <summary>
    ''' Maps a baud rate to a list. Form1_Load seeds a single entry keyed 500000 that holds an empty
    ''' list.
    ''' </summary>
    Private CANMessageSets As Collections.Hashtable
    ''' <summary>
    ''' Last baud rate recorded by SetCANSpeed. It starts at 0, so the first trace opened always
    ''' stores its rate.
    ''' </summary>
    Private CurrentCANBaudrate As Integer
    Private IdItems As Collections.Hashtable 'Map between traces Ids & ListViewIdsEntry
    ''' <summary>
    ''' Trace parsed by MenuItem2_Click. DisplayIdDetail reads its events, its per-id statistics and
    ''' its start time, so no detail view can be built before a trace is open.
    ''' </summary>
    Private tr As DiagSpyTrace

    ''' <summary>
    ''' ECU description for the id currently shown. DisplayIdDetail sets it from the first
    ''' reassembled message that has one, or from the function address. ClearDisplay resets it.
    ''' DiagnosticRowHandler searches it when no built-in layout fits a payload.
    ''' </summary>
    Private DiagTarget As Xml.XPath.XPathNavigator
    ''' <summary>
    ''' ECU descriptions keyed by function address. Form1_Load gives each known address a Nothing
    ''' placeholder, which FindEcuHref lookups or the database selector fill in later.
    ''' </summary>
    Private DiagTargets As DiagnosticTargets
    ''' <summary>
    ''' Function addressing from the project file. It is looked up by CAN id, giving a
    ''' DiagReference, and by function name, giving a DiagInfos that holds the request and reply
    ''' ids.
    ''' </summary>
    Private Addresses As DiagOnCANAddressing
    ''' <summary>
    ''' Frame definitions for plain CAN ids. The set stays empty until a CAN database is chosen in
    ''' the selector.
    ''' </summary>
    Private CANFrames As CANMessageSet

    ''' <summary>
    ''' Built-in byte layouts, all created in Form1_Load. DiagnosticRowHandler picks one of them
    ''' from the first payload bytes and whether the row is a request or a reply.
    ''' </summary>
    Private KWPNegativeReply As BufferDescription

    Private IdentRequestFormat As BufferDescription
    Private IdentFormat As BufferDescription
    Private DownloadFormat As BufferDescription
    Private WriteHistoFormat As BufferDescription
    Private LogFormat As BufferDescription
    Private SecurityAccessFormat As BufferDescription
    Private RoutineRequestFormat As BufferDescription
    Private RoutineReplyFormat As BufferDescription
    ''' <summary>
    ''' Identification fields that IdentFormat shares. FindEcuHref reads them to search the database
    ''' for a matching ECU description.
    ''' </summary>
    Private IdentFormats As BufferDescription

    ''' <summary>
    ''' Last sorted column and direction for each list. A second click on the same column flips the
    ''' direction.
    ''' </summary>
    Private listView1SortCol As Integer
    Private listView1SortOrder As Boolean
    Private listViewRawSortCol As Integer
    Private listViewRawSortOrder As Boolean
    Private listViewDecodeSortCol As Integer
    Private listViewDecodeSortOrder As Boolean
    ' True while the raw list holds the frames of a plain CAN message, whose rows
    ' MessageSetRowHandler decodes.
    Private RawRowsAreMessageSet As Boolean

    ''' <summary>
    ''' Every XML file in this form is opened here, so DTD declarations are ignored rather than
    ''' processed. Callers close the reader once an XPathDocument has been loaded from it.
    ''' </summary>
    Private Function OpenXmlReader(ByVal url As String) As XmlTextReader
        Dim reader As New XmlTextReader(url)
        reader.DtdProcessing = DtdProcessing.Ignore
        Return reader
    End Function

    ''' <summary>
    ''' Opens a trace, clears all three lists and builds one summary row per recorded id, plus a K
    ''' row when K-line traffic was detected. Columns hold the decimal id, the four-digit hex id,
    ''' the first and last time in seconds from trace start, the frame count, then name, direction
    ''' and ECU or set name. For example, id 14 first seen 1.5 s after start shows "14", "000E" and
    ''' "1.500". Errors go to a message box, and the stream is closed in every case.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        If OpenFileDialog1.ShowDialog <> DialogResult.OK Then Exit Sub

        Dim FileStream As System.IO.Stream
        Dim hexaId As String
        Dim lv As ListViewItem
        ' Rows are collected in an array and added with one AddRange, so the list is not redrawn
        ' once per row.
        Dim ListItems(-1) As ListViewItem
        Dim itemCount As Integer
        Dim stat As StatData
        Dim i As Integer

        Try
            Me.ListView1.Items.Clear()
            Me.ListViewRaw.Items.Clear()
            Me.ListViewDecode.Items.Clear()
            Me.Cursor = Cursors.WaitCursor
            Me.Refresh()

            FileStream = OpenFileDialog1.OpenFile
            tr = New DiagSpyTrace(FileStream)
            Me.SetCANSpeed(tr.CANBaudRate)
            ' IdItems is rebuilt for each trace, mapping every id to its summary row.
            Me.IdItems = New Collections.Hashtable

            ' The array is sized exactly to the number of ids. The K row grows it by one below.
            ReDim ListItems(tr.Ids.Count - 1)
            For Each i In tr.Ids.Keys()
                '1st append Id & range to ListView
                lv = New ListViewItem(i.ToString()) 'Decimal Value
                With lv 'Hex Value
                    hexaId = String.Format("{0:X4}", i)
                    .SubItems.Add(hexaId)
                    stat = tr.Ids.Item(i)
                    .SubItems.Add(stat.FirstTime.Subtract(tr.StartTime).TotalSeconds.ToString("0.000"))
                    .SubItems.Add(stat.LastTime.Subtract(tr.StartTime).TotalSeconds.ToString("0.000"))
                    .SubItems.Add(stat.Count.ToString())
                    'Then decorate if found
                    Dim df As DiagReference
                    ' Ids 14, 13 and 3 get fixed labels before any address or frame lookup, so a
                    ' matching address entry never relabels them. DisplayIdDetail decodes ids 14
                    ' and 13 with their own framing.
                    If i = 14 Then 'Injection
                        df = New DiagReference(122, "Injection (Hybrid)", True)
                        .SubItems.Add(df.FunctionName)
                        .SubItems.Add(CStr(df.IsRequest))
                        .SubItems.Add("")
                    ElseIf i = 13 Then 'BVA
                        df = New DiagReference(110, "BVA (Hybrid)", True)
                        .SubItems.Add(df.FunctionName)
                        .SubItems.Add(CStr(df.IsRequest))
                        .SubItems.Add("")
                    ElseIf i = 3 Then 'Hybrid programming
                        .SubItems.Add("Hybrid programming")
                        .SubItems.Add(CStr(False))
                        .SubItems.Add("")
                    ElseIf Me.Addresses.ContainsKey(i) Then
                        ' Addressed diagnostic ids show the function name, a direction derived
                        ' from IsRequest, and the ECU name for the function's address.
                        Dim df1 As DiagReference
                        df1 = Me.Addresses.Item(i)
                        .SubItems.Add(df1.FunctionName)
                        .SubItems.Add(CStr(IIf(df1.IsRequest, "Tool->Ecu", "Ecu->Tool")))
                        .SubItems.Add(Me.DiagTargets.EcuName(df1.Address))
                    ElseIf Me.CANFrames.ContainsKey(i) Then
                        ' Plain CAN ids defined in the loaded frame set show the frame's Name
                        ' attribute and the name of the set.
                        Dim frame As XPathNavigator
                        Dim frameName As String
                        frame = Me.CANFrames.Item(i)
                        frameName = CStr(frame.Evaluate("string(@Name)"))
                        .SubItems.Add(frameName)
                        .SubItems.Add("")
                        .SubItems.Add(Me.CANFrames.Name)
                    Else
                        ' Unknown ids still get three empty columns, so every summary row has the
                        ' same column count for UpdateListViewEcu and the sorters.
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                    End If
                End With
                Me.IdItems.Add(i, lv)

                ListItems(itemCount) = lv
                itemCount += 1
            Next
            ''Add Tester Present Detection of K
            If Not tr.Kstats Is Nothing Then
                ' The K row has no hex id and no labels. Its count column later sizes the raw list
                ' when DisplayIdDetail shows K-line bytes.
                lv = New ListViewItem("K")
                With lv
                    .SubItems.Add("")
                    .SubItems.Add(tr.Kstats.FirstTime.Subtract(tr.StartTime).TotalSeconds().ToString("0.000"))
                    .SubItems.Add(tr.Kstats.LastTime.Subtract(tr.StartTime).TotalSeconds().ToString("0.000"))
                    .SubItems.Add(tr.Kstats.Count.ToString())
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                End With

                ' ReDim Preserve to the current Length adds exactly one slot, for the K row.
                ReDim Preserve ListItems(ListItems.Length)
                ListItems(itemCount) = lv
                itemCount += 1

            End If
            Me.ListView1.Items.AddRange(ListItems)

        Catch ex As Exception
            ' The cursor is reset before the message box so the box does not appear under a wait
            ' cursor.
            Me.Cursor = Cursors.Default
            MsgBox(ex.ToString())
        Finally
            If Not FileStream Is Nothing Then FileStream.Close()
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Relabels the name and info columns of the summary rows after the ECU descriptions or the CAN
    ''' frame set change, so the labels follow the databases currently loaded.
    ''' </summary>
    Private Sub UpdateListViewEcu()
        Dim lv As ListViewItem
        Dim Id As Integer

        For Each lv In Me.ListView1.Items

            With lv

                ' The K row has no numeric Id, and CInt on it would throw. Ids 14, 13 and 3 keep the
                ' labels that MenuItem2_Click gives them over any address or frame.
                If .Text = "K" Or .Text = "14" Or .Text = "13" Or .Text = "3" Then
                    Continue For
                End If

                ' Both columns are blanked first, so an id that no longer matches anything loses
                ' its old label.
                .SubItems(IdInfo.Index).Text = ""
                .SubItems(IdName.Index).Text = ""
                Id = CInt(.Text)
                If Me.Addresses.ContainsKey(Id) Then
                    Dim df As DiagReference
                    df = Me.Addresses.Item(Id)
                    .SubItems(IdName.Index).Text = df.FunctionName
                    .SubItems(IdInfo.Index).Text = Me.DiagTargets.EcuName(df.Address)
                ElseIf Me.CANFrames.ContainsKey(Id) Then
                    Dim frame As XPathNavigator
                    frame = Me.CANFrames.Item(Id)
                    .SubItems(IdName.Index).Text = CStr(frame.Evaluate("string(@Name)"))
                    .SubItems(IdInfo.Index).Text = Me.CANFrames.Name
                End If
            End With
        Next
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' Losing the selection empties both detail lists. Selecting a row rebuilds them for that
        ' id.
        If Me.ListView1.SelectedItems.Count = 0 Then
            Me.ClearDisplay()
            Exit Sub
        End If
        Me.DisplayIdDetail(Me.ListView1.SelectedItems.Item(0))
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' A click on the sorted column reverses it. Any other column starts ascending.
        If e.Column = Me.listView1SortCol Then
            ' Reverse the current sort direction for this column.
            Me.listView1SortOrder = Not Me.listView1SortOrder
        Else
            ' Sort the new column in ascending order.
            Me.listView1SortOrder = True
            Me.listView1SortCol = e.Column
        End If

        ' Set the ListViewItemSorter property to a new ListViewItemComparer
        ' object.

        Select Case e.Column
            ' The id and count columns compare as integers and the time columns as doubles,
            ' because text order would put "10.000" before "9.000". All other columns compare as
            ' text.
            Case Me.Id.Index, Me.IdCount.Index
                Me.ListView1.ListViewItemSorter = New ListViewItemIntegerComparer(e.Column, Me.listView1SortOrder)
            Case Me.IdFirst.Index, Me.IdLast.Index
                Me.ListView1.ListViewItemSorter = New ListViewItemDoubleComparer(e.Column, Me.listView1SortOrder)
            Case Else
                Me.ListView1.ListViewItemSorter = New ListViewItemComparer(e.Column, Me.listView1SortOrder)
        End Select
        ' Perform the sort with these new sort options.
        Me.ListView1.Sort()
    End Sub


    ''' <summary>
    ''' Builds the decode list for a plain CAN id from the DataItem children of the frame's Received
    ''' element, and shows the frame name in the caption. The selected raw row's data is decoded
    ''' against these items by MessageSetRowHandler.
    ''' </summary>
    Private Function SetCANDataFormat(ByVal i As Integer) As BufferDescription
        Dim res As BufferDescription
        If Me.CANFrames.ContainsKey(i) Then
            Dim frame As XPathNavigator

            frame = Me.CANFrames.Item(i)

            Me.Text = String.Format("Diag Spy Decoder - {0}", frame.Evaluate("string(@Name)"))
            res = Me.SetDataFormats(frame.Select("*[local-name()='Received']/*[local-name()='DataItem']"))
        Else
            ' An id missing from the frame set gets a hex caption, for example 291 gives "&H123",
            ' and an empty decode list.
            Me.Text = String.Format("Diag Spy Decoder - &H{0}", Hex(i))
            res = Me.SetDataFormats()
        End If
        Return res
    End Function

    ''' <summary>
    ''' Fills the decode list with one row per field of Formats. Each row stores its DataFormat in
    ''' Tag for the row handlers to decode with. The value and number columns start empty, and the
    ''' unit column comes from the format.
    ''' </summary>
    Private Sub SetDataFormats(ByVal Formats As BufferDescription)
        ' For an empty description the array has length 0, and the AddRange guard below skips it.
        Dim ListItems(Formats.count - 1) As ListViewItem
        Dim i As Integer = 0
        Dim Format As DataFormat
        Dim name As String
        Dim li As ListViewItem

        For Each name In Formats.Keys
            Format = Formats(name)
            li = New ListViewItem(name)
            li.Tag = Format
            ListItems(i) = li
            With li
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add(Format.Unit)
            End With
            i += 1
        Next
        Me.ListViewDecode.Items.Clear()
        If ListItems.Length <> 0 Then Me.ListViewDecode.Items.AddRange(ListItems)
    End Sub

    ''' <summary>
    ''' Turns DataItem nodes into a BufferDescription keyed by each node's Name attribute and
    ''' displays it. With no iterator it only clears the decode list and returns an empty
    ''' description, which is how callers show "no layout".
    ''' </summary>
    Private Function SetDataFormats(Optional ByVal xit As XPath.XPathNodeIterator = Nothing) As BufferDescription
        Dim res As New BufferDescription
        If xit Is Nothing Then
            Me.ListViewDecode.Items.Clear()
            Return res
        End If
        While xit.MoveNext
            Dim xpn As XPath.XPathNavigator
            Dim itemName As String
            xpn = xit.Current
            itemName = CStr(xpn.Evaluate("string(@Name)"))
            ' A failing Add is reported and only that item is left out. The loop carries on with
            ' the remaining nodes.
            Try
                res.Add(itemName, xpn)
            Catch ex As Exception
                MsgBox(ex.ToString())
            End Try
        End While
        Me.SetDataFormats(res)
        Return res
    End Function

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ''get last trace root folder
        Try
            ' The trace dialog opens in the Documents folder unless the per-user traces key holds
            ' a non-empty PathName. Any registry failure keeps the Documents default.
            OpenFileDialog1.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            Dim tmpRegKey As RegistryKey
            Dim RegValue As String

            tmpRegKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\VB and VBA Program Settings\\DDT\\Spy\\Traces", _
                                                  False)
            If Not tmpRegKey Is Nothing Then
                RegValue = CType(tmpRegKey.GetValue("PathName", ""), String)
                If RegValue <> "" Then
                    Me.OpenFileDialog1.InitialDirectory = RegValue
                End If
            End If
        Catch ex As Exception

        End Try


        ' Fills the server, license and install settings. The server name gets a fixed default
        ' below when the registry gave none.
        DDTGetInstallationInformation()

        ''KEEP PARAMS DEFAULT IF REGISTRY DO NOT CONTAIN THEM


        'Worldserver NAME
        If DDT_ServerName = "" Then DDT_ServerName = "http://ddt-server.example/DDT2000"

        ' s is the data server install setting handed to the selector, or empty. In no-web mode it
        ' is passed only when no supplier name is set. In web mode it is passed only when the
        ' server name parses as a file URI, and a server name that fails to parse as a Uri also
        ' keeps it.
        Dim s As String
        '--------------------------
        If DDT_DoNotUseWeb Then
            'force default value when not empty
            If DDT_SupplierName = "" Then
                s = DDT_DataServerInstall
            Else
                s = ""
            End If
        Else
            '----------
            s = DDT_DataServerInstall
            ' Uri throws on text that is not an absolute URI. The empty Catch then leaves s as the
            ' install setting.
            Try
                Dim u As New Uri(DDT_ServerName)
                If u.Scheme <> "file" Then
                    s = ""
                End If
            Catch ex As Exception

            End Try

        End If


        ' The selector needs these parameters before CurrentProjectAddressing can be read below.
        Me.D2kDatabaseSelector1.InitParameters(DDT_ServerName, "parameters.xml", DDT_LicenseTo, s)


        Dim xi As Integer


        Try

            Me.Refresh()
            Cursor = Cursors.WaitCursor

            ' The project addressing file lists Function elements. Matching on local-name() lets
            ' the XPath work whatever namespace the file declares.
            Dim xr As XmlTextReader = Me.OpenXmlReader(Me.D2kDatabaseSelector1.CurrentProjectAddressing.ToString())
            Dim xt As New XPathDocument(xr)
            xr.Close()
            Dim xpn As XPathNavigator = xt.CreateNavigator

            Dim xs As String = "/*[local-name()='Functions']/*[local-name()='Function']"

            ' Addresses is filled from the Function elements. From then on it can be asked about
            ' both CAN ids and function names.
            Me.Addresses = New DiagOnCANAddressing(xpn.Select(xs))
            Me.DiagTargets = New DiagnosticTargets

            Dim fnn As String
            Dim df As DiagInfos
            ' Every function address gets a Nothing entry, so a known address without a loaded
            ' description can be told apart. An Add failure is reported for that address and the
            ' loop goes on.
            For Each fnn In Me.Addresses.FunctionNames()
                df = Me.Addresses.Item(fnn)

                Try
                    Me.DiagTargets.Add(df.Address, Nothing)
                Catch ex As Exception
                    MsgBox("Add address " & df.Address & " error" & vbCrLf & ex.ToString())
                End Try

            Next
            ' Starts with an empty frame set and a single baud-rate entry. A CAN database chosen
            ' later in the selector replaces CANFrames.
            Me.CANFrames = New CANMessageSet
            Me.CANMessageSets = New Hashtable
            Dim CANMSetDummy As New ArrayList
            Me.CANMessageSets.Add(500000, CANMSetDummy)

            ''get the software info from ecu - same as on the BVA or Flash ecu
            Me.IdentFormats = New BufferDescription()
            ' Identification fields of ECU ident replies. FindEcuHref reads them from a 26-byte
            ' buffer.
            Me.IdentFormats.Add("VDiag", New NumericDataFormat(56, 8, EndianMode.Little, False))
            Me.IdentFormats.Add("Supplier", New AsciiDataFormat(8, 3))
            Me.IdentFormats.Add("Soft", New DataFormat(16, 2))
            Me.IdentFormats.Add("Version", New DataFormat(18, 2))

            ' Zone number mapping. 0 shows "0", 1 to 6 show "N-6" down to "N-1" (for xi = 2 the
            ' label is "N-5"), and 7 shows "N".
            Dim zn As New EnumeratedDataFormat(9, 3, EndianMode.Little, False)
            zn.Add(0, "0")
            For xi = 1 To 6
                zn.Add(xi, String.Format("N-{0}", 7 - xi))
            Next
            zn.Add(7, "N")

            Me.IdentRequestFormat = New BufferDescription()
            Me.IdentRequestFormat.Add("Zone#", zn)

            ' The ident reply layout reuses the same DataFormat objects as IdentFormats, adding
            ' the zone and the order, hardware and tuning references.
            Me.IdentFormat = New BufferDescription()
            For Each s In Me.IdentFormats.Keys
                Dim df1 As DataFormat
                df1 = Me.IdentFormats(s)
                Me.IdentFormat.Add(s, df1)
            Next
            Me.IdentFormat.Add("Zone#", zn)
            Me.IdentFormat.Add("Order Number", New DataFormat(2, 5))
            Me.IdentFormat.Add("Hardware Reference", New DataFormat(11, 5))
            Me.IdentFormat.Add("Tuning", New DataFormat(20, 2))

            ' Download request layout: a logical marker whose known values are named, a big-endian
            ' address and a byte count.
            Me.DownloadFormat = New BufferDescription()
            Dim lmk As New EnumeratedDataFormat(8, 8, EndianMode.Little, False)
            lmk.Add(&H81, "Tuning")
            lmk.Add(&H82, "Global")
            lmk.Add(&H83, "Log Zone")
            lmk.Add(&H88, "App Key")
            Me.DownloadFormat.Add("Logical Marker", lmk)
            Me.DownloadFormat.Add("Address", New NumericDataFormat(16, 24, EndianMode.Big, False))
            Me.DownloadFormat.Add("Byte Count", New NumericDataFormat(40, 8, EndianMode.Little, False))

            ' The write layout keeps every download field. Its ident fields lie farther in than
            ' their IdentFormats counterparts (VDiag 88 vs 56, Supplier 12 vs 8, Soft 20 vs 16,
            ' Version 22 vs 18), matching the 4-byte offset FindEcuHref copies from for the same
            ' request.
            Me.WriteHistoFormat = New BufferDescription()

            For Each s In Me.DownloadFormat.Keys
                Me.WriteHistoFormat.Add(s, Me.DownloadFormat(s))
            Next

            Me.WriteHistoFormat.Add("Order Number", New DataFormat(6, 5))
            Me.WriteHistoFormat.Add("VDiag", New NumericDataFormat(88, 8, EndianMode.Little, False))
            Me.WriteHistoFormat.Add("Supplier", New AsciiDataFormat(12, 3))
            Me.WriteHistoFormat.Add("Hardware Reference", New DataFormat(15, 5))
            Me.WriteHistoFormat.Add("Soft", New DataFormat(20, 2))
            Me.WriteHistoFormat.Add("Version", New DataFormat(22, 2))
            Me.WriteHistoFormat.Add("Tuning", New DataFormat(24, 2))

            ' Programming log reply layout, shown for ident-style replies whose second byte is
            ' odd.
            Me.LogFormat = New BufferDescription()
            Me.LogFormat.Add("Zone#", zn)
            Me.LogFormat.Add("Approval Number", New DataFormat(2, 5))
            Me.LogFormat.Add("Prog. Site", New AsciiDataFormat(7, 5))
            Me.LogFormat.Add("Prog. Tool", New AsciiDataFormat(12, 5))
            Me.LogFormat.Add("Prog. #", New NumericDataFormat(136, 8, EndianMode.Little, False))
            Me.LogFormat.Add("Prog. date AAMMYY", New DataFormat(18, 3))
            Me.LogFormat.Add("Reserved", New DataFormat(21, 2))
            Me.LogFormat.Add("Marker", New DataFormat(23, 1))
            Me.LogFormat.Add("CRC", New DataFormat(24, 2))

            ' One layout serves both security access requests and replies.
            Me.SecurityAccessFormat = New BufferDescription()
            Dim Seed As New EnumeratedDataFormat(8, 8, EndianMode.Little, False)
            Seed.Add(&H81, "SA#1")
            Seed.Add(&H82, "SA#2")
            Me.SecurityAccessFormat.Add("SA#", Seed)
            Me.SecurityAccessFormat.Add("Key", New DataFormat(2, 4))


            'offset A1
            Me.RoutineRequestFormat = New BufferDescription()
            ' The routine enumeration is shared by the request and reply layouts, so both name the
            ' same routines.
            Dim srid As New EnumeratedDataFormat(8, 8, EndianMode.Little, False)
            srid.Add(&H81, "Erasing")
            srid.Add(&H82, "Control")

            Dim cmd As New EnumeratedDataFormat(16, 8, EndianMode.Little, False)
            cmd.Add(&H0, "StartRoutine")
            cmd.Add(&H1, "Routine Status")
            cmd.Add(&H81, "Start Tuning Erasing")
            cmd.Add(&H82, "Start Global Erasing")

            Me.RoutineRequestFormat.Add("Routine", srid)
            Me.RoutineRequestFormat.Add("Command", cmd)

            Me.RoutineReplyFormat = New BufferDescription()

            Dim sst As New EnumeratedDataFormat(16, 8, EndianMode.Little, False)
            sst.Add(&H0, "Not Started")
            sst.Add(&H1, "Running")
            sst.Add(&H2, "Done - OK")

            Me.RoutineReplyFormat.Add("Routine", srid)
            Me.RoutineReplyFormat.Add("Status", sst)

            ' Negative reply layout, showing only the named error code.
            Me.KWPNegativeReply = New BufferDescription()
            Dim KWPErrorCode As New EnumeratedDataFormat(16, 8, EndianMode.Little, False)
            KWPErrorCode.Add(&H11, "Unsupported service")
            KWPErrorCode.Add(&H12, "Invalid parameter")
            KWPErrorCode.Add(&H22, "Missing execution conditions requirement")
            KWPErrorCode.Add(&H80, "Not in the current session")

            Me.KWPNegativeReply.Add("ErrorCode", KWPErrorCode)

            ' Opening a trace stays disabled unless every step above succeeds, since
            ' MenuItem2_Click reads Addresses, DiagTargets and CANFrames.
            Me.MenuItem2.Enabled = True
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            MsgBox(ex.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Decodes the selected raw row of a diagnostic view. It chooses a layout from the payload's
    ''' first bytes and the request/reply colour, falls back to the ECU description, then fills each
    ''' decode row from the payload bytes.
    ''' </summary>
    Private Sub DiagnosticRowHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        If ListViewRaw.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim b As Byte()
        Dim item As ListViewItem
        item = ListViewRaw.SelectedItems(0)
        ' Rows with fewer than three columns are bytes or frames that did not start a reassembled
        ' message, so they carry no payload to decode.
        If item.SubItems.Count < 3 Then
            Me.Text = "Diag Spy Decoder"
            Me.SetDataFormats()
            Exit Sub
        End If
        ' The payload column holds the reassembled message in hex. b holds its bytes, so b(0) is
        ' the service byte that picks the layout.
        b = Hexadecimal.FromHex(item.SubItems(Me.timeDiag.Index).Text)

        Try
            With item
                ' LightGreen on the payload cell marks a request and LightYellow a reply, as set
                ' by DisplayIdDetail. Each length test comes before the byte it reads.
                If .SubItems(Me.timeDiag.Index).BackColor.Equals(Color.LightGreen) Then
                    'was a resquest => display the resquest format
                    If b.Length >= 1 AndAlso b(0) = &H34 Then
                        ' A download request whose second byte is &H83 uses the longer write
                        ' layout. Any other download request uses the plain download layout.
                        If b.Length >= 2 AndAlso b(1) = &H83 Then
                            Me.Text = "Diag Spy Decoder - Download"
                            Me.SetDataFormats(Me.WriteHistoFormat)
                        Else
                            Me.Text = "Diag Spy Decoder - Download"
                            Me.SetDataFormats(Me.DownloadFormat)
                        End If
                    ElseIf b.Length >= 2 AndAlso ((b(0) = &H21) And b(1) >= &HF0 And ((b(1) And 1) = 0)) Then
                        Me.Text = "Diag Spy Decoder - Programming Ident Info"
                        Me.SetDataFormats(Me.IdentRequestFormat)
                    ElseIf b.Length >= 2 AndAlso ((b(0) = &H21) And b(1) >= &HF0 And ((b(1) And 1) = 1)) Then
                        Me.Text = "Diag Spy Decoder - Programming Log Info"
                        Me.SetDataFormats(Me.IdentRequestFormat)
                    ElseIf b.Length >= 1 AndAlso b(0) = &H27 Then
                        Me.Text = "Diag Spy Decoder - SecurityAccess"
                        Me.SetDataFormats(Me.SecurityAccessFormat)
                    ElseIf b.Length >= 3 AndAlso b(0) = &H31 Then
                        Me.Text = "Diag Spy Decoder - Routine Request"
                        Me.SetDataFormats(Me.RoutineRequestFormat)
                    Else
                        Me.Text = "Diag Spy Decoder"
                        Me.SetDataFormats()
                    End If
                ElseIf .SubItems(Me.timeDiag.Index).BackColor.Equals(Color.LightYellow) Then
                    'was a reply =. display reply format
                    If b.Length >= 1 AndAlso b(0) = &H7F Then
                        ' Replies mirror the requests: &H7F shows the error code, and &H61 splits
                        ' on the same even/odd rule into the full ident and log layouts.
                        Me.Text = "Diag Spy Decoder - Negative reply"
                        Me.SetDataFormats(Me.KWPNegativeReply)
                    ElseIf b.Length >= 2 AndAlso ((b(0) = &H61) And b(1) >= &HF0 And ((b(1) And 1) = 0)) Then
                        Me.Text = "Diag Spy Decoder - Programming Ident Info"
                        Me.SetDataFormats(Me.IdentFormat)
                    ElseIf b.Length >= 2 AndAlso ((b(0) = &H61) And b(1) >= &HF0 And ((b(1) And 1) = 1)) Then
                        Me.Text = "Diag Spy Decoder - Programming Log Info"
                        Me.SetDataFormats(Me.LogFormat)
                    ElseIf b.Length >= 1 AndAlso b(0) = &H67 Then
                        Me.Text = "Diag Spy Decoder - SecurityAccess"
                        Me.SetDataFormats(Me.SecurityAccessFormat)
                    ElseIf b.Length >= 3 AndAlso b(0) = &H71 Then
                        Me.Text = "Diag Spy Decoder - Routine Status"
                        Me.SetDataFormats(Me.RoutineReplyFormat)
                    Else
                        Me.Text = "Diag Spy Decoder"
                        Me.SetDataFormats()
                    End If
                Else
                    Me.Text = "Diag Spy Decoder"
                    Me.SetDataFormats()
                End If

                ' When no built-in layout applied, the current ECU description is searched. For a
                ' request the search needs a Sent element whose SentBytes text equals the payload
                ' hex exactly, so a partial match never hits.
                If Me.ListViewDecode.Items.Count = 0 AndAlso Not Me.DiagTarget Is Nothing Then
                    'List empty, look for a matching ecu dialog
                    If .SubItems(Me.timeDiag.Index).BackColor.Equals(Color.LightGreen) Then
                        Dim sentHex As String
                        Dim ecuWhere As String
                        Dim matches As XPathNodeIterator
                        sentHex = Hexadecimal.ToHex(b)
                        ecuWhere = String.Format("/*/*/*[local-name()='Requests']/*[local-name()='Request']/*[local-name()='Sent'][*[local-name()='SentBytes']/text()='{0}']", sentHex)

                        matches = Me.DiagTarget.Select(ecuWhere)
                        If matches.MoveNext Then
                            'We have a match
                            Dim messageName As String
                            With matches.Current
                                messageName = CStr(.Evaluate("string(../@Name)"))
                                Me.SetDataFormats(.Select("*[local-name()='DataItem']"))
                                Me.Text = String.Format("Diag Spy Decoder -{0}- Sent", messageName)
                            End With
                        End If

                    ' For a reply, the nearest earlier request row is found, and its hex leads to
                    ' the Received element of the same Request.
                    ElseIf .SubItems(Me.timeDiag.Index).BackColor.Equals(Color.LightYellow) Then
                        Dim i As Integer
                        ' The walk stops at the first green payload cell. When none exists the
                        ' loop leaves i at -1, and no lookup is made.
                        For i = .Index - 1 To 0 Step -1
                            With Me.ListViewRaw.Items.Item(i)
                                If .SubItems.Count > Me.timeDiag.Index Then
                                    If .SubItems(Me.timeDiag.Index).BackColor.Equals(Color.LightGreen) Then
                                        Exit For
                                    End If
                                End If
                            End With
                        Next
                        If i >= 0 Then
                            Dim rsp As Byte()
                            rsp = Hexadecimal.FromHex(Me.ListViewRaw.Items.Item(i).SubItems(Me.timeDiag.Index).Text)
                            Dim respHex As String
                            Dim ecuWhere As String
                            Dim matches As XPathNodeIterator
                            respHex = Hexadecimal.ToHex(rsp)
                            ecuWhere = String.Format("/*/*/*[local-name()='Requests']/*[local-name()='Request']/*[local-name()='Sent'][*[local-name()='SentBytes']/text()='{0}']/../*[local-name()='Received']", respHex)

                            matches = Me.DiagTarget.Select(ecuWhere)
                            If matches.MoveNext Then
                                'We have a match
                                Dim messageName As String
                                With matches.Current
                                    messageName = CStr(.Evaluate("string(../@Name)"))
                                    Me.SetDataFormats(.Select("*[local-name()='DataItem']"))
                                    Me.Text = String.Format("Diag Spy Decoder -{0}- Received", messageName)
                                End With
                            End If

                        End If

                    End If
                End If
            End With

            '''''
            '''''decode the selected row
            For Each li As ListViewItem In Me.ListViewDecode.Items
                ' Each decode row's Tag holds its DataFormat. The value column comes from Text.
                ' The number column is filled only when the cast to NumericDataFormat succeeds,
                ' since CType throws InvalidCastException for other formats and the inner Catch
                ' blanks it.
                Dim df As DataFormat

                df = CType(li.Tag, DataFormat)
                Try
                    li.SubItems(1).Text = df.Text(b)
                    Try
                        Dim ndf As NumericDataFormat

                        ndf = CType(df, NumericDataFormat)
                        li.SubItems(2).Text = CStr(ndf.Number(b))
                    Catch v As Exception
                        li.SubItems(2).Text = ""
                    End Try
                Catch e2 As Exception
                    ' A Text failure, for instance a field beyond the end of b, puts the exception
                    ' text in the value column so the other rows still decode.
                    li.SubItems(1).Text = e2.ToString()
                    li.SubItems(2).Text = ""
                End Try

            Next

        Catch ex As Exception
            MsgBox(ex.Message())
        End Try

    End Sub

    ''' <summary>
    ''' Decodes a plain CAN frame's data column with the layouts SetCANDataFormat placed in the
    ''' decode list. There is no reassembly or layout choice here, because the layout depends only
    ''' on the id shown.
    ''' </summary>
    Private Sub MessageSetRowHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        If ListViewRaw.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim subItems As ListViewItem.ListViewSubItemCollection
        subItems = ListViewRaw.SelectedItems(0).SubItems
        Dim b As Byte()
        ' The data column holds the raw frame hex, not a reassembled payload.
        b = Hexadecimal.FromHex(subItems(Me.timedata.Index).Text)

        For Each li As ListViewItem In Me.ListViewDecode.Items
            Dim df As DataFormat

            df = CType(li.Tag, DataFormat)
            Try
                li.SubItems(1).Text = df.Text(b)
                Try
                    Dim ndf As NumericDataFormat

                    ndf = CType(df, NumericDataFormat)
                    li.SubItems(2).Text = CStr(ndf.Number(b))
                Catch v As Exception
                    li.SubItems(2).Text = ""
                End Try
            Catch e2 As Exception
                li.SubItems(1).Text = e2.ToString()
                li.SubItems(2).Text = ""
            End Try


        Next
    End Sub

    ''' <summary>
    ''' Same toggle rule as the summary list. The time column sorts as a number so "10.000" follows
    ''' "9.000".
    ''' </summary>
    Private Sub ListViewRaw_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListViewRaw.ColumnClick
        If e.Column = Me.listViewRawSortCol Then
            ' Reverse the current sort direction for this column.
            Me.listViewRawSortOrder = Not Me.listViewRawSortOrder
        Else
            ' Sort the new column in ascending order.
            Me.listViewRawSortOrder = True
            Me.listViewRawSortCol = e.Column
        End If
        ' Set the ListViewItemSorter property to a new ListViewItemComparer
        ' object.

        Select Case e.Column
            Case Me.timeValue.Index
                Me.ListViewRaw.ListViewItemSorter = New ListViewItemDoubleComparer(e.Column, Me.listViewRawSortOrder)
            Case Else
                Me.ListViewRaw.ListViewItemSorter = New ListViewItemComparer(e.Column, Me.listViewRawSortOrder)
        End Select

        Me.ListViewRaw.Sort()
    End Sub


    ''' <summary>
    ''' The decode list always sorts ascending on the clicked column, with no stored state.
    ''' </summary>
    Private Sub ListViewDecode_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListViewDecode.ColumnClick
        Me.ListViewDecode.ListViewItemSorter = New ListViewItemComparer(e.Column, True)
        Me.ListViewDecode.Sort()
    End Sub

    ''' <summary>
    ''' Records the trace's baud rate and returns at once when it has not changed since the last
    ''' trace.
    ''' </summary>
    Private Sub SetCANSpeed(ByVal CanBaudRate As Integer)
        If Me.CurrentCANBaudrate = CanBaudRate Then Exit Sub
        Me.CurrentCANBaudrate = CanBaudRate
        Dim cms As ArrayList
        cms = CType(Me.CANMessageSets.Item(CanBaudRate), ArrayList)
    End Sub

    ''' <summary>
    ''' Reads VDiag, supplier, software and version from an identification buffer and asks the
    ''' database selector for the address of the matching ECU description. Three shapes qualify:
    ''' 26-byte replies starting &amp;H61 &amp;H80 or &amp;H61 &amp;HF0, and download requests of at
    ''' least 30 bytes starting &amp;H34 &amp;H83. Any other buffer gives "".
    ''' </summary>
    Private Function FindEcuHref(ByVal address As Integer, ByVal Docbuffer As Byte()) As String
        Dim df As DataFormat
        Dim exactSoft As String
        Dim exactVDiag As Integer
        Dim exactSupplier As String
        Dim exactVersion As String
        Dim href As Uri

        ' A 26-byte reply is read directly with the IdentFormats offsets. A failure in reading or
        ' in the lookup is shown and leaves href unchanged.
        If Docbuffer.Length = 26 AndAlso Docbuffer(0) = &H61 AndAlso Docbuffer(1) = &H80 Then
            'Vidage buffer
            Try
                Dim version As String
                Dim vdiag As Integer
                Dim supplier As String
                Dim soft As String
                df = Me.IdentFormats("VDiag")
                vdiag = CInt(df(Docbuffer))
                df = Me.IdentFormats("Supplier")
                supplier = df.Ascii(Docbuffer)
                df = Me.IdentFormats("Soft")
                soft = df.Text(Docbuffer)
                df = Me.IdentFormats("Version")
                version = df.Text(Docbuffer)
                href = Me.D2kDatabaseSelector1.FindHrefTargetByIdentification( _
                       address, _
                       vdiag, _
                       supplier, _
                       soft, _
                       version, _
                       exactVDiag, _
                       exactSupplier, _
                       exactSoft, _
                       exactVersion)
            Catch ex As Exception
                MsgBox(ex.ToString())
            End Try
        End If
        If Docbuffer.Length = 26 AndAlso Docbuffer(0) = &H61 AndAlso Docbuffer(1) = &HF0 Then
            'programming
            Try
                Dim version As String
                Dim vdiag As Integer
                Dim supplier As String
                Dim soft As String
                df = Me.IdentFormats("VDiag")
                vdiag = CInt(df(Docbuffer))
                df = Me.IdentFormats("Supplier")
                supplier = df.Ascii(Docbuffer)
                df = Me.IdentFormats("Soft")
                soft = df.Text(Docbuffer)
                df = Me.IdentFormats("Version")
                version = df.Text(Docbuffer)
                href = Me.D2kDatabaseSelector1.FindHrefTargetByIdentification( _
                       address, _
                       vdiag, _
                       supplier, _
                       soft, _
                       version, _
                       exactVDiag, _
                       exactSupplier, _
                       exactSoft, _
                       exactVersion)
                href = Me.D2kDatabaseSelector1.FindHrefTargetByIdentification( _
                       address, _
                       vdiag, _
                       supplier, _
                       soft, _
                       version, _
                       exactVDiag, _
                       exactSupplier, _
                       exactSoft, _
                       exactVersion)
            Catch ex As Exception
                MsgBox(ex.ToString())
            End Try
        End If


        ' The ident block starts 4 bytes into the download request. Copying 26 bytes from offset 4
        ' lines it up with the IdentFormats offsets, and the 30-byte minimum makes the copy fit (4
        ' + 26 = 30).
        If Docbuffer.Length >= 30 AndAlso Docbuffer(0) = &H34 AndAlso Docbuffer(1) = &H83 Then
            'Download
            Try
                Dim buff(25) As Byte
                Array.Copy(Docbuffer, 4, buff, 0, 26)

                Dim version As String
                Dim vdiag As Integer
                Dim supplier As String
                Dim soft As String
                df = Me.IdentFormats("VDiag")
                vdiag = CInt(df(buff))
                df = Me.IdentFormats("Supplier")
                supplier = df.Ascii(buff)
                df = Me.IdentFormats("Soft")
                soft = df.Text(buff)
                df = Me.IdentFormats("Version")
                version = df.Text(buff)
                href = Me.D2kDatabaseSelector1.FindHrefTargetByIdentification( _
                       address, _
                       vdiag, _
                       supplier, _
                       soft, _
                       version, _
                       exactVDiag, _
                       exactSupplier, _
                       exactSoft, _
                       exactVersion)
            Catch ex As Exception
                MsgBox(ex.ToString())
            End Try
        End If
        ' href stays Nothing when no shape matched or the lookup failed. Callers then receive the
        ' empty string and test it with Len.
        If href Is Nothing Then Return ""

        Return href.ToString()
    End Function

    ''' <summary>
    ''' Applies an ECU chosen in the database selector to the current view, then redraws the detail
    ''' lists and relabels the summary rows with the new names.
    ''' </summary>
    Private Sub D2kDatabaseSelector1_EcuSelected( _
        ByVal ecuName As String, _
        ByVal ecuHref As System.Uri, _
        ByVal functionAddr As Long, _
        ByVal functionName As String) _
        Handles D2kDatabaseSelector1.EcuSelected

        ' An address of 0 means a CAN frame database. The first Target element of its file becomes
        ' the frame set used for plain CAN ids.
        If functionAddr = 0 Then
            'We are dealing with CAN frames
            'decode and get result

            Dim xr As XmlTextReader = Me.OpenXmlReader(ecuHref.ToString())
            ' Only the first Target under the xml root is used, and MoveNext must run before
            ' Current is read.
            Dim xt As New XPathDocument(xr) 'Charge le fichier contenant tous les messages
            xr.Close()
            Dim xpn As XPathNavigator = xt.CreateNavigator 'récupère la racine du fichier

            Dim ecuEntry As XPath.XPathNodeIterator
            ecuEntry = CType(xpn.Evaluate("/xml/*[local-name()='Target'][1]"), XPathNodeIterator)
            ecuEntry.MoveNext()
            Me.CANFrames = New CANMessageSet(ecuEntry.Current)
            'And update display

            If Me.ListView1.SelectedItems.Count = 0 Then
                Me.ClearDisplay()
            Else
                Me.DisplayIdDetail(Me.ListView1.SelectedItems.Item(0))
            End If
            Me.UpdateListViewEcu()

        Else

            'we are dealing with diagnostic Request
            'Add or Update target for Address
            Dim xr As XmlTextReader = Me.OpenXmlReader(ecuHref.ToString())
            ' Any other address stores the file's first Target as that address's ECU description,
            ' replacing any earlier one.
            Dim xt As New XPathDocument(xr) 'Charge le fichier contenant tous les messages
            xr.Close()
            Dim xpn As XPathNavigator = xt.CreateNavigator 'récupère la racine du fichier
            Try
                Dim ecuEntry As XPath.XPathNodeIterator
                ecuEntry = CType(xpn.Evaluate("/xml/*[local-name()='Target'][1]"), XPathNodeIterator)
                ecuEntry.MoveNext()

                ' CByte throws OverflowException for addresses above 255, and the Catch then
                ' reports the file.
                If Me.DiagTargets(CByte(functionAddr)) Is Nothing Then
                    Me.DiagTargets.Remove(CByte(functionAddr))
                End If
                Me.DiagTargets(CByte(functionAddr)) = ecuEntry.Current

                'And update display
                If Me.ListView1.SelectedItems.Count = 0 Then
                    Me.ClearDisplay()
                Else
                    Me.DisplayIdDetail(Me.ListView1.SelectedItems.Item(0))
                End If
                Me.UpdateListViewEcu()
            Catch ex As Exception
                MsgBox("File " & ecuHref.ToString() & " impossible to find Function Address" & vbCrLf & ex.ToString(), MsgBoxStyle.Critical, "Error")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Resets the detail state before a new id is shown. Removing a handler that is not attached
    ''' does nothing, so detaching both ensures DisplayIdDetail attaches exactly one and no raw row
    ''' is decoded twice or by the wrong handler.
    ''' </summary>
    Private Sub ClearDisplay()
        '1st clear previous functions
        'Clear previous display
        Me.DiagTarget = Nothing
        RemoveHandler ListViewRaw.SelectedIndexChanged, AddressOf DiagnosticRowHandler
        RemoveHandler ListViewRaw.SelectedIndexChanged, AddressOf MessageSetRowHandler
        Me.RawRowsAreMessageSet = False
        Me.ListViewRaw.BeginUpdate()
        Me.ListViewRaw.Items.Clear()
        Me.ListViewRaw.Refresh()
        Me.ListViewRaw.EndUpdate()
        Me.ListViewDecode.BeginUpdate()
        Me.ListViewDecode.Items.Clear()
        Me.ListViewDecode.Refresh()
        Me.ListViewDecode.EndUpdate()
        Me.Refresh()
    End Sub


    ''' <summary>
    ''' Rebuilds the raw list for the chosen summary row in one of four ways. K-line bytes are split
    ''' into frames. Ids 14 and 13 use a frame-count framing that carries a KWP header. Addressed
    ''' diagnostic ids are reassembled from single, first and continuation frames. Any other id
    ''' lists its plain frames. Each finished message puts its payload hex on the row of its first
    ''' frame, coloured green for a request and yellow for a reply. Messages left unfinished are
    ''' marked red.
    ''' </summary>
    Private Sub DisplayIdDetail(ByVal lv As ListViewItem)
        ''determines whether we should display diag, messageset or KHisto
        Dim ecuId As Byte
        Dim payload As Byte()
        Dim Currentitem As ListViewItem
        Dim itemIndex As Integer
        Dim KHeaderLen As Integer
        Dim KByteIndex As Integer
        Dim kFrame As Byte()
        Dim KByteLen As Integer
        Dim kwpBytesRead As Integer
        Dim kwpFrame As Byte()
        Dim CANBufferLen As Integer
        Dim kwpFrameId As Integer

        ' The EndUpdate calls after the Try are always reached, because the Catch absorbs any
        ' exception and repaint resumes.
        Me.ListViewRaw.BeginUpdate()
        Me.ListViewDecode.BeginUpdate()
        Try
            Dim kByteType As Type
            Dim canFrameType As Type
            Dim kBreakType As Type
            Dim ListItems() As ListViewItem

            Dim ce As TimedEvent
            Dim xset As ListViewItem

            Dim i As Integer
            Dim j As Integer

            ' Events are classified by exact type with GetType Is, so subclasses of these types
            ' would not match.
            canFrameType = GetType(DiagSpyDecoder.CANFRame)
            kByteType = GetType(DiagSpyDecoder.KByte)
            kBreakType = GetType(DiagSpyDecoder.KBreak)

            Cursor = Cursors.WaitCursor
            ' Clearing first leaves DiagTarget Nothing, so the first ECU description found while
            ' decoding becomes the one shown.
            Me.ClearDisplay()
            ReDim ListItems(-1)

            With lv
                If .Text = "K" Then
                    AddHandler Me.ListViewRaw.SelectedIndexChanged, AddressOf DiagnosticRowHandler
                    Me.Text = "Diag Spy Decoder - K line"
                    Me.SetDataFormats()

                    itemIndex = 0
                    ' The array is sized from the K row's count column, one raw row per K byte.
                    ReDim ListItems(CInt(.SubItems(IdCount.Index).Text) - 1)

                    For j = 0 To tr.Events.Count - 1
                        ce = CType(tr.Events.Item(j), DiagSpyDecoder.TimedEvent)

                        ' A break ends any frame in progress. A frame still open is marked red as
                        ' incomplete, and the next byte starts a new frame.
                        If ce.GetType Is kBreakType Then
                            If Not Currentitem Is Nothing Then
                                Currentitem.BackColor = Color.Red
                                Currentitem = Nothing
                            End If

                            KByteIndex = 0

                            Continue For
                        ElseIf ce.GetType Is kByteType Then
                            xset = New ListViewItem(ce.time.Subtract(Me.tr.StartTime).TotalSeconds.ToString("0.000"))
                            xset.Tag = ce
                            Dim kb As KByte
                            kb = CType(ce, KByte)
                            ' Byte 0 starts a new frame whose row will receive the payload. kFrame
                            ' holds 4 bytes, enough to learn the frame length.
                            If KByteIndex = 0 Then
                                Currentitem = xset
                                ReDim kFrame(3)
                                kFrame(KByteIndex) = kb.b
                            ElseIf KByteIndex = 3 Then
                                ' At the fourth byte the format byte sets the length. With either
                                ' of its top two bits set, its low 6 bits give the data length,
                                ' and the frame adds format, two id bytes and checksum. A zero
                                ' length means byte 3 holds it, with one byte more. Example: &H82
                                ' gives 2 + 4 = 6 bytes with a 3-byte header, while &H80 followed
                                ' by &H0A gives 10 + 5 = 15 bytes with a 4-byte header.
                                If (kFrame(0) And &HC0) <> 0 Then 'length or length defected ?
                                    KByteLen = kFrame(0) And &H3F
                                    If KByteLen = 0 Then
                                        KByteLen = kb.b + 5
                                        KHeaderLen = 4
                                    Else
                                        KByteLen += 4
                                        KHeaderLen = 3
                                    End If
                                    ReDim Preserve kFrame(KByteLen - 1)
                                    kFrame(KByteIndex) = kb.b
                                ElseIf kFrame(0) = &H55 Then 'flag tester present header
                                    KByteIndex = -1
                                Else
                                    KByteIndex = -1
                                End If

                            ElseIf KByteIndex = KByteLen - 1 Then
                                ' The last byte completes the frame. The payload leaves out the
                                ' header and the trailing checksum, so it has KByteLen -
                                ' KHeaderLen - 1 bytes, which in the 6-byte example is 2 bytes
                                ' copied from index 3.
                                kFrame(KByteIndex) = kb.b
                                ReDim payload(KByteLen - KHeaderLen - 2)
                                Array.Copy(kFrame, KHeaderLen, payload, 0, KByteLen - KHeaderLen - 1)
                                Currentitem.UseItemStyleForSubItems = False
                                Currentitem.SubItems.Add(DiagSpyDecoder.Hexadecimal.ToHex(payload))
                                ' Byte 2 equal to &HF1 marks a request, whose ECU id is byte 1.
                                ' Otherwise the ECU id is byte 2. The colour set here is what
                                ' DiagnosticRowHandler tests.
                                If kFrame(2) = &HF1 Then
                                    Currentitem.SubItems(Me.timeDiag.Index).BackColor = Color.LightGreen
                                    ecuId = kFrame(1)
                                Else
                                    Currentitem.SubItems(Me.timeDiag.Index).BackColor = Color.LightYellow
                                    ecuId = kFrame(2)
                                End If
                                Currentitem = Nothing

                                'Display
                                If Me.DiagTargets(ecuId) Is Nothing Then
                                    ' An ECU with no loaded description is looked up once from
                                    ' this payload. If found, the first Target of its file is
                                    ' stored and reused for later messages.
                                    Dim ecuHref As String
                                    ecuHref = Me.FindEcuHref(ecuId, payload)
                                    If Len(ecuHref) > 0 Then
                                        Dim xr As XmlTextReader = Me.OpenXmlReader(ecuHref)
                                        Dim xp As New XPathDocument(xr)
                                        xr.Close()
                                        Dim xpn As XPathNavigator = xp.CreateNavigator
                                        'Charge le fichier contenant tous les messages
                                        Dim ecuEntry As XPath.XPathNodeIterator
                                        ecuEntry = CType(xpn.Evaluate("/xml/*[local-name()='Target'][1]"), XPathNodeIterator)
                                        ecuEntry.MoveNext()
                                        Me.DiagTargets(ecuId) = ecuEntry.Current
                                    End If
                                End If
                                ' Only the first ECU that has a description becomes DiagTarget for
                                ' the whole list.
                                If Me.DiagTarget Is Nothing Then
                                    Me.DiagTarget = Me.DiagTargets(ecuId)
                                End If
                                ' Resetting to -1 plus the increment below makes the next byte
                                ' start a new frame.
                                KByteIndex = -1
                            Else
                                kFrame(KByteIndex) = kb.b
                            End If
                            KByteIndex += 1
                            With xset
                                .SubItems.Add(String.Format("{0:X2}", kb.b))
                            End With
                            ListItems(itemIndex) = xset
                            itemIndex += 1
                        End If
                    Next
                    ' After the scan, the summary labels are refreshed and the K row's info column
                    ' shows the name of the ECU description used.
                    Me.UpdateListViewEcu()
                    If Not Me.DiagTarget Is Nothing Then
                        lv.SubItems(IdInfo.Index).Text = CStr(Me.DiagTarget.Evaluate("string(@Name)"))
                    End If
                    ' A frame still open when the events run out is marked red as incomplete.
                    If Not Currentitem Is Nothing Then
                        Currentitem.BackColor = Color.Red
                        Currentitem = Nothing
                    End If

                Else

                    j = CInt(.Text)
                    'si item correspondant à un message diag CAN spécifique, affiche uniquement les messages correspondant.
                    If j = 14 Or j = 13 Then
                        ' Ids 13 and 14 are decoded as diagnostic exchanges, so
                        ' DiagnosticRowHandler serves their raw rows.
                        AddHandler Me.ListViewRaw.SelectedIndexChanged, AddressOf DiagnosticRowHandler
                        Select Case j
                            Case 13
                                ' &H6E and &H7A equal 110 and 122, the numbers MenuItem2_Click
                                ' gives DiagReference for ids 13 and 14.
                                ecuId = &H6E 'diag id
                            Case 14
                                ecuId = &H7A 'diag id
                        End Select

                        ' DiagInfos supplies the two CAN ids whose frames are listed: RId for
                        ' replies and XId for requests.
                        Dim dif As New DiagInfos(ecuId, j, 3)
                        Dim ResultReceivedLength As Integer = 0

                        ' An id missing from the trace statistics leaves its count at 0.
                        Try
                            ResultReceivedLength = Me.tr.Ids.Item(dif.RId).Count
                        Catch e As Exception
                        End Try

                        Dim ResultSentLength As Integer = Me.tr.Ids.Item(dif.XId).Count

                        ' The array is sized to the combined frame count of both ids, one raw row
                        ' per frame.
                        ReDim ListItems(ResultSentLength + ResultReceivedLength - 1)
                        For i = 0 To tr.Events.Count - 1
                            ce = CType(tr.Events.Item(i), DiagSpyDecoder.TimedEvent)
                            If ce.GetType Is canFrameType Then
                                Dim cmf As DiagSpyDecoder.CANFRame
                                cmf = CType(ce, DiagSpyDecoder.CANFRame)
                                If cmf.id = dif.RId Or cmf.id = dif.XId Then

                                    xset = New ListViewItem(ce.time.Subtract(Me.tr.StartTime).TotalSeconds.ToString("0.000"))
                                    xset.Tag = ce
                                    ListItems(itemIndex) = xset
                                    itemIndex += 1
                                    With xset
                                        .UseItemStyleForSubItems = False
                                        ' Reply-id frames get a yellow time cell and request-id
                                        ' frames a green one.
                                        If cmf.id = dif.RId Then
                                            .SubItems(0).BackColor = Color.LightYellow
                                        Else
                                            .SubItems(0).BackColor = Color.LightGreen
                                        End If

                                        .SubItems.Add(Hexadecimal.ToHex(cmf.data))
                                        If kwpBytesRead = 0 Then
                                            Currentitem = xset
                                            kwpFrameId = cmf.id
                                            ' In this framing the low 7 bits of byte 0 count the
                                            ' frames of the message, so CANBufferLen counts the
                                            ' frames still to come. From byte 1 on, a KWP header
                                            ' follows, laid out as on the K line. kwpBytesRead counts
                                            ' collected bytes, and 0 means no message is open.
                                            CANBufferLen = (cmf.data(0) And &H7F) - 1
                                            ' Byte 1 is the KWP format byte, so the K-line length
                                            ' rule applies shifted by one byte, with data(4) as
                                            ' the extended length. Example: data(0) = &H02 and
                                            ' data(1) = &H8A give CANBufferLen 1 and KByteLen 14.
                                            ' An 8-byte first frame supplies 7 bytes, and one
                                            ' 7-byte continuation brings kwpBytesRead to 14.
                                            KByteLen = cmf.data(1) And &H3F
                                            If KByteLen = 0 Then
                                                KByteLen = cmf.data(4) + 5
                                                KHeaderLen = 4
                                            Else
                                                KByteLen += 4
                                                KHeaderLen = 3
                                            End If
                                            ReDim kwpFrame(KByteLen - 1)
                                            kwpBytesRead = Math.Min(cmf.data.Length - 1, KByteLen)
                                            Array.Copy(cmf.data, 1, kwpFrame, 0, kwpBytesRead)
                                        Else
                                            ' Continuation frames are greyed. A frame from the
                                            ' other id that arrives meanwhile is still listed but
                                            ' adds nothing to the open message.
                                            xset.SubItems(Me.timedata.Index).BackColor = Color.LightGray
                                            If cmf.id = kwpFrameId Then
                                                CANBufferLen -= 1
                                                ' Continuation frames on the same id append all
                                                ' their bytes. Completion below needs kwpBytesRead to equal
                                                ' KByteLen exactly.
                                                Array.Copy(cmf.data, 0, kwpFrame, kwpBytesRead, cmf.data.Length)
                                                ' The open message only grows on the id that started
                                                ' it.
                                                kwpBytesRead += cmf.data.Length
                                            End If
                                        End If

                                        'test if whole diag trame is decoded
                                        If KByteLen <> 0 AndAlso kwpBytesRead = KByteLen Then
                                            ' A mismatch between the announced and received frame
                                            ' counts is reported, and the message is still
                                            ' decoded.
                                            If CANBufferLen <> 0 Then
                                                MsgBox("erreur nombre de trames")
                                            End If

                                            ' The checksum is the low 8 bits of the sum of all
                                            ' bytes before the last, compared with the last byte.
                                            Dim checksum As Integer
                                            checksum = 0
                                            Dim chki As Integer
                                            For chki = 0 To KByteLen - 2
                                                checksum += kwpFrame(chki)
                                            Next
                                            If (checksum And &HFF) <> kwpFrame(KByteLen - 1) Then
                                                'checksum errors are not reported
                                            End If
                                            ' The payload is cut out the same way as on the K
                                            ' line, leaving out the header and the checksum.
                                            ReDim payload(KByteLen - KHeaderLen - 2)

                                            Array.Copy(kwpFrame, KHeaderLen, payload, 0, KByteLen - KHeaderLen - 1)
                                            Currentitem.UseItemStyleForSubItems = False
                                            Currentitem.SubItems.Add(DiagSpyDecoder.Hexadecimal.ToHex(payload))
                                            If kwpFrame(2) = &HF1 Then
                                                Currentitem.SubItems(Me.timeDiag.Index).BackColor = Color.LightGreen
                                            Else
                                                Currentitem.SubItems(Me.timeDiag.Index).BackColor = Color.LightYellow
                                            End If
                                            Currentitem = Nothing

                                            'Display
                                            If Me.DiagTargets(ecuId) Is Nothing Then
                                                ' The description is looked up with the fixed ecuId
                                                ' of the id shown, not with the bytes inside the
                                                ' header.
                                                Dim ecuHref As String
                                                ecuHref = Me.FindEcuHref(ecuId, payload)
                                                If Len(ecuHref) > 0 Then
                                                    Dim xr As XmlTextReader = Me.OpenXmlReader(ecuHref)
                                                    Dim xp As New XPathDocument(xr)
                                                    xr.Close()

                                                    'Charge le fichier contenant tous les messages
                                                    Dim ecuEntry As XPath.XPathNodeIterator
                                                    Dim xpn As XPathNavigator = xp.CreateNavigator
                                                    ecuEntry = CType(xpn.Evaluate("/xml/*[local-name()='Target'][1]"), XPathNodeIterator)
                                                    ecuEntry.MoveNext()
                                                    Me.DiagTargets(ecuId) = ecuEntry.Current
                                                End If
                                            End If
                                            If Me.DiagTarget Is Nothing Then
                                                Me.DiagTarget = Me.DiagTargets(ecuId)
                                            End If

                                            ' Resetting both to 0 closes the message, so the next
                                            ' frame opens a new one. A zero KByteLen also keeps
                                            ' the completion test false in the meantime.
                                            kwpBytesRead = 0
                                            KByteLen = 0
                                        End If
                                    End With
                                End If
                            End If
                        Next
                        Me.UpdateListViewEcu()
                        If Not Currentitem Is Nothing Then
                            Currentitem.BackColor = Color.Red
                            Currentitem = Nothing
                        End If
                    ElseIf Me.Addresses.ContainsKey(j) Then
                        ' Addressed diagnostic ids are decoded as exchanges between their request
                        ' and reply CAN ids.
                        AddHandler Me.ListViewRaw.SelectedIndexChanged, AddressOf DiagnosticRowHandler
                        Dim ddf As DiagInfos
                        Dim df1 As DiagReference
                        ' The CAN id gives a DiagReference, and its function name then gives the
                        ' DiagInfos holding both CAN ids.
                        df1 = Me.Addresses.Item(j)
                        ddf = Me.Addresses.Item(df1.FunctionName)
                        Dim ResultReceivedLength As Integer = 0
                        ' Either id may be absent from the trace statistics, in which case its
                        ' count stays 0.
                        Try
                            ResultReceivedLength = Me.tr.Ids.Item(ddf.RId).Count
                        Catch e As Exception
                        End Try

                        Dim ResultSentLength As Integer = 0
                        Try
                            ResultSentLength = Me.tr.Ids.Item(ddf.XId).Count
                        Catch e As Exception
                        End Try
                        ReDim ListItems(ResultSentLength + ResultReceivedLength - 1)
                        For i = 0 To tr.Events.Count - 1
                            ce = CType(tr.Events.Item(i), DiagSpyDecoder.TimedEvent)
                            If ce.GetType Is canFrameType Then
                                'Verif right frame
                                Dim cmf As DiagSpyDecoder.CANFRame
                                cmf = CType(ce, DiagSpyDecoder.CANFRame)
                                If cmf.id = ddf.RId Or cmf.id = ddf.XId Then
                                    xset = New ListViewItem(ce.time.Subtract(Me.tr.StartTime).TotalSeconds.ToString("0.000"))

                                    xset.Tag = ce
                                    ListItems(itemIndex) = xset
                                    itemIndex += 1
                                    With xset
                                        .UseItemStyleForSubItems = False
                                        If cmf.id = ddf.RId Then
                                            .SubItems(0).BackColor = Color.LightYellow
                                        Else
                                            .SubItems(0).BackColor = Color.LightGreen
                                        End If

                                        .SubItems.Add(Hexadecimal.ToHex(cmf.data))
                                        'choose if first trame or next ones
                                        If cmf.data.Length <> 0 Then
                                            ' The high nibble of byte 0 gives the frame type: 0
                                            ' single frame, 1 first of several, 2 continuation, 3
                                            ' flow control. A single frame has its length in the
                                            ' low nibble and its payload from byte 1, and is
                                            ' complete at once. Any multi-frame message still open
                                            ' is then abandoned and marked red.
                                            If (cmf.data(0) And &HF0) = 0 Then 'first trame
                                                KByteLen = cmf.data(0) And &HF
                                                ReDim payload(KByteLen - 1)
                                                Array.Copy(cmf.data, 1, payload, 0, KByteLen)
                                                .SubItems.Add(DiagSpyDecoder.Hexadecimal.ToHex(payload))

                                                If cmf.id = ddf.RId Then
                                                    .SubItems(Me.timeDiag.Index).BackColor = Color.LightYellow
                                                Else
                                                    .SubItems(Me.timeDiag.Index).BackColor = Color.LightGreen
                                                End If
                                                If Not Currentitem Is Nothing Then
                                                    Currentitem.BackColor = Color.Red
                                                    Currentitem = Nothing
                                                    CANBufferLen = 0
                                                End If
                                            ElseIf (cmf.data(0) And &HF0) = &H10 Then 'first trame of multi
                                                ' A first frame holds a 12-bit length, spread over
                                                ' the low nibble of byte 0 and byte 1, plus 6
                                                ' payload bytes. CANBufferLen counts the
                                                ' continuations expected: for length 20, 14 bytes
                                                ' remain and 20 \ 7 gives 2.
                                                KByteLen = ((cmf.data(0) And &HF) << 8) + cmf.data(1)
                                                ReDim payload(KByteLen - 1)
                                                Array.Copy(cmf.data, 2, payload, 0, 6)
                                                Currentitem = xset
                                                CANBufferLen = KByteLen \ 7
                                                KByteIndex = 6
                                            ElseIf ((cmf.data(0) And &HF0) = &H20 And CANBufferLen > 0) Then ' next trames
                                                ' Each continuation adds 7 bytes at KByteIndex, and
                                                ' the last copies only what remains. For length 20
                                                ' the first brings KByteIndex to 13 and the second
                                                ' copies 20 - 13 = 7 bytes.
                                                CANBufferLen -= 1
                                                If CANBufferLen = 0 Then
                                                    Array.Copy(cmf.data, 1, payload, KByteIndex, payload.Length - KByteIndex)
                                                    Currentitem.SubItems.Add(DiagSpyDecoder.Hexadecimal.ToHex(payload))
                                                    If cmf.id = ddf.RId Then
                                                        Currentitem.SubItems(Me.timeDiag.Index).BackColor = Color.LightYellow
                                                    Else
                                                        Currentitem.SubItems(Me.timeDiag.Index).BackColor = Color.LightGreen
                                                    End If
                                                    Currentitem = Nothing

                                                    'Display
                                                    ecuId = df1.Address
                                                    ' The ECU comes from the function address, and its
                                                    ' description is looked up once from the first
                                                    ' complete payload.
                                                    If Me.DiagTargets(ecuId) Is Nothing Then
                                                        Dim ecuHref As String
                                                        ecuHref = Me.FindEcuHref(ecuId, payload)
                                                        If Len(ecuHref) > 0 Then
                                                            Dim xr As XmlTextReader = Me.OpenXmlReader(ecuHref)
                                                            Dim xp As New XPathDocument(xr)
                                                            xr.Close()

                                                            'Charge le fichier contenant tous les messages
                                                            Dim ecuEntry As XPath.XPathNodeIterator
                                                            Dim xpn As XPathNavigator = xp.CreateNavigator
                                                            ecuEntry = CType(xpn.Evaluate("/xml/*[local-name()='Target'][1]"), XPathNodeIterator)
                                                            ecuEntry.MoveNext()
                                                            Me.DiagTargets(ecuId) = ecuEntry.Current
                                                        End If
                                                    End If
                                                Else
                                                    Array.Copy(cmf.data, 1, payload, KByteIndex, 7)
                                                    KByteIndex += 7
                                                End If
                                                .SubItems(Me.timedata.Index).BackColor = Color.LightGray
                                            ElseIf (cmf.data(0) And &HF0) = &H30 Then ' says to transmitter he stopped
                                                ' Flow control frames from the receiver carry no
                                                ' payload and are only greyed.
                                                .SubItems(Me.timedata.Index).BackColor = Color.LightGray
                                            ElseIf Not Currentitem Is Nothing Then
                                                ' Any other frame type, or a continuation when none
                                                ' is expected, abandons an open message and marks it
                                                ' red.
                                                Currentitem.BackColor = Color.Red
                                                Currentitem = Nothing
                                                CANBufferLen = 0
                                            End If
                                        End If
                                    End With
                                End If
                            End If
                        Next

                        ' DiagTarget comes from the function address, and stays Nothing when that
                        ' address has no description loaded.
                        Me.DiagTarget = Me.DiagTargets(df1.Address)
                        Me.UpdateListViewEcu()
                        'Disable ongoing string
                        If Not Currentitem Is Nothing Then
                            Currentitem.BackColor = Color.Red
                            Currentitem = Nothing
                            CANBufferLen = 0
                        End If
                    Else
                        ' Any other id is a plain CAN message. Every frame with this id gets a row
                        ' with its data. The flag tells ListViewRaw_KeyUp to re-attach
                        ' MessageSetRowHandler after Ctrl+A.
                        AddHandler Me.ListViewRaw.SelectedIndexChanged, AddressOf MessageSetRowHandler
                        Me.RawRowsAreMessageSet = True
                        Me.SetCANDataFormat(j) 'Use name of canmessage as frame
                        itemIndex = 0
                        ' The array is sized from the summary row's count column, one raw row per
                        ' frame of this id.
                        ReDim ListItems(CInt(.SubItems(IdCount.Index).Text) - 1)
                        For i = 0 To tr.Events.Count - 1
                            ce = CType(tr.Events.Item(i), DiagSpyDecoder.TimedEvent)
                            If ce.GetType Is canFrameType Then
                                Dim cmf As DiagSpyDecoder.CANFRame
                                cmf = CType(ce, DiagSpyDecoder.CANFRame)
                                If cmf.id = j Then
                                    xset = New ListViewItem(ce.time.Subtract(Me.tr.StartTime).TotalSeconds.ToString("0.000"))

                                    xset.Tag = ce
                                    ListItems(itemIndex) = xset
                                    With xset
                                        .SubItems.Add(Hexadecimal.ToHex(cmf.data))
                                        ' itemIndex advances only once the row has its columns. On
                                        ' a failure the position is reported and collection stops.
                                        Try
                                            .SubItems.Add("")
                                            itemIndex += 1
                                        Catch ex As Exception

                                            MsgBox("To many item : " & itemIndex & "  " & i & "/" & tr.Events.Count & vbCrLf & ex.ToString())
                                            Exit For
                                        End Try
                                    End With
                                End If
                            End If
                        Next
                    End If
                End If
                ' Nothing is added when no frame matched, since AddRange is given only a non-empty
                ' array.
                If Not ListItems Is Nothing AndAlso ListItems.Length <> 0 Then
                    Me.ListViewRaw.Items.AddRange(ListItems)
                End If
            End With
        Catch ex As Exception
            Cursor = Cursors.Default
            MsgBox(ex.ToString())
        Finally
            Cursor = Cursors.Default
        End Try

        Me.ListViewRaw.EndUpdate()
        Me.ListViewDecode.EndUpdate()
    End Sub

    ''' <summary>
    ''' Ctrl+A selects every raw row and Ctrl+C copies the selection as tab-separated text.
    ''' </summary>
    Private Sub ListViewRaw_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListViewRaw.KeyUp
        Dim linecount As Integer, i As Integer
        Dim d(-1) As String, header(-1) As String, elem As ListViewItem
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.A
                    Me.ListViewRaw.BeginUpdate()
                    Dim rowHandler As EventHandler = AddressOf DiagnosticRowHandler
                    If Me.RawRowsAreMessageSet Then rowHandler = AddressOf MessageSetRowHandler
                    RemoveHandler ListViewRaw.SelectedIndexChanged, rowHandler
                    ' The row handler is detached while selecting all, so the decoder does not run
                    ' once per row. The same handler is attached again afterwards.
                    For Each s As ListViewItem In Me.ListViewRaw.Items
                        s.Selected = True
                    Next
                    AddHandler ListViewRaw.SelectedIndexChanged, rowHandler
                    Me.ListViewRaw.EndUpdate()

                ' Ctrl+C copies the selected summary row as a first line, then one tab-separated
                ' line per selected raw row, so d has one slot more than the selection. A summary
                ' row must be selected, as it is whenever the raw list was built.
                Case Keys.C
                    Me.Cursor = Cursors.WaitCursor
                    ReDim d(Me.ListViewRaw.SelectedItems.Count)
                    linecount = 0
                    ReDim header(Me.ListView1.SelectedItems.Item(0).SubItems.Count - 1)
                    For i = 0 To Me.ListView1.SelectedItems.Item(0).SubItems.Count - 1
                        header(i) = Me.ListView1.SelectedItems.Item(0).SubItems.Item(i).Text
                    Next
                    d(0) = Join(header, vbTab)
                    linecount += 1

                    linecount = 1
                    For Each elem In Me.ListViewRaw.SelectedItems
                        ReDim header(elem.SubItems.Count - 1)
                        header(0) = elem.Text
                        For i = 1 To elem.SubItems.Count - 1
                            header(i) = elem.SubItems.Item(i).Text
                        Next
                        d(linecount) = Join(header, vbTab)
                        linecount += 1
                    Next

                    Dim t As New DataObject(Join(d, vbCrLf))
                    Clipboard.SetDataObject(t)

                    Me.Cursor = Cursors.Default
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+A selects all decode rows, and Ctrl+C copies the selected ones as tab-separated lines
    ''' with every column.
    ''' </summary>
    Private Sub ListViewDecode_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListViewDecode.KeyUp
        Dim linecount As Integer, i As Integer
        Dim d(-1) As String, header(-1) As String, elem As ListViewItem
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.A
                    Me.ListViewDecode.BeginUpdate()
                    For Each s As ListViewItem In Me.ListViewDecode.Items
                        s.Selected = True
                    Next
                    Me.ListViewDecode.EndUpdate()

                Case Keys.C
                    Me.Cursor = Cursors.WaitCursor
                    ' d holds exactly one line per selected row, so the joined text has no empty
                    ' trailing line.
                    ReDim d(Me.ListViewDecode.SelectedItems.Count - 1)
                    linecount = 0
                    For Each elem In Me.ListViewDecode.SelectedItems
                        ReDim header(elem.SubItems.Count - 1)
                        For i = 0 To elem.SubItems.Count - 1
                            header(i) = elem.SubItems.Item(i).Text
                        Next
                        d(linecount) = Join(header, vbTab)
                        linecount += 1
                    Next

                    Dim t As New DataObject(Join(d, vbCrLf))
                    Clipboard.SetDataObject(t)

                    Me.Cursor = Cursors.Default
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The same shortcuts for the summary list.
    ''' </summary>
    Private Sub ListView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyUp
        Dim linecount As Integer, i As Integer
        Dim d(-1) As String, header(-1) As String, elem As ListViewItem
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.A
                    Me.ListView1.BeginUpdate()
                    ' The selection handler is detached while selecting all, so DisplayIdDetail
                    ' does not rebuild the raw list once per row. The detail lists keep showing
                    ' the previous id.
                    RemoveHandler ListView1.SelectedIndexChanged, AddressOf ListView1_SelectedIndexChanged

                    For Each s As ListViewItem In Me.ListView1.Items
                        s.Selected = True
                    Next
                    AddHandler ListView1.SelectedIndexChanged, AddressOf ListView1_SelectedIndexChanged

                    Me.ListView1.EndUpdate()

                Case Keys.C
                    Me.Cursor = Cursors.WaitCursor
                    ReDim d(Me.ListView1.SelectedItems.Count - 1)
                    linecount = 0
                    For Each elem In Me.ListView1.SelectedItems
                        ReDim header(elem.SubItems.Count - 1)
                        For i = 0 To elem.SubItems.Count - 1
                            header(i) = elem.SubItems.Item(i).Text
                        Next
                        d(linecount) = Join(header, vbTab)
                        linecount += 1
                    Next

                    Dim t As New DataObject(Join(d, vbCrLf))
                    Clipboard.SetDataObject(t)

                    Me.Cursor = Cursors.Default
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reads the server and license settings. A machine-wide value of "1" for the no-web flag
    ''' selects no-web mode: the install folder becomes the server name, and license, expiry,
    ''' version and supplier are read from the same key. Otherwise only the per-user server name is
    ''' read. The data server install setting is always read from the per-user key.
    ''' </summary>
    Private Sub DDTGetInstallationInformation()

        Dim tmpRegKey As Microsoft.Win32.RegistryKey
        Dim RegValue As String


        'Try to read it under HKEY_LOCAL_MACHINE first
        Try

            ''VALEURS TROUVEES DANS LE REGISTRE :
            tmpRegKey = Registry.LocalMachine.OpenSubKey(C_DDTREG_LM_DDTROOT, _
                                                  False)
            ' If the machine key is missing, OpenSubKey returns Nothing and GetValue throws.
            ' RegValue then becomes "" and web mode is used.
            RegValue = CType(tmpRegKey.GetValue(C_DDTREG_LM_DoNotUseWeb, ""), String)
        Catch ex As Exception
            'Set default value
            RegValue = ""

        End Try
        Me.DDT_DoNotUseWeb = (RegValue = "1")
        If Me.DDT_DoNotUseWeb Then
            ' Each value has its own Try, so a missing one leaves that field "" without stopping
            ' the rest.
            Try
                'ServerName
                Me.DDT_ServerName = CType(tmpRegKey.GetValue(C_DDTREG_LM_FOLDER, ""), String)
            Catch ex As Exception
                'Set default value
                Me.DDT_ServerName = ""

            End Try


            ''licensed to
            ''LICENSED/EXPIRATION INFOS (USEFULL FOR EXTERNAL USER)
            Try
                Me.DDT_LicenseTo = CType(tmpRegKey.GetValue(C_DDTREG_LM_LICENSETO, ""), String)

            Catch ex As Exception
                Me.DDT_LicenseTo = ""
            End Try
            Try
                Me.DDT_ExpirationDate = CType(tmpRegKey.GetValue(C_DDTREG_LM_EXPIREDATE, ""), String)
            Catch ex As Exception
                Me.DDT_ExpirationDate = ""
            End Try


            ''Version
            Try
                Me.DDT_SetupVersion = CType(tmpRegKey.GetValue(C_DDTREG_LM_VERSION, ""), String)
            Catch ex As Exception
                Me.DDT_SetupVersion = ""
            End Try

            Try
                Me.DDT_SupplierName = CType(tmpRegKey.GetValue(C_DDTREG_LM_SUPPLIERNAME, ""), String)
            Catch ex As Exception
                Me.DDT_SupplierName = ""
            End Try

        Else
            ' A missing per-user key or General subkey throws inside the Try. The server name then
            ' stays "", and Form1_Load applies its default.
            tmpRegKey = Registry.CurrentUser.OpenSubKey(C_DDTREG_DDTROOT, _
                                                  False)
            Me.DDT_LicenseTo = ""
            Me.DDT_ServerName = ""
            Try
                Me.DDT_ServerName = CType(tmpRegKey.OpenSubKey(C_DDTREG_GENERAL, _
                                                  False).GetValue(C_DDTREG_SERVERNAME, ""), String)
            Catch ex As Exception
            End Try
        End If

        'DataServerInstall
        tmpRegKey = Registry.CurrentUser.OpenSubKey(C_DDTREG_DDTROOT, _
                                              False)


        ' The setting stays "" when the per-user key or value is missing.
        Me.DDT_DataServerInstall = ""
        Try
            Me.DDT_DataServerInstall = CType(tmpRegKey.OpenSubKey(C_DDTREG_GENERAL, _
                                                  False).GetValue(C_DDTREG_DATASERVERINSTALL, ""), String)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Compares the text of one column. SortOrder is 1 or -1 and flips the result. Any failure,
    ''' such as a row with too few columns, returns -1.
    ''' </summary>
    Public Class ListViewItemComparer
        Implements IComparer

        Private col As Integer
        Private SortOrder As Integer

        Public Sub New()
            col = 0
            Me.SortOrder = 1
        End Sub

        Public Sub New(ByVal column As Integer, ByVal ascending As Boolean)
            col = column
            If ascending Then
                Me.SortOrder = 1
            Else
                Me.SortOrder = -1
            End If
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim returnVal As Integer = -1
            Try
                returnVal = Me.SortOrder * [String].Compare( _
                       DirectCast(x, ListViewItem).SubItems(col).Text, _
                       DirectCast(y, ListViewItem).SubItems(col).Text)
            Catch e As Exception
            End Try

            Return returnVal
        End Function
    End Class

    ''' <summary>
    ''' Subtracts the parsed integers. Ascending ids 14 and 3 give 11, so 14 sorts after 3. Text
    ''' that CInt cannot parse, like the K row's "K", gives -1.
    ''' </summary>
    Public Class ListViewItemIntegerComparer
        Implements IComparer

        Private col As Integer
        Private SortOrder As Integer

        Public Sub New()
            col = 0
            Me.SortOrder = 1
        End Sub

        Public Sub New(ByVal column As Integer, ByVal ascending As Boolean)
            col = column
            If ascending Then
                Me.SortOrder = 1
            Else
                Me.SortOrder = -1
            End If
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Try
                Return Me.SortOrder * (CInt(DirectCast(x, ListViewItem).SubItems(col).Text) - _
                       CInt(DirectCast(y, ListViewItem).SubItems(col).Text))
            Catch e As Exception
                Return -1
            End Try

        End Function
    End Class

    ''' <summary>
    ''' Returns only SortOrder or -SortOrder: a larger value gives SortOrder and equal values give
    ''' -SortOrder. Text that CDbl cannot parse gives -1.
    ''' </summary>
    Public Class ListViewItemDoubleComparer
        Implements IComparer

        Private col As Integer
        Private SortOrder As Integer

        Public Sub New()
            col = 0
            Me.SortOrder = 1
        End Sub

        Public Sub New(ByVal column As Integer, ByVal ascending As Boolean)
            col = column
            If ascending Then
                Me.SortOrder = 1
            Else
                Me.SortOrder = -1
            End If
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Try
                If CDbl(DirectCast(x, ListViewItem).SubItems(col).Text) > _
                       CDbl(DirectCast(y, ListViewItem).SubItems(col).Text) Then
                    Return Me.SortOrder * 1
                Else
                    Return Me.SortOrder * -1
                End If

            Catch e As Exception
                Return -1
            End Try

        End Function
    End Class

    ''' <summary>
    ''' Orders rows by the event time stored in Tag, which DisplayIdDetail sets on every raw row. A
    ''' row whose Tag is not a TimedEvent gives -1.
    ''' </summary>
    Public Class ListViewItemTimeSpanComparer
        Implements IComparer

        Public Sub New()

        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Try
                Dim evt1 As TimedEvent
                Dim evt2 As TimedEvent
                evt1 = CType(DirectCast(x, ListViewItem).Tag, TimedEvent)
                evt2 = CType(DirectCast(y, ListViewItem).Tag, TimedEvent)

                Return evt1.time.CompareTo(evt2.time)
            Catch e As Exception
                Return -1
            End Try
        End Function
    End Class


End Class

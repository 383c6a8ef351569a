Imports System.IO
Imports System.Xml
Imports DDT2000BuilderLibXml
Imports MSXML2

''' <summary>
''' One simulated ECU: its data and requests loaded from an ECU description file, the session it
''' is in, and the ISO-TP scripts that answer the tester through the board (CAN id Xid in, Rid out).
''' </summary>
Public Class Fonction
    Public name As String
    Public Url As String
    Public Xid As Integer
    Public Rid As Integer
    Public donnees As New datas
    Public Requetes As New Requetes
    ' Names of the data being changed now, and the data read back from the answers meanwhile.
    Public ModiedDatainList As New ArrayList
    Public ListDataChanged As New ArrayList
    Private currentSession() As Byte = {&H10, &H81}
    Private lastAnswer() As Byte = {&HFF}
    ' Flow control the tester is expected to send (30, block size, separation time).
    Private flowControl As String = "3000"

    ''' <summary>The log file that WriteTextToFile appends to and Vsd's "Show Log File" shows.</summary>
    Public Shared ReadOnly LogFile As String = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DDT"), "Simulateur.log")

    ''' <summary>
    ''' Loads the ECU description at url (path or URL): one data per Data, one request per Request.
    ''' </summary>
    Public Sub New(ByVal url As String, ByVal Xid As Integer, ByVal Rid As Integer)
        Me.Url = url : Me.Xid = Xid : Me.Rid = Rid
        Dim doc As New XmlDocument
        doc.Load(url)
        Dim target As XmlElement = doc.SelectSingleNode("/*/*[local-name()='Target']")
        name = target.GetAttribute("Name")
        For Each d As XmlElement In target.SelectNodes("*[local-name()='Datas']/*[local-name()='Data']")
            donnees.add(newData(d))
        Next
        Dim sessions As New ArrayList
        sessions.Add(New Byte() {&H10, &H81})
        For Each rq As XmlElement In target.SelectNodes("*[local-name()='Requests']/*[local-name()='Request']")
            Dim sent() As Byte = getByteArrayByString(xs(rq, "*[local-name()='Sent']/*[local-name()='SentBytes']"), -1)
            Dim dps As New DataPositionItems
            For Each di As XmlElement In rq.SelectNodes("*/*[local-name()='DataItem']")
                Dim dp As New DataPositionItem
                dp.dataName = di.GetAttribute("Name")
                dp.data = donnees.findDataByName(dp.dataName)
                dp.StartOctet = IIf(di.GetAttribute("FirstByte") = "", 1, CInt(Val(di.GetAttribute("FirstByte"))))
                dp.StartBit = CInt(Val(di.GetAttribute("BitOffset")))
                Dim endian As String = di.GetAttribute("Endian")
                If endian = "" Then endian = CType(rq.ParentNode, XmlElement).GetAttribute("Endian")
                dp.LittleEndian = (endian <> "Big")
                dp.param = (di.ParentNode.LocalName = "Sent")
                dps.AddData(dp)
            Next
            Dim r As New Requete(rq.GetAttribute("Name"), sent, Me, CInt(Val(xs(rq, "*[local-name()='Received']/@MinBytes"))), _
                CInt(Val(xs(rq, "(*[local-name()='Received']/@ShiftBytesCount | @ShiftBytesCount)"))), dps, _
                getByteArrayByString(xs(rq, "*[local-name()='Received']/*[local-name()='ReplyBytes']"), -1))
            Requetes.add(r)
            If sent IsNot Nothing AndAlso sent.Length > 1 AndAlso sent(0) = &H10 Then sessions.Add(New Byte() {&H10, sent(1)})
        Next
        For Each r As Requete In Requetes
            r.SessionList.AddRange(sessions)
        Next
        ' Each data starts with the value its first answer holds.
        For Each d As data In donnees.Values
            d.setText("")
            Dim r As Requete = Requetes.CollRequete.Cast(Of Requete).FirstOrDefault(Function(x) x.isDataposexist(d.dataName))
            If r IsNot Nothing Then
                Dim dp As DataPositionItem = r.getDatapos.ItemName(d.dataName)
                Dim ans() As Byte = r.getFixedAnswer(Nothing)
                Try
                    If d.numerique Then
                        d.setValue(New NumericDataFormat(8 * (dp.StartOctet - 1) + dp.StartBit, d.NumberBits, IIf(dp.LittleEndian, EndianMode.Little, EndianMode.Big), d.Signe).ToInt(ans))
                    ElseIf d.Ascii Then
                        d.setText(New AsciiDataFormat(dp.StartOctet - 1, d.NumberBits \ 8).Text(ans))
                    Else
                        d.setText(byteToString(ans.Skip(dp.StartOctet - 1).Take(d.NumberBits \ 8).ToArray))
                    End If
                Catch
                End Try
            End If
        Next
    End Sub

    ' The text of the first node the path selects from n ("" when none).
    Private Shared Function xs(ByVal n As XmlNode, ByVal path As String) As String
        Return CStr(n.CreateNavigator.Evaluate("string(" & path & ")"))
    End Function

    Private Function newData(ByVal d As XmlElement) As data
        Dim dt As New data
        dt.dataName = d.GetAttribute("Name")
        Dim bits As XmlElement = d.SelectSingleNode("*[local-name()='Bits']")
        If bits Is Nothing Then
            ' Bytes: count in bytes (1 by default), ASCII text or raw hexadecimal.
            Dim bytes As XmlElement = d.SelectSingleNode("*[local-name()='Bytes']")
            dt.numerique = False
            dt.NumberBits = 8 * IIf(bytes.GetAttribute("count") = "", 1, CInt(Val(bytes.GetAttribute("count"))))
            dt.Ascii = (bytes.GetAttribute("ascii") = "1")
            Return dt
        End If
        dt.numerique = True
        dt.NumberBits = IIf(bits.GetAttribute("count") = "", 8, CInt(Val(bits.GetAttribute("count"))))
        dt.Signe = (bits.GetAttribute("signed") = "1")
        Dim scaled As XmlElement = bits.SelectSingleNode("*[local-name()='Scaled']")
        If scaled IsNot Nothing Then
            dt.Unite = scaled.GetAttribute("Unit")
            If scaled.GetAttribute("Step") <> "" Then dt.CoeffA = Val(scaled.GetAttribute("Step"))
            If scaled.GetAttribute("Offset") <> "" Then dt.CoeffB = Val(scaled.GetAttribute("Offset"))
            If scaled.GetAttribute("DivideBy") <> "" Then dt.CoeffC = Val(scaled.GetAttribute("DivideBy"))
        End If
        For Each it As XmlElement In bits.SelectNodes("*[local-name()='List']/*[local-name()='Item']")
            dt.liste = True
            dt.DataListes.Add(CInt(Val(it.GetAttribute("Value"))), it.GetAttribute("Text"))
        Next
        Return dt
    End Function

    Public Function getCurrentSession() As Byte()
        Return currentSession
    End Function

    Public Sub ChangeFlowControl(ByVal fcHex As String)
        flowControl = Left(fcHex.Replace(" ", ""), 6)
    End Sub

    Public Function isDatainListDataChanged(ByVal name As String) As Boolean
        For Each dc As DataChange In ListDataChanged
            If dc.getName = name Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' A data took a new value or text (the argument that does not apply is Long.MinValue or
    ''' "-*@NOT@*-"): every answer holding it follows, then the other data read back from those bytes.
    ''' A DTC request's answer follows its DTC records only, as the DTC editor builds it.
    ''' </summary>
    Public Sub dataChanged(ByVal name As String, ByVal value As Long, ByVal text As String, ByVal fromRequest As Boolean)
        Dim d As data = donnees.findDataByName(name)
        If d Is Nothing Then Exit Sub
        If value <> Long.MinValue Then d.setValue(CInt(value))
        If text <> "-*@NOT@*-" Then d.setText(text)
        ModiedDatainList.Clear()
        ListDataChanged.Clear()
        ModiedDatainList.Add(name)
        updateRequests(d)
        Dim i As Integer = 0
        While i < ListDataChanged.Count
            Dim dc As DataChange = ListDataChanged(i)
            i += 1
            If Not ModiedDatainList.Contains(dc.getName) Then
                ModiedDatainList.Add(dc.getName)
                updateRequests(donnees.findDataByName(dc.getName))
            End If
        End While
        ' The lists only apply to this change, so the next reading of a request sets its data again.
        ModiedDatainList.Clear()
        ListDataChanged.Clear()
    End Sub

    Private Sub updateRequests(ByVal d As data)
        For Each r As Requete In Requetes
            If r.isDataposexist(d.dataName) And Not r.isDtc Then r.UpdateData(d.dataName, d.getValue, d.getText)
        Next
    End Sub

    ''' <summary>
    ''' Answers the tester's CAN frame (hex): returns the script that sends the answer on Rid as
    ''' ISO-TP frames and reads the next request. A first frame is completed through the board.
    ''' With resend, the last answer is sent again with the flow control now expected.
    ''' </summary>
    Public Function getReponse(ByVal frameHex As String, ByVal board As DiagDevDiagXML.DiagDevDiagInterface, ByVal resend As Boolean) As FreeThreadedDOMDocument
        Dim head As String = String.Format("<can><x i='{0}'><i>{1}</i>", Xid, Rid)
        If Not resend Then
            Dim frame() As Byte = getByteArrayByString(frameHex, -1)
            Dim request() As Byte = Nothing
            If frame(0) >> 4 = 0 Then
                request = frame.Skip(1).Take(frame(0) And &HF).ToArray
            ElseIf frame(0) >> 4 = 1 Then
                ' First frame: send a flow control, read the consecutive frames that complete it.
                Dim length As Integer = (frame(0) And &HF) * 256 + frame(1)
                Dim count As Integer = Math.Ceiling((length - 6) / 7)
                Dim sb As New System.Text.StringBuilder(head & "<s><d>3000000000000000</d></s>")
                For k As Integer = 1 To count
                    sb.Append("<r n='s'/>")
                Next
                Dim doc As New FreeThreadedDOMDocument
                doc.loadXML(sb.Append("</x></can>").ToString)
                board.Interface.ExecXml(doc)
                Dim all As New List(Of Byte)(frame.Skip(2).Take(6))
                For k As Integer = 1 To count
                    all.AddRange(getByteArrayByString(doc.selectSingleNode("/can/x/r[" & k & "]/d").text, -1).Skip(1))
                Next
                request = all.Take(length).ToArray
            End If
            If request Is Nothing OrElse request.Length = 0 Then
                lastAnswer = New Byte() {&HFF}
            Else
                Dim r As Requete = Requetes.FindRequest(request)
                If r Is Nothing Then
                    lastAnswer = New Byte() {&H7F, request(0), &H11}
                Else
                    lastAnswer = r.nextAnswer(request)
                    If request(0) = &H10 AndAlso request.Length > 1 AndAlso lastAnswer(0) = &H50 Then currentSession = New Byte() {&H10, request(1)}
                End If
            End If
        End If
        Dim script As New System.Text.StringBuilder(head)
        Dim a() As Byte = lastAnswer
        If Not (a.Length = 1 AndAlso a(0) = &HFF) Then
            If a.Length <= 7 Then
                script.Append(frameXml(New Byte() {CByte(a.Length)}, a, 0))
            Else
                script.Append(frameXml(New Byte() {CByte(&H10 Or (a.Length >> 8)), CByte(a.Length And &HFF)}, a, 0))
                Dim fc As String = "<r><c>" & flowControl & "</c></r>"
                Dim blockSize As Integer = Convert.ToInt32(Mid(flowControl & "00", 3, 2), 16)
                script.Append(fc)
                Dim sn As Integer = 1
                For i As Integer = 6 To a.Length - 1 Step 7
                    ' A block size other than 0 asks for a new flow control after each block.
                    If blockSize > 0 AndAlso sn > 1 AndAlso (sn - 1) Mod blockSize = 0 Then script.Append(fc)
                    script.Append(frameXml(New Byte() {CByte(&H20 Or (sn And &HF))}, a, i))
                    sn += 1
                Next
            End If
        End If
        Dim rep As New FreeThreadedDOMDocument
        rep.loadXML(script.Append("<r n='s'/></x></can>").ToString)
        Return rep
    End Function

    ' One frame of 8 bytes: the protocol bytes, then the answer from start, padded with 00.
    Private Shared Function frameXml(ByVal pci() As Byte, ByVal a() As Byte, ByVal start As Integer) As String
        Dim f(7) As Byte
        pci.CopyTo(f, 0)
        Array.Copy(a, start, f, pci.Length, Math.Min(8 - pci.Length, a.Length - start))
        Return "<s><d>" & byteToString(f) & "</d></s>"
    End Function

    ''' <summary>Appends (or with append False, starts) the log file with a dated line.</summary>
    Public Shared Sub WriteTextToFile(ByVal text As String, ByVal context As String, ByVal append As Boolean)
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(LogFile))
            Using w As New StreamWriter(LogFile, append)
                w.WriteLine(Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & IIf(context = "-..@.0-#", "", context & " : ") & text)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>The bytes as hexadecimal, two digits each, no separator (21 80 gives "2180").</summary>
    Public Shared Function byteToString(ByVal bytes() As Byte) As String
        If bytes Is Nothing Then Return ""
        Return BitConverter.ToString(bytes).Replace("-", "")
    End Function

    ''' <summary>The first count bytes (-1: all) of hexadecimal text; Nothing when there are none.</summary>
    Public Shared Function getByteArrayByString(ByVal hex As String, ByVal count As Integer) As Byte()
        hex = hex.Replace(" ", "")
        If count < 0 Then count = hex.Length \ 2
        If count = 0 Then Return Nothing
        Dim b(count - 1) As Byte
        For i As Integer = 0 To count - 1
            b(i) = Convert.ToByte(hex.Substring(2 * i, 2), 16)
        Next
        Return b
    End Function
End Class

Option Explicit On

''' <summary>
''' Maps the decoded SentBytes value of each request whose value fits a CAN id to that request's XML node.
''' </summary>
Public Class CANMessageSet
	Dim h As New Hashtable
	Public Name As String
	Public Sub New()

	End Sub
	Public Sub New(ByVal nvg As System.Xml.XPath.XPathNavigator)
		Name = nvg.Evaluate("string(@Name)")
		Dim it As System.Xml.XPath.XPathNodeIterator = nvg.Select("*[local-name()='Requests']/*[local-name()='Request']")
		While it.MoveNext
			Dim n As System.Xml.XPath.XPathNavigator = it.Current
			Dim sb As String = CStr(n.Evaluate("string(*[local-name()='Sent']/*[local-name()='SentBytes']/text())"))
            ' SentBytes is read as hexadecimal, e.g. "1A2B" gives 6699. More than eight digits
            ' would overflow the Integer key and can be no CAN id, so such a request is not added.
            If Len(sb) > 8 Then Continue While
            Dim id As Integer = CInt(Val("&H" + sb))
            ' Hashtable.Add throws on a duplicate key, so two requests with the same sent bytes
            ' stop this constructor.
            Add(id, n)
		End While
	End Sub

	Public Function ContainsKey(ByVal i As Integer) As Boolean
		Return h.ContainsKey(i)
    End Function
    Public Sub Add(ByVal i As Integer, ByVal f As System.Xml.XPath.XPathNavigator)
        ' A clone is stored because the iterator's current navigator moves on with the next
        ' MoveNext.
        h.Add(i, f.Clone)
    End Sub

    Public Function Item(ByVal i As Integer) As System.Xml.XPath.XPathNavigator
        Return CType(h.Item(i), System.Xml.XPath.XPathNavigator)
    End Function
End Class

''' <summary>
''' A structure to keep track of the info during the trace
''' </summary>
Public Structure DiagFrame
	Public Address As Byte
    Public IsRequest As Boolean
    Public Bytes() As Byte
    Public Sub New(ByVal Addr As Byte, ByVal Req As Boolean, ByVal b() As Byte)
        Address = Addr
        IsRequest = Req
        Bytes = b
    End Sub
End Structure

Public Structure DiagReference
    Public Address As Byte
    Public FunctionName As String
    Public IsRequest As Boolean
    Public Sub New(ByVal Addr As Byte, ByVal Name As String, ByVal Req As Boolean)
        Address = Addr
        FunctionName = Name
        IsRequest = Req
    End Sub
End Structure

''' <summary>
''' A structure to keep track of the info during the trace
''' </summary>
Public Structure DiagInfos
	Public Address As Byte
	Public XId As Integer
	Public RId As Integer
	Public Sub New(ByVal a As Byte, ByVal xi As Integer, ByVal ri As Integer)
		Address = a
		XId = xi
		RId = ri
	End Sub
End Structure

''' <summary>
''' DiagOnCANAddressing manages 2 keys sets to access the names and the addressing
''' of a Diagnostic requests sent in DiagOnCAN Format
''' The first one is the XId of the DiagOnCAN sender, givving access to the Request name
''' The second one is the RId of the Diag tool
''' 
'''  Note : a Function name may correspond to several XIds. Just the first one
'''  will be recorded
''' </summary>
Public Class DiagOnCANAddressing
	Dim h As New Hashtable 'XId <-> Name, Address
    Dim f As New Hashtable 'Function Name <-> ID addressing infos
	Sub New()

	End Sub
	Public Sub New(ByVal xit As System.Xml.XPath.XPathNodeIterator)
		While xit.MoveNext
			Dim nvg As System.Xml.XPath.XPathNavigator = xit.Current
            Dim xidText As String = ""
            Dim ridText As String = ""
			Dim xid As Integer = 0
            Dim rid As Integer = 0
			Dim a As Byte = 0
            Dim n As String = ""
			' The Byte conversion needs @Address to be a number from 0 to 255, and it runs outside
			' the Try blocks below.
			a = CByte(nvg.Evaluate("number(@Address)"))
			n = CStr(nvg.Evaluate("string(@Name)"))
			xidText = CStr(nvg.Evaluate("string(*[local-name()='XId']/text())"))
			ridText = CStr(nvg.Evaluate("string(*[local-name()='RId']/text())"))
			' An empty XId or RId leaves the id at 0, and 0 means "absent": it is not registered
			' below.
			If Len(xidText) Then xid = CInt(xidText)
			If Len(ridText) Then rid = CInt(ridText)
			' XIds and RIds share table h, so a repeated id, or an RId equal to an earlier XId,
			' makes Add throw. The first record stays and the clash is only reported. Each Add has
			' its own Try so that one clash does not skip the other registrations.
			Try
				If (xid) Then Add(xid, New DiagReference(a, n, True)) 'Register the Xid ->.. record
			Catch ex As Exception
				MsgBox("Add Xid " & xid & " " & a & " " & n & vbNewLine & ex.ToString)
			End Try
			Try
				If (rid) Then Add(rid, New DiagReference(a, n, False)) 'Register the Rid ->.. record
			Catch ex As Exception
				MsgBox("Add Rid " & rid & " " & a & " " & n & vbNewLine & ex.ToString)
			End Try
			Try
                ' The name record is stored even when both ids are 0. A repeated name keeps its
                ' first record.
                Add(n, New DiagInfos(a, xid, rid)) 'Register the Name -> ... record
			Catch ex As Exception
				MsgBox("Add fname Xid " & xid & "Rid " & rid & " " & a & " " & n & vbNewLine & ex.ToString)
			End Try
		End While
	End Sub
	''' <summary>
	''' Indicate if an Id has already been encoutered
	''' </summary>
	Public Function ContainsKey(ByVal i As Integer) As Boolean
		Return h.ContainsKey(i)
    End Function
    Public Function ContainsKey(ByVal n As String) As Boolean
		Return f.ContainsKey(n)
	End Function
    Private Sub Add(ByVal i As Integer, ByVal d As DiagReference)
		h.Add(i, d)
	End Sub
    Private Sub Add(ByVal n As String, ByVal di As DiagInfos)
        f.Add(n, di)
    End Sub
    ''' <summary>
    ''' An unknown id returns a zeroed DiagReference (address 0, no name) rather than Nothing, so
    ''' check ContainsKey first.
    ''' </summary>
    Public Function Item(ByVal i As Integer) As DiagReference
        Return CType(h.Item(i), DiagReference)
    End Function
    ''' <summary>
    ''' An unknown name likewise returns a zeroed DiagInfos.
    ''' </summary>
    Public Function Item(ByVal n As String) As DiagInfos
        Return CType(f.Item(n), DiagInfos)
    End Function
    Public Function FunctionNames() As IEnumerable
        Return f.Keys
    End Function
End Class

''' <summary>
''' Class to keep track of the diagnostic addresses
''' </summary>
Public Class DiagnosticTargets
	''' <summary>
	''' Keys are boxed Bytes. A boxed Integer of the same value would not match, which is why every
	''' lookup takes a Byte.
	''' </summary>
	Dim h As New Hashtable 'Address <-> XML Ecu description
	Public Sub New()
	End Sub
	Public Function ContainsKey(ByVal address As Byte) As Boolean
		Return h.ContainsKey(address)
	End Function

	''' <summary>
	''' Storing info in the dictionnary
	''' </summary>
	''' <param name="address">the ECU diagnostic address</param>
    Default Public Property Item(ByVal address As Byte) As System.Xml.XPath.XPathNavigator
        Get
            Return CType(h.Item(address), System.Xml.XPath.XPathNavigator)
        End Get
        Set(ByVal Value As System.Xml.XPath.XPathNavigator)
            ' Set adds or replaces, while Add throws when the address is already present.
            h.Item(address) = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns "" for an address with no description.
    ''' </summary>
    Public Function EcuName(ByVal address As Byte) As String
        Dim nvg As System.Xml.XPath.XPathNavigator = h.Item(address)
        If nvg IsNot Nothing Then
            Return nvg.Evaluate("string(@Name)")

        End If
        Return ""

	End Function
	Public Sub Add(ByVal address As Byte, ByVal Target As System.Xml.XPath.XPathNavigator)
		h.Add(address, Target)
	End Sub
	Public Sub Remove(ByVal address As Byte)
		h.Remove(address)
	End Sub
End Class

Public Class TimedEvent
	Implements IComparable
    Public time As DateTime
    Public Sub New(ByVal T As DateTime)
        time = T
    End Sub
	''' <summary>
	''' Orders events by time so that Events can be sorted chronologically. Comparing with anything
	''' but a TimedEvent throws.
	''' </summary>
	Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Return time.CompareTo(CType(obj, TimedEvent).time)
    End Function

End Class

Public Class CANFRame
	Inherits TimedEvent
	Public id As Integer
	Public length As Byte
	<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
	Public data() As Byte
    ''' <summary>
    ''' d holds two hex digits per byte, e.g. "0211" gives 2 bytes. An odd trailing digit is
    ''' ignored, and "" gives an empty array.
    ''' </summary>
    Public Sub New(ByVal T As DateTime, ByVal i As Integer, ByVal d As String)
		MyBase.New(T)
		id = i
		Dim l As Integer = d.Length \ 2
        ReDim data(l - 1)
        Hexadecimal.FromHex(data, 0, d, 0, l)
    End Sub
	Private Shared sb As New System.Text.StringBuilder(16)
	Public Delegate Sub FrameHandler(ByVal f As CANFRame)
End Class
''' <summary>
''' Reassembles segmented diagnostic messages from CAN frames in ISO 15765-2 style, answering each
''' First and Consecutive Frame with a Flow Control on RId. DiagHandler and CANHandler must be set
''' before the first frame arrives.
''' </summary>
Public Class DiagnosticOnCANSegmentationHandler

    ''' <summary>
    ''' Member order gives the values 0 to 3, matching the frame type in the high nibble of the
    ''' first data byte.
    ''' </summary>
    Enum FrameType
        SF
        FF
        CF
        FC
    End Enum
	Enum SegmentationState
		WaitingRequest
		RequestInProgress
        WaitingReply
        ReplyInProgress
    End Enum
    Private State As SegmentationState = SegmentationState.WaitingRequest
    Public DiagHandler As DiagnosticHandler
    Public CANHandler As CANEmitter
    Public XId As Integer
    Public RId As Integer
    Public Delegate Sub DiagnosticHandler(ByVal b() As Byte)
    Private buffer() As Byte
    Public Delegate Sub CANEmitter(ByVal i As Integer, ByVal N As Integer, ByVal data() As Byte)
    Private FC(7) As Byte
    Public Sub New()
        ' Flow Control "continue to send" with block size 1 and separation time 0. The sender then
        ' waits for a new Flow Control after every Consecutive Frame, which is why one is sent per
        ' frame below.
        FC(0) = &H30
        FC(1) = 1
    End Sub
    Private i As Integer
    Private NBytes As Integer
    Public Sub Handler(ByVal f As CANFRame)
        ' Needs at least one data byte. High nibbles above 3 fall to Case Else.
        Dim ft As FrameType = CType(CByte(f.data(0) >> 4), FrameType)
        Select Case ft
            Case FrameType.SF 'Single Frame
                Select Case State
                    Case SegmentationState.WaitingReply
                    Case SegmentationState.WaitingRequest
                End Select
                ' The Single Frame length is the low nibble, at most 7 in an 8-byte frame. A
                ' length of 0 gives an empty buffer.
                NBytes = f.data(0) And &HF 'Get the number of bytes inside the CAN Frame
                ' A fresh array on every SF and FF keeps a buffer already passed to DiagHandler
                ' from being overwritten.
                ReDim buffer(NBytes - 1)
                Array.Copy(f.data, 1, buffer, 0, NBytes) 'Copy it in the buffer
                DiagHandler.Invoke(buffer) 'Distribute the buffer
                State = SegmentationState.WaitingReply
            Case FrameType.FF 'First Frame
                Select Case State
                    Case SegmentationState.WaitingReply
                    Case SegmentationState.WaitingRequest
                End Select
                ' The length is 12 bits: the low nibble followed by the next byte, e.g. 10 14
                ' gives 20 bytes.
                NBytes = ((f.data(0) And &HF) << 8) + f.data(1)
                ' At least 6 bytes, so the First Frame's 6 payload bytes always fit.
                ReDim buffer(Math.Max(NBytes, 6) - 1)
                Array.Copy(f.data, 2, buffer, 0, 6)
                i = 6
                CANHandler.Invoke(RId, 8, FC) 'Ask for more
                State = SegmentationState.RequestInProgress
            Case FrameType.CF 'Consecutive Frame
                Select Case State
                    Case SegmentationState.RequestInProgress
                        ' Only the remaining bytes are copied, but i grows by 7. For 20 bytes, i
                        ' goes 6, 13, 20 and the buffer is delivered after the second CF. For 15
                        ' bytes, the last CF copies 2 and i reaches 20.
                        Dim j As Integer = Math.Min(7, NBytes - i)
                        Array.Copy(f.data, 1, buffer, i, j)
                        i += 7
                        If i < NBytes Then
                            CANHandler.Invoke(RId, 8, FC)
                        Else
                            DiagHandler.Invoke(buffer) 'Distribute the buffer
                            State = SegmentationState.WaitingReply
                        End If
					Case Else
						' A CF outside a segmented transfer drops back to waiting.
						State = SegmentationState.WaitingRequest

				End Select
			Case FrameType.FC 'Flow Control frame
				Select Case State
					Case SegmentationState.WaitingReply
					Case SegmentationState.ReplyInProgress
				End Select
				' Flow Control and unknown frames reset the state, and any partly filled buffer is
				' abandoned.
				State = SegmentationState.WaitingRequest
			Case Else 'Unrecognized frame. Do what ?
				Select Case State
					Case SegmentationState.WaitingReply
					Case SegmentationState.ReplyInProgress
				End Select
				State = SegmentationState.WaitingRequest
		End Select
	End Sub
End Class
''' <summary>
''' a class to keep track of a byte transmitted over the K line
''' </summary>
Public Class KByte
	Inherits TimedEvent
	Public b As Byte
    Public Sub New(ByVal T As DateTime, ByVal d As String)
        MyBase.New(T)
		Dim a(0) As Byte
        ' Only the first two hex digits of d are read.
        Hexadecimal.FromHex(a, 0, d, 0, 1)
		b = a(0)
	End Sub
End Class

''' <summary>
''' a class to sign a breaj condition on the K line
''' </summary>
Public Class KBreak
    Inherits TimedEvent
    Public Sub New(ByVal T As DateTime)
        MyBase.New(T)
    End Sub
End Class
''' <summary>
''' a class to keep track of stats on a given event type, such as message or K byte
''' </summary>
Public Class StatData
    Public FirstTime As DateTime
    Public LastTime As DateTime
	Public Count As Integer
    ''' <summary>
    ''' Created at the first occurrence, so Count starts at 1.
    ''' </summary>
    Public Sub New(ByVal t As DateTime)
        FirstTime = t
        LastTime = t
		Count = 1
	End Sub

    Public Sub Update(ByVal t As DateTime)
		LastTime = t
        Count += 1
	End Sub
End Class

''' <summary>
''' A class to encapsulate an hashtable of StatData
''' </summary>
Public Class CANStatdata
	Dim h As New Hashtable 'Id <-> stat

	Public Sub New()

	End Sub
	Public Function ContainsKey(ByVal i As Integer) As Boolean
		Return h.ContainsKey(i)
	End Function
    Public Function Item(ByVal i As Integer) As StatData
		Return CType(h.Item(i), StatData)
    End Function
    Public Sub Add(ByVal i As Integer, ByVal s As StatData)
		h.Add(i, s)
    End Sub
    Public ReadOnly Property Count As Integer
        Get
            Return h.Count
        End Get
    End Property
    Public Function Keys() As IEnumerable
		Return h.Keys
	End Function
End Class

''' <summary>
''' A class to trace a the log as read from a DiagSpy trace file
''' </summary>
Public Class DiagSpyTrace
      Public Events As ArrayList
	Public Ids As CANStatdata 'All Ids
    Public Kstats As StatData 'K line events
    Public KBaudRate As Integer
    Public CANBaudRate As Integer
    Public StartTime As DateTime
    ''' <summary>
    ''' Serial Key of the Interface in the XML Log
    ''' </summary>
    Public InterfaceNumber As String
    ''' <summary>
    ''' How to read in a XML trace and display the good way ?
    ''' </summary>
    Public Sub New(ByVal stream As System.IO.Stream)

        Dim xtr As New xml.XmlTextReader(stream) 'In .net framework v1.1 : System.xml.XmlTextReader(stream)
        ' With no resolver, DTDs and other external resources named in the log are not fetched.
        xtr.XmlResolver = Nothing
        Dim r As System.xml.XmlReader = xtr

        Dim brk As Boolean
        Dim value As String
        Dim ev As String
        Dim Value2 As String
        Dim id As Integer
        Dim Origin As New DateTime(1901, 1, 1)
        ' Ticks minus ToFileTime equals the tick count of 1601-01-01 plus the local UTC offset for
        ' 1901. Origin therefore becomes the Windows file-time epoch shifted to local time, so the
        ' timings value, in milliseconds since that epoch, yields local time.
        Dim ts As System.TimeSpan = New TimeSpan(Origin.Ticks - Origin.ToFileTime)
        Origin = New DateTime(ts.Ticks)
        Ids = New CANStatdata
        Events = New ArrayList
        Dim st As StatData
        Dim t As DateTime
        While r.Read
            Select Case r.NodeType
                Case xml.XmlNodeType.ProcessingInstruction
                    Value2 = r.Value
                    ev = r.Name
                    Select Case ev
                        Case "CANBaudRate" : CANBaudRate = CInt(Value2)
                        Case "SerialBaudRate" : KBaudRate = CInt(Value2)
                        Case "SerialNumber" : InterfaceNumber = Value2
                        Case "xml-stylesheet"
                        ' Val only reads "." as a decimal point, hence the Replace: "1500,5" gives
                        ' 15,005,000 ticks. This instruction must precede the first <t>, because
                        ' times are offsets from StartTime.
                        Case "timings" : StartTime = Origin.AddTicks(CLng(Val(Replace(Value2, ",", ".")) * 10000))
                        Case Else
                            ' Each unknown processing instruction raises its own message box.
                            ' xml-stylesheet is ignored.
                            MsgBox(r.Name & ":" & Value2)
                    End Select
                Case xml.XmlNodeType.Element
                    ev = r.LocalName
                    Select Case ev
                        ' A <bk> inside <k> marks a break. Each <k> clears the flag and the data.
                        Case "bk" : brk = True
                        Case "k"
                            brk = False : Value2 = ""
                        Case "r"
                            id = CInt(r.GetAttribute("i"))
                        Case "t"
                    End Select
                ' Keeps the last text node: </d> copies it into Value2, and </t> reads it as the
                ' time.
                Case xml.XmlNodeType.Text : value = r.Value
                Case xml.XmlNodeType.EndElement
                    ev = r.LocalName
                    Select Case ev
                        Case "k"
                            If brk Then
                                ' A break that carries data adds no event. Kstats counts bytes
                                ' only, not breaks.
                                If Value2.Length = 0 Then Events.Add(New KBreak(t))
                            Else : Events.Add(New KByte(t, Value2))
                                If Kstats Is Nothing Then
                                    Kstats = New StatData(t)
                                Else : Kstats.Update(t)
                                End If
                            End If
                        Case "r"
                            ' Value2 holds the data of the last </d>. Ids keeps one StatData per
                            ' CAN id.
                            Events.Add(New CANFRame(t, id, Value2))
                            If Ids.ContainsKey(id) Then
                                st = Ids.Item(id)
                                st.Update(t)
                            Else : Ids.Add(id, New StatData(t))
                            End If
                        Case "t"
                            ' <t> is in whole milliseconds from StartTime, at 10,000 ticks per
                            ' millisecond. It must close before the </k> or </r> of its event.
                            t = StartTime.AddTicks(CLng(value) * 10000L)
                        Case "d"
                            Value2 = value
                    End Select
            End Select
        End While
    End Sub
End Class

' Models one simulated diagnostic request and the reply it produces. The constructor splits the
' position list into parameter fields, which are read from incoming request bytes, and data
' fields, which are written into a fixed reply buffer, and builds bit masks for both. An incoming
' request goes through nextAnswer, which either walks a stored answer list or calls
' getFixedAnswer; getFixedAnswer decodes the parameters into the parent's data store and then
' picks the fixed reply or a 7F negative reply from the session and the flags. UpdateData and
' AnswerRefresh encode values into FixedAnswer through a bit-array pipeline (getValueByByte or the
' text encoders, then ShiftArray, then DataValuefromBitArray) and merge them with the per-item
' masks. udpateAllDataPosition decodes the affected fields back out and raises DataEvents and
' RequestDataChanged, while FixedAnswer, the masks and the position lists are shared state that
' Releaserequest finally clears.
Imports DDT2000BuilderLibXml

Public Class Requete
    Public Nom As String
    ''' <summary>
    ''' Request mask with one byte per request byte: 0xFF marks a fixed byte, and CreateMask clears
    ''' the bits of each parameter field to 0.
    ''' </summary>
    Private mask() As Byte
    Public requete() As Byte
    Public Event DataEvents(ByVal DataName As String)
    Public Event RequestDataChanged(ByVal DataList As ArrayList)
    ''' <summary>
    ''' Position items flagged as parameters, describing bit fields inside the incoming request; it
    ''' stays Nothing when the list has none.
    ''' </summary>
    Private mvar_ParamPos As DataPositionItems
    ''' <summary>
    ''' Position items that are not parameters, describing bit fields inside FixedAnswer; when it is
    ''' Nothing the constructor ends before building data masks and running the DTC check.
    ''' </summary>
    Private mvar_DataPos As DataPositionItems
    Public datapos As DataPositionItems
    Public isActive As Boolean
    Public WithEvents Parent As Fonction
    ''' <summary>
    ''' Names of the data (non-parameter) items, sorted in the constructor and searched by
    ''' isDataposexist.
    ''' </summary>
    Private DataposExist As ArrayList
    ''' <summary>
    ''' Sessions in which the fixed reply is given; getFixedAnswer and SessionListContainsBytes
    ''' compare only the first two bytes of each entry.
    ''' </summary>
    Friend SessionList As New ArrayList
    ''' <summary>
    ''' Stored replies used when AnswerByList is True, handed out in turn by nextAnswer.
    ''' </summary>
    Private Answer As ArrayList
    ''' <summary>
    ''' The reply buffer, sized in the constructor to the reply length plus shiftbytes; UpdateData
    ''' and AnswerRefresh write data fields into it in place.
    ''' </summary>
    Private FixedAnswer() As Byte
    ''' <summary>
    ''' Position of the next stored reply in Answer; nextAnswer wraps it back to 0 after the last
    ''' entry.
    ''' </summary>
    Private indexAnswer As Integer
    Public AnswerByList As Boolean
    Public NegativeAnswer As Boolean
    Public Noreply As Boolean
    ''' <summary>
    ''' Third byte of the negative reply that getFixedAnswer builds when NegativeAnswer is set.
    ''' </summary>
    Public NegativeCode As Byte = &H11
    ''' <summary>
    ''' Scratch buffer holding the encoded text bytes inside UpdateData.
    ''' </summary>
    Private loc_Octet() As Byte
    Private shiftBytescount As Integer
    ''' <summary>
    ''' Per-data-item masks keyed by data name, each as long as the bytes the item spans, with the
    ''' item's bits at 0 and all other bits at 1.
    ''' </summary>
    Public DataPosmask As Hashtable
    ''' <summary>
    ''' Text items decoded by the last udpateAllDataPosition call; the same list is cleared and
    ''' passed with RequestDataChanged on every call.
    ''' </summary>
    Private DataListe As ArrayList


    ''' <summary>
    ''' Set by checkforDTC; when True, setFixAnswer accepts a reply of any length.
    ''' </summary>
    Private DTC As Boolean = False
    Friend DTCConf As New DTCClass(Me)

    Public statusReprog As Byte = 0

    ''' <summary>
    ''' Constructeur 
    ''' </summary>
    Sub New(ByVal name As String, ByVal request() As Byte, ByVal parentFonction As Fonction, ByVal longueur_reponse As Integer, _
       ByVal shiftbytes As Integer, Optional ByVal dpListe As DataPositionItems = Nothing, Optional ByVal replyBytes() As Byte = Nothing)

        Nom = name
        ' A missing request is logged and replaced by two 0xFF bytes, which the steps below then
        ' use as the request.
        If request Is Nothing Then
            Fonction.WriteTextToFile("Request : " & name & ", in Ecu : " & parentFonction.name & ", is not valid, bad description for request bytes", "-..@.0-#", True)
            request = New Byte() {&HFF, &HFF}
            MsgBox("Ecu error please show Log file")
        End If
        requete = request
        datapos = dpListe
        ' Example: a reply length of 10 with shiftbytes 2 gives a 12-byte buffer, indexes 0 to 11.
        ReDim FixedAnswer(longueur_reponse + shiftbytes - 1)
        Answer = New ArrayList
        shiftBytescount = shiftbytes ' mandatory DO not forget 
        DataposExist = New ArrayList
        isActive = True
        If Not datapos Is Nothing Then
            ' Items with param set go to mvar_ParamPos and the rest to mvar_DataPos; this split
            ' must come before CreateMask, which reads mvar_ParamPos.
            For Each itm As DataPositionItem In dpListe
                If itm.param Then
                    If mvar_ParamPos Is Nothing Then mvar_ParamPos = New DataPositionItems
                    mvar_ParamPos.AddData(itm)
                Else ' c'est des datas
                    If mvar_DataPos Is Nothing Then mvar_DataPos = New DataPositionItems
                    mvar_DataPos.AddData(itm)
                    DataposExist.Add(itm.dataName)

                End If
            Next
        End If

        mask = CreateMask()
        ' On Error Resume Next stays in force for the rest of the constructor, so a runtime error
        ' in any later step is passed over and execution goes on with the next statement.
        On Error Resume Next
        DataposExist.Sort()
        Err.Clear()
        DataListe = New ArrayList
        If Not replyBytes Is Nothing Then
            ' Reply bytes are copied from index 0; any beyond the buffer's end raise errors that
            ' the active On Error Resume Next passes over, so they are dropped.
            For i As Integer = 0 To UBound(replyBytes)
                FixedAnswer(i) = replyBytes(i)
            Next
        End If
        ' The first reply byte is always the service byte plus 0x40, whatever replyBytes held: a
        ' request starting 0x22 gets a reply starting 0x62.
        FixedAnswer(0) = requete(0) + 64
        ' When the request's second byte is fully fixed in the mask, it is echoed into the reply's
        ' second byte for this service.
        If requete(0) = &H21 And mask(1) = &HFF Then FixedAnswer(1) = requete(1) ' Basic pattern  
        AnswerByList = False
        Parent = parentFonction
        DataPosmask = New Hashtable
        ' Without data items there are no data masks to build and checkforDTC is not reached, so
        ' such a request is never treated as DTC.
        If mvar_DataPos Is Nothing Then Exit Sub
        For Each itm As DataPositionItem In mvar_DataPos
            Dim LocDataMask As New DataMask(itm.dataName, 1)
            Dim Numberbits As Integer
            Dim startbit As Integer
            Dim startbyte As Integer
            Dim LittleEndian As Boolean
            With itm
                Numberbits = .data.NumberBits
                startbit = .StartBit
                startbyte = .StartOctet
                LittleEndian = .LittleEndian
            End With
            ' The mask spans byteCount(Numberbits, startbit) bytes counted from the item's own
            ' first byte, not from the start of the reply.
            If ((startbit + Numberbits) Mod 8 = 0) Then
                LocDataMask.RedimMask((startbit + Numberbits) \ 8)
            Else
                LocDataMask.RedimMask(((startbit + Numberbits) \ 8) + 1)
            End If
            For k As Integer = 1 To LocDataMask.mask.Length
                LocDataMask.mask(k - 1) = &HFF
            Next
            ' With ForData True the apply routines ignore startbyte and clear bits from index 0 of
            ' this short mask. Example: big-endian, startbit 2, 4 bits gives one byte with bits 5
            ' to 2 cleared, 0xC3.
            If LittleEndian Then
                littleendianapplymask(LocDataMask.mask, startbyte, startbit, Numberbits, False, True)
            Else
                bigendianapplymask(LocDataMask.mask, startbyte, startbit, Numberbits, False, True)
            End If
            ' Create a local hashtable datamask
            DataPosmask.Add(LocDataMask.getName, LocDataMask)
        Next
        checkforDTC()
        ' A request recognised as DTC gets the two-byte fixed reply 57 00; setFixAnswer accepts it
        ' whatever the buffer length because isDtc is already True.
        If isDtc Then
            setFixAnswer(New Byte() {&H57, &H0})
        End If
    End Sub

    Public Function getCodeService() As Byte
        Return requete(0)
    End Function
    ''' <summary>
    ''' Builds the request mask: every byte starts at 0xFF and CreateRequestMask clears each
    ''' parameter's bits, so a request with no parameters stays all 0xFF and isMasked returns False.
    ''' </summary>
    Public Function CreateMask() As Byte()
        Dim newMask(UBound(requete)) As Byte ' Hypothese supprimer UBdound ==> risque 0 au lieu de 255
        For i As Integer = LBound(newMask) To UBound(newMask)
            newMask(i) = &HFF
        Next
        If Not mvar_ParamPos Is Nothing Then
            Me.CreateRequestMask(mvar_ParamPos, newMask, True)
        End If

        Return newMask

    End Function

    Private Sub CreateRequestMask(ByVal AllDataPos As DataPositionItems, ByVal mask() As Byte, Optional ByVal isParam As Boolean = True)

        ' Clears each parameter's bits in mask in place; StartOctet is 1-based, so StartOctet - 1
        ' is passed as the byte index.
        For Each itm As DataPositionItem In AllDataPos
            Dim BitLen As Integer
            Dim rightshift As Double
            Dim StartBit As Integer
            Dim StartOctet As Integer
            Dim Endian As Boolean
            Dim Signed As Boolean
            StartBit = itm.StartBit
            StartOctet = itm.StartOctet
            Endian = itm.LittleEndian
            With itm.data
                BitLen = .NumberBits
                Signed = .Signe
                ' Items whose first byte lies past the request's length are skipped without error.
                If StartOctet <= mask.Length Then

                    rightshift = 0
                    Try
                        If Endian Then
                            littleendianapplymask(mask, StartOctet - 1, StartBit, BitLen, Signed)
                        Else
                            bigendianapplymask(mask, StartOctet - 1, StartBit, BitLen, Signed)
                        End If
                    Catch Ex As ExceptionEr
                        Throw New ExceptionEr(0, Ex.ToString & " Parameter : " & itm.dataName)
                    End Try
                End If
            End With

        Next

    End Sub

    ''' <summary>
    ''' Sub local pour big endian
    ''' </summary>
    ''' <remarks>ajout de l'argument signed</remarks>
    Private Sub bigendianapplymask(ByVal inBuf() As Byte, ByVal startByte As Integer, ByVal offset As Integer, ByVal nbits As Integer, _
    Optional ByVal signed As Boolean = False, Optional ByVal ForData As Boolean = False)
        Dim byteIndex As Integer
        Dim relativePos As Integer
        Dim localoffset As Integer
        Dim localStartByte As Integer
        Dim idx As Integer
        ' localStartByte is the number of bytes the field spans: offset 6 with 5 bits covers 11
        ' bits, so 2 bytes. For a request mask these bytes must all lie at or after startByte, or
        ' ExceptionEr is raised.
        If (offset + nbits) Mod 8 = 0 Then
            localStartByte = (offset + nbits) \ 8
        Else
            localStartByte = ((offset + nbits) \ 8) + 1
        End If
        If Not ForData Then
            If localStartByte > (inBuf.Length - startByte) Then
                Throw New ExceptionEr(1, "Request :" & Nom & ", is bad.")
            End If
        End If
        If Not ForData Then
            ' Bit offsets count from the most significant bit: field bit n lands in byte (n +
            ' offset) \ 8 past startByte, at bit 7 - ((n + offset) Mod 8). Example: offset 6 with
            ' 3 bits clears bits 1 and 0 of the first byte and bit 7 of the next.
            For byteIndex = 0 To nbits - 1
                relativePos = ((byteIndex + offset) \ 8) + startByte
                localoffset = 7 - ((byteIndex + offset) Mod 8)
                inBuf(relativePos) = inBuf(relativePos) And (&HFF Xor CByte(2 ^ localoffset))
            Next
        Else
            ' For a data mask the buffer is the item's own mask, so indexes start at 0 and
            ' startByte is not used.
            For byteIndex = 0 To nbits - 1
                idx = ((byteIndex + offset) \ 8)
                localoffset = 7 - ((byteIndex + offset) Mod 8)
                inBuf(idx) = inBuf(idx) And (&HFF Xor CByte(2 ^ localoffset))

            Next
        End If

    End Sub
    Private Sub littleendianapplymask(ByVal inBuf() As Byte, ByVal startByte As Integer, ByVal offset As Integer, ByVal nbits As Integer, _
    Optional ByVal signed As Boolean = False, Optional ByVal ForData As Boolean = False)
        Dim byteIndex As Integer
        Dim relativePos As Integer
        Dim localoffset As Integer
        Dim localStartByte As Integer
        Dim idx As Integer
        If (offset + nbits) Mod 8 = 0 Then
            localStartByte = (offset + nbits) \ 8
        Else
            localStartByte = ((offset + nbits) \ 8) + 1
        End If
        If Not ForData Then
            If localStartByte > (inBuf.Length - startByte) Then
                Throw New ExceptionEr(1, "Request :" & Nom & ", is bad.")
            End If
        End If
        If Not ForData Then
            ' For a request mask the spanned bytes are reversed in place before any bits are
            ' cleared.
            Array.Reverse(inBuf, startByte, localStartByte)
        End If
        If Not ForData Then
            ' Bits count from the least significant bit, bit (n + offset) Mod 8. Example: offset 3
            ' with 2 bits clears bits 3 and 4 of byte startByte, turning 0xFF into 0xE7.
            For byteIndex = 0 To nbits - 1
                relativePos = ((byteIndex + offset) \ 8) + startByte
                localoffset = (byteIndex + offset) Mod 8
                inBuf(relativePos) = inBuf(relativePos) And (&HFF Xor CByte(2 ^ localoffset))
            Next
        Else
            For byteIndex = 0 To nbits - 1
                idx = ((byteIndex + offset) \ 8)
                localoffset = (byteIndex + offset) Mod 8
                inBuf(idx) = inBuf(idx) And (&HFF Xor CByte(2 ^ localoffset))

            Next
        End If

    End Sub

    Public Function getTextMask() As String
        Dim MaskString As String
        Dim i As Integer
        ' Each byte is written as two hex digits after a space, so a mask of FF FF 00 gives the
        ' text ' FF FF 00', leading space included.
        For i = LBound(mask) To UBound(mask)
            MaskString = MaskString & " " & Right("0" & Hex(mask(i)), 2)
        Next i
        Return MaskString
    End Function
    ''' <summary>
    ''' Returns the mask array itself, so a caller writing into it changes this request's mask.
    ''' </summary>
    Public Function getMask() As Byte()

        'read only
        Return mask
    End Function
    ReadOnly Property isMasked() As Boolean
        Get
            ' True as soon as any byte has a cleared bit, meaning the request has at least one
            ' parameter field inside it.
            For i As Integer = LBound(mask) To UBound(mask)
                If (mask(i) And &HFF) <> &HFF Then Return True
            Next i
            Return False
        End Get

    End Property
    Public Function getDatapos() As DataPositionItems
        Return mvar_DataPos
    End Function
    Public Function getParampos() As DataPositionItems
        Return mvar_ParamPos
    End Function
    Public Function isDataposexist(ByVal name As String) As Boolean
        ' Returns False when no data items exist, because the function then ends without a Return.
        If DataposExist.Count > 0 Then
            Return DataposExist.Contains(name)
        End If
    End Function

    Public Function addAnswer(ByVal AnswerByte() As Byte) As Boolean
        Try
            ' Stores a copy of the bytes, so later changes to the caller's array do not reach the
            ' stored reply.
            Dim buff(UBound(AnswerByte)) As Byte
            AnswerByte.CopyTo(buff, 0)
            Answer.Add(buff)
            Return True
        Catch ex As Exception
            ' Errors go to a message box, and the result is False.
            MsgBox("Error Request Object : AddAnswer with object added: " & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Function retourne la prochaine answer si Answer par Liste
    ''' </summary>
    Public Function nextAnswer(ByVal requestByte() As Byte) As Byte()
        ' Outside list mode, a request starting 0x10 is answered with its first two bytes, the
        ' first raised by 0x40 (10 03 gives 50 03). Because c holds two bytes, this path expects a
        ' request of at most two bytes. Every other request goes to getFixedAnswer.
        If Not AnswerByList Then
            If requestByte(0) = &H10 Then
                Dim c(1) As Byte
                requestByte.CopyTo(c, 0)
                c(0) += 64
                Return c
            Else
                Return getFixedAnswer(requestByte)
            End If
        End If
        Dim rtb() As Byte
        Try

            ' An index outside the list, such as on an empty list, yields three zero bytes instead
            ' of a stored reply.
            rtb = CType(Answer.Item(indexAnswer), Byte())
        Catch
            ReDim rtb(2)
            rtb(0) = 0
            rtb(1) = 0
            Return rtb
        End Try
        ' The index wraps, so with three stored replies successive calls return entries 0, 1, 2,
        ' 0.
        indexAnswer += 1
        If indexAnswer > Answer.Count - 1 Then indexAnswer = 0
        ' A stored one-byte 0x00 entry stands for the fixed reply, which lets a list mix stored
        ' replies with the live FixedAnswer.
        If rtb.Length < 2 And rtb(0) = 0 Then
            Return FixedAnswer
        Else
            Return rtb
        End If
    End Function

    ''' <summary>
    ''' The setter ignores its value; only Answer.Count decides the result.
    ''' </summary>
    Public Property haveAnswer() As Boolean
        Get
            If Answer.Count > 0 Then Return True
            Return False
        End Get
        Set(ByVal Value As Boolean)
            'lecture seule
        End Set
    End Property

    Public Sub resetAnswer()
        indexAnswer = 0
    End Sub
    Public Property isLastAnswer() As Boolean
        Get
            ' True when the index points at the last stored reply; with an empty list Count - 1 is
            ' -1, so the result is False.
            If indexAnswer = Answer.Count - 1 Then Return True
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Function selectedAnswer() As Integer
        Return indexAnswer
    End Function

    Public Function answerCount() As Integer
        Return Answer.Count

    End Function
    Public Function getListAnswer() As ArrayList
        Return Answer
    End Function
    Public Sub setListAnswer(ByVal listAnswer As ArrayList)
        ' The list is taken as given, not copied, and indexAnswer is not reset.
        Answer = listAnswer
    End Sub
    Public Function getAswerIndex() As Integer
        Return indexAnswer
    End Function
    Public Function getAnswerbyByteArray(ByVal btArray() As Byte) As Byte()
        Dim itm As Byte()
        ' Matches by reference with Is, not by content, and returns Nothing when the array is not
        ' in the list.
        For Each itm In Answer
            If itm Is btArray Then
                Return itm
            End If
        Next
    End Function
    Public Function getFixedAnswer(Optional ByVal RequetteByte() As Byte = Nothing) As Byte()
        If Not (RequetteByte Is Nothing) Then
            ' Each parameter field is read out of the incoming request and stored in the parent's
            ' data, which also raises the data events.
            If Not mvar_ParamPos Is Nothing Then
                For Each itm As DataPositionItem In mvar_ParamPos
                    udpateAllDataPosition(itm.dataName, itm.StartOctet, itm.data.NumberBits, itm.StartBit, RequetteByte, True)
                Next
            End If
        End If
        ' Noreply takes precedence over both the positive and the negative reply.
        If Noreply Then
            Return New Byte() {&HFF}
        End If
        If Not NegativeAnswer Then
            ' The fixed reply is given only when the parent's current session matches an entry on
            ' its first two bytes; with an empty SessionList this branch always returns 7F,
            ' service byte, 80. The FixedAnswer returned is the live buffer, not a copy.
            For Each itm As Byte() In SessionList
                If Parent.getCurrentSession()(0) = itm(0) And Parent.getCurrentSession()(1) = itm(1) Then
                    Return FixedAnswer
                End If
            Next
            Return New Byte() {&H7F, Me.getCodeService(), &H80}
        Else
            Return New Byte() {&H7F, Me.getCodeService(), NegativeCode}
        End If
    End Function

    ''' <summary>
    ''' Writes one data item's new value into FixedAnswer. Numbers go through BytetoBitArray, and
    ''' text goes through getBytebyAscii or getBytebyBcd followed by BytetoByteWithOffset.
    ''' DataValuefromBitArray turns the bits into bytes, which are merged using the item's mask.
    ''' Other items sharing those bytes are then read back.
    ''' </summary>
    Public Function UpdateData(ByVal Dataname As String, Optional ByVal value As Integer = Nothing, Optional ByVal textvalue As String = "@Not@") As Boolean
        Dim Numberbits As Integer
        Dim StartBit As Integer
        Dim StartOctet As Integer
        Dim LittleEndian As Boolean
        Dim Signed As Boolean
        Dim BitArrayValue As System.Array
        ' The item is looked up in mvar_DataPos, so the name must belong to a data field, not a
        ' parameter.
        Dim itm As DataPositionItem = mvar_DataPos.ItemName(Dataname)
        ' Select relative Mask 
        Dim LocMask As DataMask = findDataMask(Dataname)
        If LocMask Is Nothing Then MsgBox("Mask introuvable", MsgBoxStyle.Exclamation) : Return False

        With itm
            Numberbits = .data.NumberBits
            StartBit = .StartBit
            StartOctet = .StartOctet
            LittleEndian = .LittleEndian
            Signed = .data.Signe
        End With

        Dim inverse As Boolean = False ' used by litteendian byte array

        If Not itm.data.numerique Then
            If LittleEndian Then inverse = True
            If itm.data.Ascii Then
                loc_Octet = getBytebyAscii(textvalue, Numberbits, StartBit)
                BitArrayValue = BytetoByteWithOffset(StartBit, Numberbits, Signed, loc_Octet, LittleEndian)
            Else
                loc_Octet = getBytebyBcd(textvalue, Numberbits, StartBit)
                BitArrayValue = BytetoByteWithOffset(StartBit, Numberbits, Signed, loc_Octet, LittleEndian)
            End If
        Else
            BitArrayValue = BytetoBitArray(StartBit, Numberbits, Signed, value, LittleEndian)

        End If

        Dim LocAnswer() As Byte = DataValuefromBitArray(BitArrayValue, StartBit, LittleEndian, Numberbits)
        Dim bitByteIndex As Integer
        Dim finalValueByte As Byte
        ' bitByteIndex is still 0 here, so this tests only that the item's first byte lies inside
        ' the reply. Example: big-endian, StartOctet 3, StartBit 2, 4 bits, value 11 (binary
        ' 1011). The encoded byte is 0x2C and the mask is 0xC3, so reply index 2 becomes (old And
        ' 0xC3) Or 0x2C.
        If (StartOctet + bitByteIndex - 1) < FixedAnswer.Length Then
            For bitByteIndex = 0 To LocAnswer.Length - 1
                ' StartOctet is 1-based. Mask bits of 1 keep the neighbouring bits of the old
                ' answer, and the new bits are ORed in. Bytes past the answer's end are not written.
                If (StartOctet + bitByteIndex - 1) >= FixedAnswer.Length Then Exit For
                finalValueByte = FixedAnswer(StartOctet + bitByteIndex - 1) And LocMask.mask(bitByteIndex)
                finalValueByte = finalValueByte Or LocAnswer(bitByteIndex)
                FixedAnswer(StartOctet + bitByteIndex - 1) = finalValueByte

            Next
        End If
        If inverse Then Array.Reverse(LocAnswer)

        ' Re-reads every other data item whose bytes overlap the written ones, so their stored
        ' values follow the new reply bytes.
        udpateAllDataPosition(Dataname, StartOctet, Numberbits, StartBit, LocAnswer, False)

        Return True
    End Function
    Function BytetoBitArray(ByVal doffset As Integer, ByVal dlen As Integer, ByVal dsigned As Boolean, ByVal value As Integer, ByVal endian As Boolean) As System.Array
        ' Produces a Boolean array of byteCount(dlen, doffset) * 8 bits. BitArray lists each
        ' byte's bits least significant first. ShiftArray repositions them when the field is not
        ' byte-aligned, while aligned fields keep that raw order, which DataValuefromBitArray
        ' expects.
        Dim returnArray As System.Array = Array.CreateInstance(GetType(Boolean), byteCount(dlen, doffset) * 8)  '' Creating the required array
        Dim BitArrayValue As New BitArray(getValueByByte(dlen, value, dsigned))      '' Creating the BitArray
        If doffset > 0 Or Not (dlen Mod 8 = 0) Then
            BitArrayValue.CopyTo(returnArray, 0)                         '' Copying BitArray into the array
            ' Creating/returning the converted array
            returnArray = ShiftArray(returnArray, doffset, dlen, endian)
        Else
            BitArrayValue.CopyTo(returnArray, 0)
        End If
        Return returnArray
    End Function
    Function BytetoBitArrayfromBytes(ByVal doffset As Integer, ByVal dlen As Integer, ByVal dsigned As Boolean, ByVal Bytes() As Byte, ByVal endian As Boolean) As System.Array
        ' Same steps as BytetoBitArray, but starting from ready-made bytes instead of an integer.
        Dim returnArray As System.Array = Array.CreateInstance(GetType(Boolean), byteCount(dlen, doffset) * 8)  '' Creating the required array
        Dim BitArrayValue As New BitArray(Bytes)      '' Creating the BitArray
        If doffset > 0 Or Not (dlen Mod 8 = 0) Then
            BitArrayValue.CopyTo(returnArray, 0)                       '' Copying BitArray into the array
            ' Creating/returning the converted array
            returnArray = ShiftArray(returnArray, doffset, dlen, endian)
        Else
            BitArrayValue.CopyTo(returnArray, 0)
        End If
        Return returnArray
    End Function
    Function BytetoByteWithOffset(ByVal doffset As Integer, ByVal dlen As Integer, ByVal dsigned As Boolean, ByVal Bytes() As Byte, ByVal endian As Boolean) As System.Array
        ' Same steps as BytetoBitArrayfromBytes; UpdateData and AnswerRefresh use it for encoded
        ' ASCII and BCD text.
        Dim returnArray As System.Array = Array.CreateInstance(GetType(Boolean), byteCount(dlen, doffset) * 8)  '' Creating the required array
        Dim BitArrayValue As New BitArray(Bytes)      '' Creating the BitArray
        If doffset > 0 Or Not (dlen Mod 8 = 0) Then
            BitArrayValue.CopyTo(returnArray, 0)                       '' Copying BitArray into the array
            ' Creating/returning the converted array
            returnArray = ShiftArray(returnArray, doffset, dlen, endian)
        Else
            BitArrayValue.CopyTo(returnArray, 0)
        End If
        Return returnArray
    End Function
    Function DataValuefromBitArray(ByVal loc_array As System.Array, ByVal doffset As Integer, ByVal dlittleendian As Boolean, ByVal dlen As Integer) As Byte()
        ' Packs the bit array back into Length / 8 bytes. Aligned arrays are still
        ' least-significant-first per byte, so bit k adds 2 ^ (k Mod 8). Arrays that went through
        ' ShiftArray are most-significant-first, so bit k adds 2 ^ (7 - k Mod 8). Little-endian
        ' results have their byte order reversed at the end.
        Dim returnArray(CInt(loc_array.Length / 8 - 1)) As Byte
        Dim bitIndex As Integer
        Dim bitByteIndex As Integer
        Dim BoolValue As Boolean
        Dim idx As Integer
        If Not dlittleendian Then
            If doffset = 0 And dlen Mod 8 = 0 Then
                For bitIndex = 0 To loc_array.Length - 1
                    bitByteIndex = bitIndex Mod 8
                    BoolValue = loc_array.GetValue(bitIndex)
                    ' bitIndex / 8 - 0.4 is a Double that rounds to bitIndex \ 8 for every index,
                    ' since its fraction stays between -0.4 and 0.475.
                    If BoolValue Then returnArray(bitIndex / 8 - 0.4) = returnArray(bitIndex / 8 - 0.4) + CByte(2 ^ bitByteIndex)
                Next
            Else
                For bitIndex = 0 To loc_array.Length - 1
                    bitByteIndex = bitIndex Mod 8
                    BoolValue = loc_array.GetValue(bitIndex)
                    If BoolValue Then returnArray(bitIndex / 8 - 0.4) = returnArray(bitIndex / 8 - 0.4) + CByte(2 ^ (7 - bitByteIndex))
                Next

            End If
        Else
            ' Here the array length equals dlen, so the index shift (Length - 1) - (dlen - 1) is 0
            ' and packing matches the big-endian aligned case: 16 bits of 0x1234 give 12 34,
            ' reversed at the end to 34 12.
            If doffset = 0 And dlen Mod 8 = 0 Then
                For bitIndex = 0 To loc_array.Length - 1
                    bitByteIndex = (bitIndex + (loc_array.Length - 1) - (dlen - 1)) Mod 8
                    BoolValue = loc_array.GetValue(bitIndex)
                    If BoolValue Then
                        idx = (bitIndex + (loc_array.Length - 1) - (dlen - 1)) \ 8
                        returnArray(idx) = returnArray(idx) + CByte(2 ^ bitByteIndex)
                    End If
                Next
            Else
                If doffset = 0 Then
                    For bitIndex = loc_array.Length - 1 - (doffset) To 0 Step -1
                        bitByteIndex = (bitIndex + (loc_array.Length - 1) - (dlen - 1) - doffset) Mod 8
                        BoolValue = loc_array.GetValue(bitIndex)
                        If BoolValue Then
                            idx = (bitIndex + (loc_array.Length - 1) - (dlen - 1) - doffset) \ 8
                            returnArray(idx) = returnArray(idx) + CByte(2 ^ (7 - bitByteIndex))
                        End If
                    Next
                Else
                    ' With a non-zero offset the array is read mirrored, last bit first, and
                    ' packed most-significant-first.
                    For bitIndex = loc_array.Length - 1 To 0 Step -1
                        bitByteIndex = bitIndex Mod 8
                        BoolValue = loc_array.GetValue(loc_array.Length - 1 - bitIndex)
                        If BoolValue Then
                            idx = bitIndex \ 8
                            returnArray(idx) = returnArray(idx) + CByte(2 ^ (7 - bitByteIndex))
                        End If
                    Next
                End If
            End If
        End If

        If dlittleendian Then Array.Reverse(returnArray)
        Return returnArray
    End Function
    ''' <summary>
    ''' Turns value into big-endian bytes, most significant first, sized to hold NumberBits.
    ''' Example: 300 in 12 bits needs 2 bytes; Hex gives 12C, which is padded to 012C, giving 01 2C.
    ''' Hex of a negative Integer gives its 32-bit two's complement digits.
    ''' </summary>
    Function getValueByByte(ByVal NumberBits As Short, ByVal value As Integer, ByVal signed As Boolean) As Byte()

        Dim valueBytes() As Byte
        If (NumberBits Mod 8 = 0) Then
            ReDim valueBytes((NumberBits \ 8) - 1)
        Else
            ReDim valueBytes(NumberBits \ 8)
        End If
        Dim Hexstring() As Char = Hex(value).ToCharArray(0, Hex(value).Length)
        Dim i As Integer
        While Hexstring.Length Mod 2 <> 0
            Hexstring = "0" & New String(Hexstring)
        End While
        While Hexstring.Length < (valueBytes.Length * 2)
            Hexstring = "00" & New String(Hexstring)
        End While
        ' Only the last 2 * byte count digits are kept, so -1 in 8 bits becomes FF and 1F23 in
        ' 8 bits becomes 23.
        Dim Loc_hexstring((valueBytes.Length * 2) - 1) As Char
        i = 0
        For idx As Integer = Hexstring.Length - (valueBytes.Length * 2) To Hexstring.Length - 1
            Loc_hexstring(i) = Hexstring(idx)
            i += 1
        Next
        Hexstring = Loc_hexstring

        For i = 0 To Hexstring.Length - 1 Step 2
            ' Each pair of hex digits becomes one byte through data.stringToHex; i / 2 is exact
            ' because i is always even.
            valueBytes(i / 2) = data.stringToHex(Hexstring(i).ToString & Hexstring(i + 1).ToString)
        Next
        Return valueBytes

    End Function

    ''' <summary>
    ''' Encodes text as one byte per character with Asc, padding with spaces (0x20) up to the byte
    ''' count. With offset 0 the byte count matches byteCount and extra characters are dropped: AB
    ''' in 32 bits gives 41 42 20 20.
    ''' </summary>
    Function getBytebyAscii(ByVal StringDef As String, ByVal dlen As Integer, ByVal doffset As Integer) As Byte()
        Dim textBytes() As Byte
        Dim i As Integer
        Dim TotalByneeded As Integer = byteCount(dlen, doffset)
        ReDim textBytes(TotalByneeded - 1)
        If doffset = 0 Then
            Try
                For i = 0 To StringDef.Length - 1
                    If i < textBytes.Length Then
                        textBytes(i) = Asc(StringDef.Chars(i))
                    End If
                Next
                ''' Adjust data with space
                For i = StringDef.Length To UBound(textBytes)
                    textBytes(i) = &H20
                Next
            Catch
                MsgBox("Error on Data Ascii please  contact assistance")
            End Try
        Else
            ' With a non-zero offset one byte fewer is allocated: 16 bits at offset 4 span 3
            ' bytes, but only 2 are filled. Characters beyond that raise an index error, which the
            ' Catch reports in a message box.
            ReDim textBytes(TotalByneeded - 2)
            Try
                For i = 0 To StringDef.Length - 1
                    textBytes(i) = Asc(StringDef.Chars(i))
                Next
                ''' Adjust data with space
                If TotalByneeded > StringDef.Length Then
                    For i = StringDef.Length To UBound(textBytes)
                        textBytes(i) = &H20
                    Next
                End If
            Catch
                MsgBox("Error on Data Ascii please  contact assistance")
            End Try

        End If
        Return textBytes
    End Function
    ''' <summary>
    ''' Reads the text as hex digit pairs, padding an odd length with a trailing 0: 123 becomes 1230
    ''' and gives 12 30, with the remaining bytes set to 0. Non-hex text or too many digits raise an
    ''' error that is logged, leaving only the bytes filled so far.
    ''' </summary>
    Function getBytebyBcd(ByVal StringDef As String, ByVal dlen As Integer, ByVal doffset As Integer) As Byte()


        Dim textBytes() As Byte
        Dim TotalByneeded As Integer = byteCount(dlen, doffset)

        Dim i As Integer
        ReDim textBytes(TotalByneeded - 1)
        If StringDef.Length Mod 2 <> 0 Then StringDef += "0"
        Try
            Dim byteindex As Integer = 0
            For i = 1 To StringDef.Length Step 2
                textBytes(byteindex) = CByte("&h" & Mid(StringDef, i, 2))
                byteindex += 1
            Next
            For i = byteindex To TotalByneeded - 1
                textBytes(i) = &H0
            Next
        Catch
            Fonction.WriteTextToFile("Error with Hexa/BCD Data", "Function : " & Parent.name & ",request : " & Me.Nom, True)
        End Try
        Return textBytes
    End Function
    ''' <summary>
    ''' Number of bytes spanned by a field of numerbits bits starting at bit offset, rounded up:
    ''' offset 3 with 6 bits covers 9 bits, so 2 bytes.
    ''' </summary>
    Public Shared Function byteCount(ByVal numerbits As Integer, ByVal offset As Integer) As Integer
        Dim NumberBytes As Integer
        If ((offset + numerbits) Mod 8 = 0) Then
            NumberBytes = (offset + numerbits) \ 8
        Else
            NumberBytes = ((offset + numerbits) \ 8) + 1
        End If
        Return NumberBytes
    End Function
    ''' <summary>
    ''' First reverses the bit order inside every group of 8, turning BitArray's
    ''' least-significant-first order into most-significant-first. A field whose length is a
    ''' multiple of 8 is then moved right by offset positions, with the vacated head cleared. Other
    ''' lengths are rebuilt into a fresh array with the field at positions offset to offset + lenght
    ''' - 1 and everything after it cleared.
    ''' </summary>
    Private Function ShiftArray(ByVal sourceArray As System.Array, ByVal offset As Integer, ByVal lenght As Integer, ByVal endian As Boolean) As System.Array
        Dim OutArray As System.Array = Array.CreateInstance(GetType(Boolean), sourceArray.Length)
        Dim ChkArray As System.Array = Array.CreateInstance(GetType(Boolean), 8)

        ' Clearing the output array before begin
        Array.Clear(OutArray, 0, OutArray.Length)
        For i As Integer = 0 To OutArray.Length - 1
            ChkArray.SetValue(sourceArray.GetValue(i), i Mod 8)
            If ((i + 1) Mod 8 = 0) And i > 0 Then
                'Reverse ChkArray if necessary
                Array.Reverse(ChkArray)
                ' Copy bit by bit from ChkArray to OutArray
                For j As Integer = 0 To 7
                    OutArray.SetValue(ChkArray.GetValue(j), i - 7 + j)
                Next
            End If
        Next

        If lenght Mod 8 <> 0 Then
            Dim InterArray As System.Array = Array.CreateInstance(GetType(Boolean), sourceArray.Length)
            Dim localOffset As Integer = (InterArray.Length - CInt(byteCount(lenght, 0)) * 8)
            ' Fields longer than 8 bits take their bits from the tail of the reversed array, with
            ' a separate index mapping for little-endian fields that have an offset.
            If lenght > 8 Then
                Dim i As Integer = 0
                For j As Integer = offset To lenght + offset - 1
                    If endian And offset > 0 Then
                        InterArray.SetValue(OutArray.GetValue(i + OutArray.Length - lenght - localOffset), InterArray.Length - 1 - (InterArray.Length - lenght - offset) - i)
                    Else
                        InterArray.SetValue(OutArray.GetValue(i + OutArray.Length - lenght), (j))
                    End If
                    i = i + 1
                Next
            Else
                ' Fields of 8 bits or fewer read the source array from its top bit down, so the
                ' value's most significant bit lands at position offset. Example: 4 bits of 1011
                ' at offset 2 fill positions 2 to 5 with 1, 0, 1, 1, which packs to 0x2C.
                Dim i As Integer = lenght - 1
                For j As Integer = offset To lenght + offset - 1
                    If endian And offset > 0 Then
                        InterArray.SetValue(sourceArray.GetValue(i), j)
                    Else
                        InterArray.SetValue(sourceArray.GetValue(i), j)
                    End If
                    i = i - 1
                Next
            End If
            OutArray = InterArray
            For i As Integer = offset + lenght To OutArray.Length - 1
                OutArray.SetValue(False, i)
            Next
        Else
            ' Runs from the end downward so each bit is read before it is overwritten.
            For i As Integer = OutArray.Length - 1 To offset Step -1
                OutArray.SetValue(OutArray.GetValue(i - offset), i)
            Next
            Array.Clear(OutArray, 0, offset)
        End If

        ' Returning the final array
        Return OutArray
    End Function

    ''' <summary>
    ''' Decodes fields from bytes back into the parent's data: parameters from the request in
    ''' DataByte when forParam is True, and otherwise data items from FixedAnswer.
    ''' </summary>
    Private Sub udpateAllDataPosition(ByVal Dataname As String, ByVal dfirstbyte As Integer, ByVal dlen As Integer, ByVal doffset As Integer, ByVal DataByte() As Byte, Optional ByVal forParam As Boolean = False)
        Dim LocalDataItems As DataPositionItems
        Dim Octet_byte() As Byte = DataByte
        Dim Endian As EndianMode
        DataListe.Clear()
        Dim hashParamPos As Hashtable
        If Not forParam Then
            LocalDataItems = mvar_DataPos
        Else
            LocalDataItems = mvar_ParamPos
            hashParamPos = New Hashtable
        End If
        ' When a request is read, every parameter is read from it. Otherwise another data item is
        ' read back when it starts inside the changed bytes or ends inside them.
        For Each itm As DataPositionItem In LocalDataItems
            ' This part update data with data not in Dataname
            If LocalDataItems Is mvar_ParamPos Or Not itm.dataName = Dataname And (itm.StartOctet >= dfirstbyte _
            And itm.StartOctet < dfirstbyte + byteCount(dlen, doffset) Or (itm.StartOctet + byteCount(itm.data.NumberBits, itm.StartBit) - 1 >= _
            dfirstbyte) And ((itm.StartOctet + byteCount(itm.data.NumberBits, itm.StartBit)) - 1 < dfirstbyte + byteCount(dlen, doffset))) Then
                '' recupérer les bytes
                ''' A la recherche des bytes à ne pas affecter
                ReDim Octet_byte(byteCount(itm.data.NumberBits, itm.StartBit) - 1)
                ' Copies the bytes the item spans, counting StartOctet from 1.
                For i As Integer = itm.StartOctet - 1 To itm.StartOctet - 1 + byteCount(itm.data.NumberBits, itm.StartBit) - 1
                    If forParam Then
                        Octet_byte(i - itm.StartOctet + 1) = DataByte(i)
                    Else
                        Octet_byte(i - (itm.StartOctet - 1)) = FixedAnswer(i)
                    End If
                Next
                If Not itm.LittleEndian Then
                    Endian = EndianMode.Big
                Else
                    Endian = EndianMode.Little
                    ' Only text fields are byte-reversed here; numeric fields pass their endian
                    ' mode to NumericDataFormat instead.
                    If Not itm.data.numerique Then
                        Array.Reverse(Octet_byte)
                    End If
                End If

                If itm.data.numerique Then
                    Dim dataval As New NumericDataFormat(itm.StartBit, itm.data.NumberBits, Endian, itm.data.Signe)
                    Dim newvalue As Integer = dataval.ToInt(Octet_byte)
                    ' The stored value is skipped for names in ModiedDatainList, while the change
                    ' entry and DataEvents depend separately on isDatainListDataChanged.
                    If Not Parent.ModiedDatainList.Contains(itm.dataName) Then
                        Parent.donnees.findDataByName(itm.dataName).setValue(newvalue)
                    End If
                    If Not Parent.isDatainListDataChanged(itm.dataName) Then
                        Parent.ListDataChanged.Add(New DataChange(itm.dataName, newvalue))
                        RaiseEvent DataEvents(itm.dataName)
                    End If
                Else
                    Dim dataval As New AsciiDataFormat(0, CInt(itm.data.NumberBits / 8))
                    Dim newvalue As String = dataval.Text(Octet_byte)
                    ' Non-ASCII text is the bytes' hex string, padded with a leading 0 to an even
                    ' length.
                    If Not itm.data.Ascii Then
                        newvalue = Fonction.byteToString(Octet_byte)
                        If newvalue.Length Mod 2 <> 0 Then newvalue = newvalue.Insert(0, "0")
                    End If
                    Parent.donnees.findDataByName(itm.dataName).setText(newvalue)
                    DataListe.Add(New DataChange(itm.dataName, newvalue))
                    RaiseEvent DataEvents(itm.dataName)

                End If
            End If
            ' Parameters are collected once per name, so a name listed twice triggers only one
            ' dataChanged call.
            If forParam Then
                If hashParamPos.Item(itm.dataName) Is Nothing Then
                    hashParamPos.Add(itm.dataName, itm)
                End If
            End If
        Next
        ' Raised on every call; DataListe holds only text items, and the next call clears this
        ' same list object.
        RaiseEvent RequestDataChanged(DataListe)
        ' For parameters the parent is told each value, and the slot the item's kind does not use
        ' gets Long.MinValue or a fixed text.
        If forParam Then
            For Each itm As DataPositionItem In hashParamPos.Values
                Dim dataCheck As data = Parent.donnees.findDataByName(itm.dataName) ' find data for update and RaiseEvent 
                With dataCheck
                    If .numerique Then
                        Parent.dataChanged(.dataName, .getValue, "-*@NOT@*-", True)
                    Else
                        Parent.dataChanged(.dataName, Long.MinValue, .getText, True)
                    End If


                End With
            Next
        End If
    End Sub

    Public Function findDataMask(ByVal Dataname As String) As DataMask
        ' Returns Nothing when no mask exists for the name; UpdateData and AnswerRefresh report
        ' that case with a message box.
        Return DirectCast(DataPosmask.Item(Dataname), DataMask)
    End Function


    ''' <summary>
    ''' Rewrites every data field of FixedAnswer from the parent's current values, using the same
    ''' encoding and mask merge as UpdateData but without reading fields back or raising events.
    ''' </summary>
    Public Sub AnswerRefresh()
        ' Methode qui met a jour l'answer en cours par rapport aux données de la requete
        Dim byteanswer() As Byte
        Dim LocmaskDat As DataMask
        Dim BitArrayValue As System.Array

        If mvar_DataPos Is Nothing Then Exit Sub
        For Each itm As DataPositionItem In mvar_DataPos
            ' Select relative Mask 
            LocmaskDat = findDataMask(itm.dataName)
            ' A missing mask stops the whole refresh, leaving the later items unwritten.
            If LocmaskDat Is Nothing Then MsgBox("Mask introuvable", MsgBoxStyle.Exclamation) : Exit Sub
            Dim Numberbits As Integer
            Dim startbit As Integer
            Dim startbyte As Integer
            Dim LittleEndian As Boolean
            Dim signed As Boolean
            Dim localOctet() As Byte
            With itm
                Numberbits = .data.NumberBits
                startbit = .StartBit
                startbyte = .StartOctet
                LittleEndian = .LittleEndian
                signed = .data.Signe
            End With
            Try
                If Not itm.data.numerique Then
                    If itm.data.Ascii Then
                        localOctet = getBytebyAscii(Parent.donnees.findDataByName(itm.dataName).getText, Numberbits, startbit)
                    Else
                        localOctet = getBytebyBcd(Parent.donnees.findDataByName(itm.dataName).getText, Numberbits, startbit)
                    End If
                    BitArrayValue = BytetoByteWithOffset(startbit, Numberbits, signed, localOctet, LittleEndian)
                Else
                    BitArrayValue = BytetoBitArray(startbit, Numberbits, signed, Parent.donnees.findDataByName(itm.dataName).getValue, LittleEndian)
                End If
            Catch ex As Exception
                Fonction.WriteTextToFile("Error in Dataname not find " & itm.dataName, "-..@.0-#", True)
                ' The item's bytes are left as they are.
                Continue For

            End Try
            byteanswer = DataValuefromBitArray(BitArrayValue, startbit, LittleEndian, Numberbits)
            Dim bitByteIndex As Integer
            Dim finalValueByte As Byte
            ' bitByteIndex is 0 here, so only the item's first byte is checked; an index error
            ' during the merge is swallowed and leaves the item partly written.
            If (itm.StartOctet + bitByteIndex - 1) < FixedAnswer.Length Then
                Try
                    For bitByteIndex = 0 To byteanswer.Length - 1
                        finalValueByte = FixedAnswer(itm.StartOctet + bitByteIndex - 1) And LocmaskDat.mask(bitByteIndex)
                        finalValueByte = finalValueByte Or byteanswer(bitByteIndex)
                        FixedAnswer(startbyte + bitByteIndex - 1) = finalValueByte
                    Next
                Catch ex As Exception
                End Try

            End If

        Next
    End Sub
    ''' <summary>
    ''' Set Fix answer 
    ''' </summary>
    Public Function setFixAnswer(ByVal FixAnswer() As Byte) As Boolean
        ' A replacement is accepted only with the same length as the current buffer, unless the
        ' request is DTC. The caller's array itself becomes FixedAnswer, so later writes go into
        ' it.
        If (UBound(FixAnswer) = UBound(FixedAnswer)) Or isDtc Then ' add if DTC
            FixedAnswer = FixAnswer
            Return True
        End If
        Return False
    End Function

    ReadOnly Property isDtc() As Boolean

        Get
            Return DTC
        End Get

    End Property
    ''' <summary>
    ''' Marks the request as DTC when it is exactly three bytes, its first two bytes are 17 FF, and
    ''' the mask keeps both of those bytes fixed. At index 2, item is requete(2) itself, so the
    ''' third byte is accepted whatever its value or mask.
    ''' </summary>
    Private Sub checkforDTC()
        '  patern 17 FF 00
        Dim DTCCode() As Byte = {&H17, &HFF, &H0}
        Dim MaskCode() As Byte = {&HFF, &HFF, &H0}
        Dim item As Byte
        Dim i As Integer
        i = 0
        If UBound(requete) <> 2 Then Exit Sub
        For Each item In requete
            If Not (item = DTCCode(i)) Or Not MaskCode(i) = getMask()(i) Then
                If i = 2 And Not item = requete(i) Then
                    Exit Sub ''' not a dtc
                ElseIf i <> 2 Then
                    Exit Sub ''' not a dtc
                End If
            End If
            i += 1
        Next

        DTC = True

    End Sub

    Public Function SessionListContainsBytes(ByVal value() As Byte) As Boolean
        ' Compares only the first two bytes, so both arrays need at least two.
        For Each itm2 As Byte() In SessionList
            If itm2(0) = value(0) And itm2(1) = value(1) Then Return True
        Next
        Return False

    End Function

    ''' <summary>
    ''' Drops the references to the position lists, masks, answer list and session list, and clears
    ''' the DTC flag. Members that read these fields, such as answerCount or findDataMask, then
    ''' dereference Nothing, so nothing that uses them can be called on the request afterwards.
    ''' </summary>
    Public Sub Releaserequest()
        DTCConf = Nothing
        datapos = Nothing
        DTC = False
        DataPosmask = Nothing
        mvar_DataPos = Nothing
        mvar_ParamPos = Nothing
        SessionList = Nothing
        Answer = Nothing
        DataListe = Nothing

    End Sub

    Public ReadOnly Property haveStatusReprog() As Boolean
        Get
            ' True for any non-zero statusReprog.
            If statusReprog <> 0 Then Return True
            Return False
        End Get
    End Property
End Class

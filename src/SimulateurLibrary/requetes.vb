''' <summary>
''' Keeps a serializable list of Requete objects, plus two side lists that split the same objects by
''' whether isMasked was true when they were added. add and remove keep the three lists in step,
''' while every lookup scans only the main list in insertion order and returns the first hit. Byte
''' matching ANDs each byte with the stored request's mask, so a stored request matches any received
''' frame whose leading bytes agree on the masked bits.
''' </summary>
<System.SerializableAttribute()> _
Public Class Requetes
    ''' <summary>
    ''' Main list in insertion order; the indexers, enumeration and all searches read only this
    ''' list.
    ''' </summary>
    Public CollRequete As New ArrayList 'requetes
    ''' <summary>
    ''' Holds the same object references as CollRequete, not copies; ReadOnly fixes only the
    ''' reference, so add and remove still change the contents.
    ''' </summary>
    Public ReadOnly CollRequeteMask As New ArrayList
    Public ReadOnly CollRequeteWithoutMask As New ArrayList

    Sub add(ByVal r As Requete)
        Dim iAddedIndex As Integer
        Dim iMaskIndex As Integer

        ' Contains relies on Requete equality, so a known request is not added twice; instead its
        ' stored copy takes the new answer list, and the side lists stay as they are.
        If (CollRequete.Contains(r)) Then
            iMaskIndex = CollRequete.IndexOf(r)
            Dim m As Requete = CollRequete(iMaskIndex)
            m.setListAnswer(r.getListAnswer)
            Exit Sub
        End If

        iAddedIndex = CollRequete.Add(r)

        If (Not r.isMasked) Then
            ' Reserves a slot, then fills it with the object just stored in CollRequete, so both
            ' lists share one reference.
            iMaskIndex = CollRequeteWithoutMask.Add("")
            CollRequeteWithoutMask(iMaskIndex) = CollRequete(iAddedIndex)
        Else
            iMaskIndex = CollRequeteMask.Add("")
            CollRequeteMask(iMaskIndex) = CollRequete(iAddedIndex)
        End If
    End Sub

    Sub remove(ByVal r As Requete)
        ' ArrayList.Remove ignores absent items, so removing from all three lists is harmless when
        ' r sits in only one side list.
        Try
            CollRequete.Remove(r)
            CollRequeteMask.Remove(r)
            CollRequeteWithoutMask.Remove(r)
        Catch
        End Try
    End Sub

    Sub remove(ByVal a As Byte)
        Try
            ' An index beyond the list throws, and the empty Catch turns that into a silent no-op.
            Dim r As Requete = CollRequete(a)
            CollRequete.Remove(r)
            CollRequeteMask.Remove(r)
            CollRequeteWithoutMask.Remove(r)
        Catch
        End Try
    End Sub

    Default Public Property item(ByVal a As Byte) As Requete
        Get
            Return CType(CollRequete(a), Requete)
        End Get
        Set(ByVal Value As Requete)
            ' The setter takes its position from Nom parsed as an integer, not from the index
            ' argument; a non-numeric Nom throws.
            CollRequete(CInt(Value.Nom)) = Value
        End Set
    End Property

    Default Public ReadOnly Property item(ByVal iIndex As Integer) As Requete
        Get
            Return CType(CollRequete.Item(iIndex), Requete)
        End Get
    End Property

    Function GetEnumerator() As System.Collections.IEnumerator
        Return CollRequete.GetEnumerator
    End Function

    Function FindRequestText(ByVal fctRequest() As Byte) As String
        Dim r As Requete
        Dim storedMasked() As Byte
        Dim receivedMasked() As Byte
        Dim byteCounter As Integer

        For Each r In CollRequete
            ' ReDim gives fctRequest.Length + 1 zeroed bytes and only the stored request's length
            ' is filled, so the zero tails make the comparison a prefix test.
            ReDim storedMasked(fctRequest.Length)
            ReDim receivedMasked(fctRequest.Length)

            For byteCounter = 0 To r.requete.Length - 1
                receivedMasked(byteCounter) = CByte(fctRequest(byteCounter) And r.getMask(byteCounter))
                storedMasked(byteCounter) = CByte(r.requete(byteCounter) And r.getMask(byteCounter))
            Next

            ' Example: received 21 80 05 against stored 21 80 with mask FF FF gives 21 80 00 00 on
            ' both sides, so this request matches and its Nom is returned; no match returns
            ' Nothing.
            If (receivedMasked.SequenceEqual(storedMasked)) Then
                Return r.Nom
            End If
        Next
    End Function

    Function FindRequest(ByVal fctRequest() As Byte) As Requete
        Dim r As Requete
        Dim storedMasked() As Byte
        Dim receivedMasked() As Byte
        Dim byteCounter As Integer

        For Each r In CollRequete
            If r.requete.Length > fctRequest.Length Then Continue For ' a shorter request cannot match
            ReDim storedMasked(fctRequest.Length)
            ReDim receivedMasked(fctRequest.Length)

            For byteCounter = 0 To r.requete.Length - 1
                receivedMasked(byteCounter) = CByte(fctRequest(byteCounter) And r.getMask(byteCounter))
                storedMasked(byteCounter) = CByte(r.requete(byteCounter) And r.getMask(byteCounter))
            Next

            If (receivedMasked.SequenceEqual(storedMasked)) Then
                ' Returns the first match in insertion order; no match falls through to Nothing.
                Return r
            End If
        Next
    End Function

    Function FindVinRequest() As Requete

        'Pour trouver la vraie requete VIN, on vérifie bytePosition[0] et byte[1]
        Dim rq As Requete
        Dim vinRequest() As Byte = New Byte() {&H21, &H80}
        Dim rqWithMask(), Rqfunc() As Byte

        Dim j As Integer


        For Each rq In CollRequete


            ReDim rqWithMask(vinRequest.Length - 1)
            ReDim Rqfunc(vinRequest.Length - 1)

            'on verifie que seules les requetes VIN sont comparées
            If rq.requete.Length < 3 Then

                ' Requests of one or two bytes are masked against 21 80; a one-byte request leaves
                ' index 1 zero on both sides, so only its first byte decides.
                For j = 0 To rq.requete.Length - 1
                    Rqfunc(j) = CByte(vinRequest(j) And rq.getMask(j))
                    rqWithMask(j) = CByte(rq.requete(j) And rq.getMask(j))
                Next

                If Rqfunc(0) = rqWithMask(0) And Rqfunc(1) = rqWithMask(1) Then
                    Return rq
                End If

            End If
        Next

    End Function

    Function isRequestByByteExist(ByVal fctRequest() As Byte, ByVal mask() As Byte, ByVal name As String) As Boolean
        Dim b As Boolean
        Dim r As Requete
        Dim storedMasked() As Byte
        Dim receivedMasked() As Byte
        Dim byteCounter As Integer

        For Each r In CollRequete
            b = False
            ReDim storedMasked(fctRequest.Length)
            ReDim receivedMasked(fctRequest.Length)

            ' Only requests of equal length and a different name count, so a request being renamed
            ' or edited does not collide with itself.
            If (r.requete.Length = fctRequest.Length And r.Nom <> name) Then
                b = True
                For byteCounter = 0 To r.requete.Length - 1
                    ' Incoming bytes use the caller's mask and stored bytes their own mask; the
                    ' first differing byte ends the check for that request.
                    receivedMasked(byteCounter) = CByte(fctRequest(byteCounter) And mask(byteCounter))
                    storedMasked(byteCounter) = CByte(r.requete(byteCounter) And r.getMask(byteCounter))
                    If receivedMasked(byteCounter) <> storedMasked(byteCounter) Then
                        b = False
                        Exit For
                    End If
                Next
            End If

            If (b And r.Nom <> name) Then
                Return True
            End If
        Next
        Return False
    End Function

    Function findRequestByName(ByVal RequestName As String) As Requete
        Dim r As Requete

        For Each r In CollRequete
            ' Returns the first request with exactly this name, or Nothing.
            If (r.Nom = RequestName) Then
                Return r
            End If
        Next
    End Function

    Function findDataPositionItemByName(ByVal DataPositionName As String) As DDT2000BuilderLibXml.DataPositionItem
        Dim r As Requete

        For Each r In CollRequete
            ' Returns the named item from the first request whose datapos reports it; when none
            ' does, the result is Nothing.
            If (r.isDataposexist(DataPositionName)) Then
                Return r.datapos.ItemName(DataPositionName)
            End If
        Next
    End Function
End Class

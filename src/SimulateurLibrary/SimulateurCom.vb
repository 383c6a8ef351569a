' Simulates a CAN node through a diagnostic board. A worker thread opens the board named by
' InterfaceId and sets its baud rate. It then keeps polling with a one-read XML frame addressed to
' canId, passes each received request to the parent window's fonc object, and sends the answer
' back. Every exchange is an MSXML document run through DiagXml.Interface.ExecXml, and the next
' request is read from the r element named 's'. setParent, setDevice and CanBaudrate must be set
' before goSimulation, and the shared stopping flag ends the loop.
Imports MSXML2
Imports System.Threading

Public Class SimulateurCom

    ''' <summary>
    ''' Identifier placed in the i attribute of every polling frame built by GenXmlInit;
    ''' IhmSource_setId replaces it.
    ''' </summary>
    Private canId As Integer = &H7E0
    Private Pere As Ihm1 = Nothing
    Private waitId As String

    Public Event setid(ByVal id As Integer)
    Public Event UsbDeviceChanged(ByVal NewDeviceList As ArrayList)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "French comment"
    ' Pour définir l'ID qui va être vu par la tester 
    Public Sub IhmSource_setId(ByVal id As Integer)
        canId = id
    End Sub
    ' Pour faire tourner la simulation entièrement 
    Public Sub goSimulation()
        ' The thread runs startComm until stopping becomes True; nothing here checks whether an
        ' earlier thread is still alive.
        Simu_tache = New Thread(AddressOf startComm)
        System.GC.Collect()
        Simu_tache.Priority = ThreadPriority.AboveNormal
        Simu_tache.Start()
        Simu_tache.Name = "ComCan"
    End Sub
    ' renvoie la liste des numéros de série des interfaces DDT2000 branchées 
    Public Function getUsbDeviceList() As ArrayList
        Dim Snlist As New ArrayList
        Dim Tempelt As IXMLDOMNode
        Dim DDoc As New DOMDocument
        Dim dataElement As IXMLDOMNode

        ' Reads the DevicesList XML and walks from the first /dl/d node through its following
        ' siblings, taking each one's sn text. If there is no d node, or the first one has no
        ' children, the list comes back empty.
        DDoc.loadXML(DeviceUsb.DevicesList)
        dataElement = DDoc.selectSingleNode("/dl/d")
        If Not dataElement Is Nothing Then
            If dataElement.hasChildNodes Then
                Tempelt = dataElement
                Do Until Tempelt Is Nothing
                    Snlist.Add(Tempelt.selectSingleNode("sn").text)
                    Tempelt = Tempelt.nextSibling
                Loop
            End If
        End If
        Return Snlist
    End Function
    'Termine complètement la simulation et tue le thread lié.
    Public Sub stopSimulation()
        If Simu_tache Is Nothing Then Exit Sub
        ' Only raises the flag: the loop sees it at the top of its next pass, so this returns
        ' before the thread has ended or released the board.
        If Simu_tache.IsAlive Then stopping = True
        System.GC.Collect()
    End Sub
    ' pour définir l'IHM mère 
    Public Sub setParent(ByVal parent As Ihm1)
        Pere = parent
    End Sub
#End Region


#Region "Variable"
    ''' <summary>
    ''' Shared, so it stops the loop of every instance; startComm sets it back to False when its
    ''' loop ends.
    ''' </summary>
    Public Shared stopping As Boolean = False
    Friend Simu_tache As Thread
    Private domDoc As FreeThreadedDOMDocument
    Private dataElement As IXMLDOMNode
    Private domdoc2 As FreeThreadedDOMDocument
    Private askRequestSav As String
    Private rFc As IXMLDOMElement
    Private XmlText As FreeThreadedDOMDocument = New FreeThreadedDOMDocumentClass()
    Friend WithEvents DeviceUsb As DevicesEnumeration.DevicesEnum = New DevicesEnumeration.DevicesEnumClass
    Private baudVitesse As Integer
    Private DeviceEnumeration As DevicesEnumeration.__DevicesEnum_SinkHelper
    Private DiagXml As DiagDevDiagXML.DiagDevDiagInterface
    ''' <summary>
    ''' "-1" means no board has been chosen; isDeviceReady and the removal handler compare against
    ''' this value.
    ''' </summary>
    Private InterfaceId As String = "-1"

#End Region
    ' fonction qui vient générer la première trame CAN
    ' avec l'ID , On demande a l'ECU la lecture du state de la communication CAN
    Public Function GenXmlInit() As FreeThreadedDOMDocument
        ' Reloads the single XmlText document and returns that same instance, so domDoc always
        ' points at XmlText and each call discards the reply data the board wrote into it.
        XmlText.loadXML(String.Format("<can><x i='{0}'><r n='s'/></x></can>", canId))
        Return XmlText
    End Function
    ' fonction qui redémarre la tache lié à la simulation
    Public Sub resumeThread()
        Simu_tache.Resume()
    End Sub

    Public Sub startComm()
        Dim service34inProgress As Boolean
        Dim exceptionGlobal As Boolean = False

        DiagXml = New DiagDevDiagXML.DiagDevDiagInterface

        service34inProgress = False
        Try
            ' Assigning the board name opens the board. On failure the whole application exits
            ' instead of only this thread.
            DiagXml.Interface.BoardName = InterfaceId
        Catch ex As Exception
            DiagXml = Nothing
            MsgBox("Unable to open Interface '" & InterfaceId & "'" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Start Communication Error")
            Application.Exit()
            Exit Sub
        End Try
        Try
            ' Sends the baud rate in a b element before any polling; if this fails the board is
            ' released and the thread ends.
            XmlText.loadXML(String.Format("<can><b>{0}</b></can>", baudVitesse))
            DiagXml.Interface.ExecXml(XmlText)
        Catch ex As Exception
            MsgBox("Can Init don't work" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Can Baudrate init Error")
            FinalizeCan()
            Exit Sub
        End Try

        domDoc = GenXmlInit()
        Do Until stopping = True
            ' When the second element of the current session equals &H85, requests are handled as
            ' service 0x34 traffic: they are not logged to the parent, and 3481/3482 requests get
            ' a generated answer.
            If Pere.fonc.getCurrentSession()(1) = &H85 Then
                service34inProgress = True
            Else
                service34inProgress = False
            End If
            If Not (Me.CheckBox1.Checked Or service34inProgress) Then
                Pere.TextBox3.Text = ""
            End If
            ' dataElement is carried over between passes: when the previous answer's reply already
            ' held a new request, it is handled directly, without polling the board again.
            If dataElement Is Nothing Then
                Try
                    ' A failing poll ends the simulation, not just this pass.
                    DiagXml.Interface.ExecXml(domDoc)
                Catch ex As Exception
                    stopping = True
                    Exit Do
                End Try

                If Me.CheckBox1.Checked Then Me.TextBox1.Text &= vbCrLf & domDoc.xml
                dataElement = domDoc.selectSingleNode("/can/x/r[@n = 's']/d")
            Else
                If Me.CheckBox1.Checked Then TextBox1.Text &= vbCrLf & "After segmentation : " & dataElement.xml
            End If
            If Not dataElement Is Nothing Then
                askRequestSav = dataElement.text
                ' The request text has been saved to askRequestSav, so the shared polling document
                ' can be reset before the answer is built.
                domDoc = GenXmlInit()
                If Not Pere Is Nothing Then
                    If Not Pere.fonc Is Nothing Then
                        domdoc2 = New FreeThreadedDOMDocument
                        System.GC.Collect()
                        Dim tabChar As Byte()
                        Dim i As Integer
                        If service34inProgress Then
                            ' Compares characters 4 to 7 of the request's hex text, which are its
                            ' third and fourth bytes.
                            If askRequestSav.Substring(4, 4) = "3481" Or askRequestSav.Substring(4, 4) = "3482" Then
                                tabChar = Fonction.getByteArrayByString(askRequestSav, -1)
                                ' Takes a 12-bit size from the low nibble of byte 0 and all of
                                ' byte 1. For example, bytes &H12 and &H34 give 2 * &H100 + &H34 =
                                ' 564.
                                i = ((tabChar(0) And &HF) * &H100) + tabChar(1)
                                domdoc2.appendChild(Me.GetService34Xml(i).documentElement.cloneNode(True))
                            Else
                                Try
                                    domdoc2.appendChild(Pere.fonc.getReponse(askRequestSav, DiagXml, False).documentElement.cloneNode(True))
                                Catch
                                    ' A request that fonc cannot answer is dropped, and the next
                                    ' pass polls again.
                                    domDoc = GenXmlInit()
                                    dataElement = Nothing
                                    Continue Do
                                End Try
                            End If
                        Else
                            Try
                                domdoc2.appendChild(Pere.fonc.getReponse(askRequestSav, DiagXml, False).documentElement.cloneNode(True))
                            Catch
                                domDoc = GenXmlInit()
                                dataElement = Nothing
                                Continue Do
                            End Try
                        End If
                        If Not service34inProgress Then Pere.TextBox3.Text &= vbCrLf & askRequestSav
                        Try
                            DiagXml.Interface.ExecXml(domdoc2)
                        Catch
                            ' An answer the board cannot send is dropped like one that cannot be built.
                            dataElement = Nothing
                            Continue Do
                        End Try
                        If Me.CheckBox1.Checked Then Me.TextBox1.Text &= vbCrLf & "return : " & domdoc2.xml
                        ' Looks for a read whose e child is ErrorRcvCmp. Its d text decides the
                        ' next step: text starting with "30" makes fonc change its flow control
                        ' and resend the answer. Text starting with "0" or "1" stays in
                        ' dataElement and is handled as the next request. Any other text is
                        ' dropped, and polling resumes.
                        rFc = domdoc2.selectSingleNode("/can/x/r[e='ErrorRcvCmp']")
                        Dim errcode As String
                        If Not rFc Is Nothing Then
                            dataElement = rFc.selectSingleNode("d")
                            If Not dataElement Is Nothing Then
                                errcode = dataElement.text
                                If (errcode.Substring(0, 2) = "30") Then
                                    Pere.fonc.ChangeFlowControl(errcode)
                                    If Me.CheckBox1.Checked Then Me.TextBox1.Text &= vbCrLf & "Flow Control Error : " & dataElement.text & vbCrLf
                                    If Me.CheckBox1.Checked Then Me.TextBox1.Text &= vbCrLf & "Read error tag :" & rFc.selectSingleNode("e").text
                                    ' ReSend
                                    domdoc2 = New FreeThreadedDOMDocument
                                    ' The True argument asks fonc for the answer again after
                                    ' ChangeFlowControl; the reply's 's' read then supplies the
                                    ' next request.
                                    domdoc2.appendChild(Pere.fonc.getReponse(askRequestSav, DiagXml, True).documentElement.cloneNode(True))
                                    If Me.CheckBox1.Checked Then Me.TextBox1.Text &= vbCrLf & "send : " & domdoc2.xml
                                    Try
                                        DiagXml.Interface.ExecXml(domdoc2)
                                    Catch
                                        dataElement = Nothing
                                        Continue Do
                                    End Try
                                    dataElement = domdoc2.selectSingleNode("/can/x/r[@n = 's']/d")
                                ElseIf (errcode.Substring(0, 1) <> "0" And errcode.Substring(0, 1) <> "1") Then
                                    dataElement = Nothing
                                End If
                            Else
                                dataElement = domdoc2.selectSingleNode("/can/x/r[@n = 's']/d")
                            End If
                        Else
                            ' The answer document ends with the 's' read, so the board's reply to
                            ' it can already hold the next request.
                            dataElement = domdoc2.selectSingleNode("/can/x/r[@n = 's']/d")
                        End If
                    End If
                End If
            Else
                ' Nothing was received, so the next pass polls with a fresh frame.
                domDoc = GenXmlInit()
                dataElement = Nothing
            End If
        Loop
        ' Resetting the shared flag lets a later goSimulation run; the board is then released by
        ' clearing its name.
        stopping = False
        Try
            DiagXml.Interface.BoardName = ""
            DiagXml = Nothing
        Catch ex As Exception
            DiagXml = Nothing
        End Try
    End Sub
    ' surcharge de la procedure DestroyHandle
    Protected Overrides Sub DestroyHandle()
        ' Stops a running simulation thread before the board it uses is released.
        If Not Simu_tache Is Nothing AndAlso Simu_tache.IsAlive Then Simu_tache.Abort()
        If Not DiagXml Is Nothing Then
            DiagXml.Interface.BoardName = ""
        End If
        DiagXml = Nothing
        MyBase.DestroyHandle()
    End Sub
    ' evenement qui efface ou pas le log ecran 
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            TextBox1.Text = ""
            Me.Pere.TextBox3.Text = ""
        End If
    End Sub
    ' action  a la fermeture de la fenetre
    Public Function FinalizeCan() As Boolean
        ' Clearing the board name releases the board; this always returns True.
        If Not DiagXml Is Nothing Then
            DiagXml.Interface.BoardName = ""
            DiagXml = Nothing
        End If
        Return True
    End Function
    ' evenement clear de l'ecran 
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TextBox1.Text = ""
    End Sub

    ' se produit quand le texte est changé ! et vérifie la longueur max
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' Clears the log as soon as it grows past MaxLength.
        If TextBox1.Text.Length > TextBox1.MaxLength Then TextBox1.Text = ""
    End Sub
#Region "interface VBCom "
    ' avec cette fonction on affecte la vitesse de la ligne CAN
    Friend Property CanBaudrate() As Integer
        Get
            Return baudVitesse
        End Get
        Set(ByVal Value As Integer)
            baudVitesse = Value
        End Set
    End Property
    ' on renvoie la vitesse de la ligne CAN
    Public Function getBaudrate() As Integer
        Return baudVitesse
    End Function
    Public Function setDevice(ByVal id As String) As Boolean
        InterfaceId = id
        Return True
    End Function
    Public Function getDevice() As String
        Return InterfaceId
    End Function
    ''' <summary>
    ''' Returns True once setDevice has stored anything other than "-1"; for "-1" the getter ends
    ''' without a Return and yields False.
    ''' </summary>
    Public ReadOnly Property isDeviceReady() As Boolean
        Get
            Try
                If Not (InterfaceId = "-1") Then
                    Return True
                End If
            Catch
                Return False
            End Try
        End Get
    End Property
    Private Sub DeviceUsb_DeviceIsArrived(ByVal SN As String, ByVal Path As String) Handles DeviceUsb.DeviceIsArrived
        RaiseEvent UsbDeviceChanged(getUsbDeviceList())
    End Sub
    Private Sub DeviceUsb_DeviceIsRemoved(ByVal SN As String, ByVal Path As String) Handles DeviceUsb.DeviceIsRemoved
        ' Removing the board in use stops the simulation; a running loop releases the board itself
        ' when it ends. Removing any other board only refreshes the list.
        If SN = InterfaceId Then
            stopSimulation()
            If Simu_tache Is Nothing OrElse Not Simu_tache.IsAlive Then DiagXml = Nothing
        End If
        RaiseEvent UsbDeviceChanged(getUsbDeviceList())
    End Sub
    Public Function isInterfaceUsed(ByVal val As String) As Boolean
        ' Returns True only when the InstanceName value under this current-user key equals val; a
        ' missing key or value gives False.
        Dim regkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\VB and VBA Program Settings\\DDT\\Hardware", False)
        If Not (regkey Is Nothing) Then
            Dim InstanceName As String = regkey.GetValue("InstanceName", "")
            regkey.Close()
            If InstanceName = val Then
                Return True
            End If
        End If
        Return False
    End Function

#End Region
    ''' <summary>
    ''' Cached answer for service 0x34, rebuilt only when the requested size differs from
    ''' service34Taille.
    ''' </summary>
    Private Service34Odoc As FreeThreadedDOMDocument
    Private service34Taille As Integer

    ' Génération de la trame a envoyer dans le cas du service 0x34
    Private Function GetService34Xml(ByVal taille As Integer) As FreeThreadedDOMDocument
        Dim rep As IXMLDOMNode
        If service34Taille <> taille Then
            Service34Odoc = New FreeThreadedDOMDocumentClass
            Dim racine As IXMLDOMNode = Service34Odoc.appendChild(Service34Odoc.createElement("can"))
            Dim n1 As IXMLDOMElement = DirectCast(racine.appendChild(Service34Odoc.createElement("x")), IXMLDOMElement)
            ' The x element takes fonc.Xid as its address, and its i child holds fonc.Rid.
            n1.setAttribute("i", Pere.fonc.Xid)
            Dim n2 As IXMLDOMNode = n1.appendChild(Service34Odoc.createElement("i"))
            n2.appendChild(Service34Odoc.createTextNode(Pere.fonc.Rid.ToString))
            n2 = Nothing
            ' Writes one send/read pair for each full 7-byte block. Read counters run "21" to
            ' "2F", then wrap to "20". With size 564, that gives 80 pairs.
            For i As Integer = 0 To (taille \ 7) - 1
                Dim s As IXMLDOMNode = n1.appendChild(Service34Odoc.createElement("s"))
                Dim d As IXMLDOMNode = s.appendChild(Service34Odoc.createElement("d"))
                d.appendChild(Service34Odoc.createTextNode("3001000000000000"))
                d = Nothing
                s = Nothing
                Dim r As IXMLDOMNode = n1.appendChild(Service34Odoc.createElement("r"))
                Dim c As IXMLDOMNode = r.appendChild(Service34Odoc.createElement("c"))
                c.appendChild(Service34Odoc.createTextNode("2" & Hex((i + 1) And &HF)))
                c = Nothing
                r = Nothing
            Next
            ' Ends the frame with a last send and an 's' read, so the board's reply exposes the
            ' next request at the path startComm reads.
            Dim seg As IXMLDOMNode = n1.appendChild(Service34Odoc.createElement("s"))
            Dim dat As IXMLDOMNode = seg.appendChild(Service34Odoc.createElement("d"))
            dat.appendChild(Service34Odoc.createTextNode("0274020000000000"))
            dat = Nothing
            seg = Nothing
            rep = n1.appendChild(Service34Odoc.createElement("r"))
            DirectCast(rep, IXMLDOMElement).setAttribute("n", "s")
            rep = Nothing
            n1 = Nothing
            racine = Nothing
            service34Taille = taille
        End If
        Return Service34Odoc
    End Function
End Class

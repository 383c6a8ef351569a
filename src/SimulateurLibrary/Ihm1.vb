Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' The simulator panel: ECUs chosen in the database join the project, the selected one (fonc) is
''' edited (answers, data) and simulated through SimulateurCom on the chosen board; projects are
''' kept in a file holding the EcuCollection and, per ECU, its answers and data in the project folder.
''' </summary>
Public Class Ihm1
    Public Event EcuAdded()
    Public Event EcuRemoved()
    Public Event newProjectDone()

    ''' <summary>The ECU being simulated and edited: the one selected in the project's list.</summary>
    Public fonc As Fonction
    Private colEcu As New ArrayList

    ' Installation values, read from the registry as DiagSpyDecoder reads them.
    Public DDT_ServerName As String = ""
    Public DDT_DoNotUseWeb As Boolean
    Public DDT_LicenseTo As String = ""
    Public DDT_ExpirationDate As String = ""
    Public DDT_SetupVersion As String = ""
    Public DDT_DataServerInstall As String = ""
    Public DDT_SupplierName As String = ""

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' SimulateurCom reports to its parent also before the simulation starts (its log check box).
        SimulateurCom1.setParent(Me)
    End Sub

    Private Sub Ihm1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' HKLM Jalberex\DDT when DoNotUseWeb is "1", otherwise the per-user General\ServerName.
        Dim lm As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Jalberex\DDT\", False)
        Dim general As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\VB and VBA Program Settings\DDT\General", False)
        DDT_DoNotUseWeb = lm IsNot Nothing AndAlso CStr(lm.GetValue("DoNotUseWeb", "")) = "1"
        If DDT_DoNotUseWeb Then
            DDT_ServerName = lm.GetValue("InstallFolder", "")
            DDT_LicenseTo = lm.GetValue("LicenseTo", "")
            DDT_ExpirationDate = lm.GetValue("ExpireDate", "")
            DDT_SetupVersion = lm.GetValue("Version", "")
            DDT_SupplierName = lm.GetValue("SupplierName", "")
        ElseIf general IsNot Nothing Then
            DDT_ServerName = general.GetValue("ServerName", "")
        End If
        If general IsNot Nothing Then DDT_DataServerInstall = general.GetValue("DDT2000 Data InstallServer", "")
        If DDT_ServerName = "" Then DDT_ServerName = "http://ddt-server.example/DDT2000"
        ' The local data server install is offered only for a file server, or without a supplier.
        Dim s As String = DDT_DataServerInstall
        If DDT_DoNotUseWeb Then
            If DDT_SupplierName <> "" Then s = ""
        Else
            Try
                If New Uri(DDT_ServerName).Scheme <> "file" Then s = ""
            Catch ex As Exception
            End Try
        End If
        D2kDatabaseSelector1.InitParameters(DDT_ServerName, "parameters.xml", DDT_LicenseTo, s)
        SimulateurCom1_UsbDeviceChanged(SimulateurCom1.getUsbDeviceList())
    End Sub

    Public ReadOnly Property haveEcu() As Boolean
        Get
            Return colEcu.Count > 0
        End Get
    End Property

    ' The simulation thread runs until its loop has seen the stop.
    Private Function simulating() As Boolean
        Return SimulateurCom1.Simu_tache IsNot Nothing AndAlso SimulateurCom1.Simu_tache.IsAlive
    End Function

    ''' <summary>False while the simulation runs; otherwise releases the board and gives True.</summary>
    Public Function EndDiagSession() As Boolean
        If simulating() Then Return False
        Return SimulateurCom1.FinalizeCan()
    End Function

    ''' <summary>The file name before its last dot (the project's folder), or with True the part after it.</summary>
    Public Shared Function Trouve_Carac(ByVal fileName As String, ByVal extension As Boolean) As String
        Dim i As Integer = fileName.LastIndexOf(".")
        If i < 0 Then Return IIf(extension, "", fileName)
        Return IIf(extension, fileName.Substring(i + 1), fileName.Substring(0, i))
    End Function

    ' The folder of the project's answer and data files, where Vsd's export and import find it:
    ' LocalUserAppDataPath without its version folder, then Project\<file name without extension>.
    Private Shared Function projectFolder(ByVal fileName As String) As String
        Return Path.GetDirectoryName(Application.LocalUserAppDataPath) & "\Project\" & Trouve_Carac(Path.GetFileName(fileName), False) & "\"
    End Function

    Private Sub D2kDatabaseSelector1_EcuSelected(ByVal ecuName As String, ByVal ecuHref As System.Uri, ByVal functionAddr As Long, ByVal functionName As String) Handles D2kDatabaseSelector1.EcuSelected
        ' An ECU already in the project is only selected again: its files are kept by name.
        If ListBoxEcu.Items.Contains(ecuName) Then
            ListBoxEcu.SelectedItem = ecuName
            Exit Sub
        End If
        Try
            addEcu(New Fonction(ecuHref.ToString, D2kDatabaseSelector1.CurrentFunctionCANtoolId, D2kDatabaseSelector1.CurrentFunctionCANecuId))
        Catch ex As Exception
            MsgBox("Cannot load ECU " & ecuName & " : " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub addEcu(ByVal f As Fonction)
        colEcu.Add(f)
        ListBoxEcu.Items.Add(f.name)
        ListBoxEcu.SelectedIndex = ListBoxEcu.Items.Count - 1
        RaiseEvent EcuAdded()
    End Sub

    Private Sub ButtonRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRemove.Click
        Dim i As Integer = ListBoxEcu.SelectedIndex
        If i < 0 Then Exit Sub
        colEcu.RemoveAt(i)
        ListBoxEcu.Items.RemoveAt(i)
        If ListBoxEcu.Items.Count > 0 Then ListBoxEcu.SelectedIndex = 0 Else showEcu(Nothing)
        RaiseEvent EcuRemoved()
    End Sub

    Private Sub ListBoxEcu_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxEcu.SelectedIndexChanged
        If ListBoxEcu.SelectedIndex >= 0 Then showEcu(colEcu(ListBoxEcu.SelectedIndex))
    End Sub

    ' Makes f the ECU simulated and lists its requests and data.
    Private Sub showEcu(ByVal f As Fonction)
        fonc = f
        ListBoxRequests.Items.Clear()
        ListBoxData.Items.Clear()
        ReqSpec_module1.Enabled = False
        DataModification1.Visible = False
        If f Is Nothing Then Exit Sub
        For Each r As Requete In f.Requetes
            ListBoxRequests.Items.Add(r.Nom)
        Next
        For Each n As String In f.donnees.keys
            ListBoxData.Items.Add(n)
        Next
    End Sub

    Private Sub ListBoxRequests_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxRequests.SelectedIndexChanged
        If ListBoxRequests.SelectedIndex >= 0 Then ReqSpec_module1.InitModule(fonc.Requetes.findRequestByName(ListBoxRequests.SelectedItem), fonc)
    End Sub

    Private Sub ListBoxData_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxData.SelectedIndexChanged
        If ListBoxData.SelectedIndex < 0 Then Exit Sub
        Dim d As data = fonc.donnees.findDataByName(ListBoxData.SelectedItem)
        DataModification1.isAscii = d.Ascii
        DataModification1.Visible = True
        DataModification1.ShowDataModification(d)
    End Sub

    Private Sub DataModification1_DataChange(ByVal d As data) Handles DataModification1.DataChange
        If d.numerique Then
            fonc.dataChanged(d.dataName, d.getValue, "-*@NOT@*-", False)
        Else
            fonc.dataChanged(d.dataName, Long.MinValue, d.getText, False)
        End If
    End Sub

    Private Sub SimulateurCom1_UsbDeviceChanged(ByVal NewDeviceList As ArrayList) Handles SimulateurCom1.UsbDeviceChanged
        ComboBoxDevice.Items.Clear()
        ComboBoxDevice.Items.AddRange(NewDeviceList.ToArray)
        If ComboBoxDevice.Items.Count > 0 Then ComboBoxDevice.SelectedIndex = 0
    End Sub

    Private Sub ComboBoxDevice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxDevice.SelectedIndexChanged
        SimulateurCom1.setDevice(ComboBoxDevice.Text)
    End Sub

    Private Sub ButtonStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        If simulating() Then
            SimulateurCom1.stopSimulation()
            ButtonStart.Text = "Start Simulation"
        ElseIf fonc Is Nothing Or Not SimulateurCom1.isDeviceReady Then
            MsgBox("Choose an ECU and an interface first", MsgBoxStyle.Exclamation)
        Else
            SimulateurCom1.IhmSource_setId(fonc.Xid)
            SimulateurCom1.CanBaudrate = 500000
            SimulateurCom1.goSimulation()
            ButtonStart.Text = "Stop Simulation"
        End If
        ' The simulated ECU and the interface do not change while the simulation runs.
        ListBoxEcu.Enabled = ButtonStart.Text = "Start Simulation"
        ButtonRemove.Enabled = ListBoxEcu.Enabled
        ComboBoxDevice.Enabled = ListBoxEcu.Enabled
    End Sub

    ''' <summary>Empties the project (asking first, with ask, when it holds ECUs); refused while the simulation runs.</summary>
    Public Sub newProject(ByVal ask As Boolean)
        If simulating() Then Throw New Exception("Please stop the simulation first")
        If ask AndAlso haveEcu AndAlso MsgBox("The open project will be lost if you did not save it, do you confirm ?", MsgBoxStyle.OkCancel, "Warning") = MsgBoxResult.Cancel Then
            Throw New Exception("Cancel")
        End If
        colEcu.Clear()
        ListBoxEcu.Items.Clear()
        showEcu(Nothing)
        RaiseEvent newProjectDone()
    End Sub

    Public Sub saveEcuList()
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Simulator project (*.xml)|*.xml"
        If dlg.ShowDialog() = DialogResult.OK Then saveProject(dlg.FileName)
    End Sub

    ''' <summary>
    ''' Throws "NewDone" when it leaves a new empty project, any other message when the open
    ''' project stays. A refused file is reported to the user here, with its reason.
    ''' </summary>
    Public Sub loadListEcu()
        Dim dlg As New OpenFileDialog
        dlg.Filter = "Simulator project (*.xml)|*.xml"
        If dlg.ShowDialog() <> DialogResult.OK Then Throw New Exception(IIf(haveEcu, "Cancel", "NewDone"))
        Try
            openProject(dlg.FileName)
        Catch ex As Exception When ex.Message <> "Cancel"
            MsgBox("Cannot open project " & dlg.FileName & " : " & If(ex.InnerException, ex).Message, MsgBoxStyle.Critical)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Writes the project file (the EcuCollection) and, in the project folder, each ECU's answers
    ''' (mode, negative code, fixed answer, answer list, DTC records) and data values.
    ''' </summary>
    Public Sub saveProject(ByVal fileName As String)
        Dim folder As String = projectFolder(fileName)
        Directory.CreateDirectory(folder)
        Dim project As XElement = <Project><EcuCollection><%= From f As Fonction In colEcu Select _
            <Ecu name=<%= f.name %> url=<%= f.Url %> Xid=<%= f.Xid %> Rid=<%= f.Rid %>/> %></EcuCollection></Project>
        ' Written without a byte order mark: Vsd's import copies the files as ASCII text.
        File.WriteAllText(fileName, project.ToString)
        For Each f As Fonction In colEcu
            Dim answers As XElement = <Answers><%= From r As Requete In f.Requetes.CollRequete Select _
                <Request name=<%= r.Nom %> byList=<%= r.AnswerByList %> negative=<%= r.NegativeAnswer %> noReply=<%= r.Noreply %>
                    code=<%= Hex(r.NegativeCode) %> fixed=<%= Fonction.byteToString(fixedAnswer(r)) %>>
                    <%= From a As Byte() In r.getListAnswer Select <Answer><%= Fonction.byteToString(a) %></Answer> %>
                    <%= From k In Enumerable.Range(1, r.DTCConf.NumberDtc) Select <Dtc><%= dataXml(r.DTCConf.getDTCdatalist(k)) %></Dtc> %>
                </Request> %></Answers>
            File.WriteAllText(folder & f.name & "Answer.xml", answers.ToString)
            File.WriteAllText(folder & f.name & "Data.xml", <Datas><%= dataXml(f.donnees) %></Datas>.ToString)
        Next
    End Sub

    Private Shared Function dataXml(ByVal ds As datas) As IEnumerable(Of XElement)
        Return From d As data In ds.Values Select <Data name=<%= d.dataName %> value=<%= d.getValue %> text=<%= d.getText %>/>
    End Function

    ' The positive answer the request holds, whatever its mode (Nothing when out of session).
    Private Shared Function fixedAnswer(ByVal r As Requete) As Byte()
        Dim negative As Boolean = r.NegativeAnswer, noReply As Boolean = r.Noreply
        r.NegativeAnswer = False : r.Noreply = False
        Dim a() As Byte = r.getFixedAnswer(Nothing)
        r.NegativeAnswer = negative : r.Noreply = noReply
        If a.Length > 0 AndAlso a(0) = &H7F Then Return Nothing
        Return a
    End Function

    ''' <summary>Opens a project saved by saveProject; see loadListEcu for its exceptions.</summary>
    Public Sub openProject(ByVal fileName As String)
        Dim project As XElement = XElement.Load(fileName)
        If project.<EcuCollection>.Count = 0 Then Throw New Exception(fileName & " is not a Simulator Project")
        newProject(True)
        Dim folder As String = projectFolder(fileName)
        Try
            For Each ecu As XElement In project.<EcuCollection>.<Ecu>
                Dim f As New Fonction(ecu.@url, CInt(ecu.@Xid), CInt(ecu.@Rid))
                ' Data first: the answers' fixed bytes (DTC answers) are set last.
                For Each x As XElement In XElement.Load(folder & f.name & "Data.xml").<Data>
                    ' Only the data that differ from the description are set again.
                    Dim d As data = f.donnees.findDataByName(x.@name)
                    If d Is Nothing Then
                    ElseIf d.numerique Then
                        If d.getValue <> CInt(x.@value) Then f.dataChanged(d.dataName, CLng(x.@value), "-*@NOT@*-", False)
                    ElseIf d.getText <> x.@text Then
                        f.dataChanged(d.dataName, Long.MinValue, x.@text, False)
                    End If
                Next
                For Each x As XElement In XElement.Load(folder & f.name & "Answer.xml").<Request>
                    Dim r As Requete = f.Requetes.findRequestByName(x.@name)
                    If r Is Nothing Then Continue For
                    r.AnswerByList = CBool(x.@byList) : r.NegativeAnswer = CBool(x.@negative) : r.Noreply = CBool(x.@noReply)
                    r.NegativeCode = CByte("&H" & x.@code)
                    If x.@fixed <> "" Then r.setFixAnswer(Fonction.getByteArrayByString(x.@fixed, -1))
                    For Each a As XElement In x.<Answer>
                        r.addAnswer(Fonction.getByteArrayByString(a.Value, -1))
                    Next
                    For Each dtc As XElement In x.<Dtc>
                        Dim ds As New datas
                        For Each y As XElement In dtc.<Data>
                            Dim d As data = CType(f.donnees.findDataByName(y.@name).clone(), data)
                            d.setValue(CInt(y.@value))
                            d.setText(y.@text)
                            ds.add(d)
                        Next
                        r.DTCConf.addDtc(ds)
                    Next
                Next
                addEcu(f)
            Next
        Catch ex As Exception
            newProject(False)
            Fonction.WriteTextToFile("Cannot open project " & fileName & " : " & ex.Message, "-..@.0-#", True)
            Throw New Exception("NewDone", ex)
        End Try
    End Sub
End Class

''' <summary>
''' A text box that the simulation thread writes (SimulateurCom's logs): its text is read and
''' written on the thread that owns the control, since Mono's text box is not safe across threads.
''' </summary>
Friend Class LogTextBox
    Inherits TextBox

    Public Overrides Property Text() As String
        Get
            If InvokeRequired Then Return CStr(Invoke(New Func(Of String)(Function() Me.Text)))
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            If InvokeRequired Then Invoke(New Action(Sub() Me.Text = value)) Else MyBase.Text = value
        End Set
    End Property
End Class

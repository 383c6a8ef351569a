' FonctionTests and Ihm1Tests both point the board at their frame file through the process-wide
' DIAGBOARD_IN: their classes run one after the other.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Ihm1, the simulator panel: projects kept in the folder Vsd's export and import use, and the
''' simulation answering through the stand-in board.
''' </summary>
Public Class Ihm1Tests
    Private Const Ecu As String = "<xml><Target xmlns='http://www-diag.jalberex.com/2002/ECU' Name='IHM'><Requests Endian='Big'>" &
        "<Request Name='Values'><Sent><SentBytes>2101</SentBytes></Sent><Received MinBytes='7'><ReplyBytes>6101</ReplyBytes>" &
        "<DataItem Name='Speed' FirstByte='3'/><DataItem Name='Supplier' FirstByte='5'/></Received></Request>" &
        "<Request Name='High'><Sent><SentBytes>2102</SentBytes></Sent><Received MinBytes='2'><ReplyBytes>6102</ReplyBytes></Received></Request>" &
        "<Request Name='Engine'><Sent><SentBytes>2103</SentBytes></Sent><Received MinBytes='5'><ReplyBytes>6103820002</ReplyBytes>" &
        "<DataItem Name='Temp' FirstByte='3'/><DataItem Name='Trim' FirstByte='4'/><DataItem Name='Type' FirstByte='5'/><DataItem Name='Fan' FirstByte='5' BitOffset='6'/></Received></Request>" &
        "<Request Name='DTC'><Sent><SentBytes>17FF00</SentBytes></Sent><Received MinBytes='2'><DataItem Name='FirstDTC' FirstByte='3'/></Received></Request>" &
        "</Requests><Datas><Data Name='Speed'><Bits count='16'/></Data><Data Name='Supplier'><Bytes count='3' ascii='1'/></Data>" &
        "<Data Name='FirstDTC'><Bits count='16'/></Data><Data Name='Temp'><Bits><Scaled Offset='-40'/></Bits></Data>" &
        "<Data Name='Trim'><Bits signed='1'/></Data><Data Name='Type'><Bits count='4'/></Data>" &
        "<Data Name='Fan'><Bits count='2'><List><Item Value='1' Text='Low'/><Item Value='2' Text='High'/></List></Bits></Data></Datas></Target></xml>"

    Private Shared ReadOnly Temp As String = IO.Path.GetTempPath()

    ' The project folder: LocalUserAppDataPath without its version folder, as Vsd's export and import use it.
    Private Shared Function Folder(ByVal project As String) As String
        Return IO.Path.GetDirectoryName(Application.LocalUserAppDataPath) & "\Project\" & project & "\"
    End Function

    ' A project file of one ECU, with its answers and data files, as a saved project holds them.
    Private Shared Function WriteProject(ByVal project As String, ByVal answers As String, ByVal datas As String) As String
        IO.File.WriteAllText(Temp & "Ihm1Tests_ecu.xml", Ecu)
        IO.Directory.CreateDirectory(Folder(project))
        IO.File.WriteAllText(Folder(project) & "IHMAnswer.xml", "<Answers>" & answers & "</Answers>")
        IO.File.WriteAllText(Folder(project) & "IHMData.xml", "<Datas>" & datas & "</Datas>")
        IO.File.WriteAllText(Temp & project & ".xml", "<Project><EcuCollection><Ecu name='IHM' url='" & Temp & "Ihm1Tests_ecu.xml' Xid='2016' Rid='2024'/></EcuCollection></Project>")
        Return Temp & project & ".xml"
    End Function

    Private Shared ReadOnly Data As String = "<Data name='Speed' value='4660' text=''/><Data name='Supplier' value='0' text='ABC'/>"

    <Fact>
    Public Sub ProjectSavedAndOpenedAgainKeepsAnswersListsDtcsAndData()
        Dim a As String = WriteProject("Ihm1TestsA",
            "<Request name='Values' byList='true' negative='false' noReply='false' code='11' fixed=''><Answer>610155</Answer><Answer>00</Answer></Request>" &
            "<Request name='High' byList='false' negative='true' noReply='false' code='22' fixed=''/>" &
            "<Request name='DTC' byList='false' negative='false' noReply='false' code='11' fixed='5702123400567800'>" &
            "<Dtc><Data name='FirstDTC' value='4660' text=''/></Dtc><Dtc><Data name='FirstDTC' value='22136' text=''/></Dtc></Request>", Data)
        Dim ihm As New Ihm1
        Dim added, done As Integer
        AddHandler ihm.EcuAdded, Sub() added += 1
        AddHandler ihm.newProjectDone, Sub() done += 1
        ihm.openProject(a)
        ihm.saveProject(Temp & "Ihm1TestsB.xml")
        ihm.newProject(False)
        Assert.False(ihm.haveEcu)
        Assert.Null(ihm.fonc)
        ihm.openProject(Temp & "Ihm1TestsB.xml")
        Assert.Equal(2, added)
        Assert.Equal(3, done)
        Dim f As Fonction = ihm.fonc
        Assert.Equal(New Integer() {2016, 2024}, {f.Xid, f.Rid})
        Dim r As Requete = f.Requetes.findRequestByName("Values")
        Assert.True(r.AnswerByList)
        Assert.Equal(New Byte() {&H61, &H1, &H55}, r.nextAnswer(r.requete))
        Assert.Equal(New Byte() {&H61, &H1, &H12, &H34, &H41, &H42, &H43}, r.nextAnswer(r.requete))
        r = f.Requetes.findRequestByName("High")
        Assert.Equal(New Byte() {&H7F, &H21, &H22}, r.getFixedAnswer(Nothing))
        Assert.Equal("5702123400567800", Fonction.byteToString(f.Requetes.findRequestByName("DTC").getFixedAnswer(Nothing)))
        Assert.Equal("ABC", f.donnees.findDataByName("Supplier").getText)
        ' The DTC records themselves come back in order: saved again, they are the same.
        ihm.saveProject(Temp & "Ihm1TestsC.xml")
        Dim dtcs = XElement.Load(Folder("Ihm1TestsC") & "IHMAnswer.xml").<Request>.<Dtc>.<Data>.Select(Function(x) x.@value)
        Assert.Equal({"4660", "22136"}, dtcs)
        ' A file that is no project leaves the open project as it is.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() ihm.openProject(Temp & "Ihm1Tests_ecu.xml"))
        Assert.NotEqual("NewDone", ex.Message)
        Assert.True(ihm.haveEcu)
    End Sub

    <Fact>
    Public Sub SimulationAnswersARequestArrivingThroughTheBoard()
        Dim ihm As New Ihm1
        ihm.openProject(WriteProject("Ihm1TestsSim", "", Data))
        Dim inFile As String = Temp & "IHMBOARD.in"
        IO.File.WriteAllText(inFile, "0221010000000000" & vbLf)
        IO.File.Delete(Temp & "IHMBOARD.out")
        Environment.SetEnvironmentVariable("DIAGBOARD_IN", inFile)
        Try
            Dim device As ComboBox = ihm.Controls.Find("ComboBoxDevice", True)(0)
            device.Items.Add("IHMBOARD")
            device.SelectedIndex = 0
            CType(ihm.Controls.Find("CheckBox1", True)(0), CheckBox).Checked = True
            Dim start As Button = ihm.Controls.Find("ButtonStart", True)(0)
            start.PerformClick()
            Assert.False(ihm.EndDiagSession())
            Dim out As String = ""
            For i As Integer = 1 To 50
                If IO.File.Exists(Temp & "IHMBOARD.out") Then out = IO.File.ReadAllText(Temp & "IHMBOARD.out").Trim()
                If out <> "" Then Exit For
                Threading.Thread.Sleep(100)
            Next
            start.PerformClick()
            Assert.Equal("0761011234414243", out)
            Assert.Contains("0221010000000000", ihm.Controls.Find("TextBox3", True)(0).Text)
            For i As Integer = 1 To 50
                If ihm.EndDiagSession() Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.True(ihm.EndDiagSession())
        Finally
            Environment.SetEnvironmentVariable("DIAGBOARD_IN", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub DataEditorAppliesTheUsersValuesAndShowingChangesNone()
        Using frm As New Form
            Dim ihm As New Ihm1 With {.Dock = DockStyle.Fill}
            frm.Controls.Add(ihm)
            frm.Show()
            ihm.openProject(WriteProject("Ihm1TestsEdit", "", Data))
            Dim tab As TabPage = ihm.Controls.Find("TabPageData", True)(0)
            CType(tab.Parent, TabControl).SelectedTab = tab
            Dim dm As Control = tab.Controls.Find("DataModification1", False)(0)
            Dim c As Func(Of String, Control) = Function(name) dm.Controls.Find(name, True)(0)
            Dim show As Action(Of String) = Sub(name) CType(tab.Controls.Find("ListBoxData", False)(0), ListBox).SelectedItem = name
            Dim answer As Func(Of String) = Function() Fonction.byteToString(ihm.fonc.Requetes.findRequestByName("Engine").getFixedAnswer(Nothing))
            ' Raw 130 of Temp (offset -40) shows as 90 in the scaled box; showing it changes nothing.
            show("Temp")
            Assert.Equal(90D, CType(c("NumericUpDown2"), NumericUpDown).Value)
            Assert.Equal("6103820002", answer())
            ' The decimal box of a 4-bit data takes the value spun or typed there; showing it, with its
            ' smaller range, changes nothing.
            Dim changes As Integer
            AddHandler CType(dm, DataModification).DataChange, Sub() changes += 1
            show("Type")
            Assert.Equal(0, changes)
            CType(c("NumericUpDown1"), NumericUpDown).Value = 5
            Assert.Equal("6103820052", answer())
            ' A signed value typed in the hex box reaches the data and its answer.
            show("Trim")
            Dim hex As Control = c("HexBox1")
            hex.Focus()
            hex.Text = "F6"
            GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(hex, {New KeyEventArgs(Keys.D6)})
            Assert.Equal(-10, ihm.fonc.donnees.findDataByName("Trim").getValue)
            Assert.Equal("610382F652", answer())
            ' Spun while the hex box keeps the focus, the decimal box still applies its value.
            CType(c("NumericUpDown1"), NumericUpDown).Value = -20
            Assert.Equal("610382EC52", answer())
            ' The list's other value box shows Fan's own value, in Decimal and in Hexa; switching
            ' between them changes nothing.
            show("Fan")
            Assert.Equal(2D, CType(c("Numeric_DecVal"), NumericUpDown).Value)
            CType(c("Heval"), RadioButton).Checked = True
            Assert.Equal("610382EC52", answer())
            show("Temp")
            ihm.fonc.dataChanged("Fan", 1, "-*@NOT@*-", False)
            show("Fan")
            Assert.Equal("01", c("HexBox2").Text)
            CType(c("Dec_Val"), RadioButton).Checked = True
            Assert.Equal("610382EC51", answer())
        End Using
    End Sub

    <Fact>
    Public Sub TrouveCaracSplitsTheFileNameAtItsLastDot()
        Assert.Equal("My.Project", Ihm1.Trouve_Carac("My.Project.xml", False))
        Assert.Equal("xml", Ihm1.Trouve_Carac("My.Project.xml", True))
        Assert.Equal("NoExtension", Ihm1.Trouve_Carac("NoExtension", False))
    End Sub
End Class

Public Class VsdTests
    <Fact>
    Public Sub StartShowsTheSimulatorPanelMenusAndToolbar()
        ' As Sub Main does: a new Form1, shown.
        Using f As New Global.Vsd.Form1
            f.Show()
            Application.DoEvents()
            Dim panel = f.Controls.OfType(Of Global.SimulateurLibrary.Ihm1)().Single()
            Assert.True(panel.Visible)
            Assert.StartsWith("file:", panel.DDT_ServerName)
            ' The export and import panels wait hidden.
            Assert.Equal(2, f.Controls.OfType(Of GroupBox)().Count(Function(g) Not g.Visible))
            Assert.Equal({"File", "About"}, f.Menu.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text))
            Dim file = f.Menu.MenuItems(0).MenuItems.Cast(Of MenuItem)().Where(Function(m) m.Text <> "-")
            Assert.Equal({"New Project", "Open Ecu Project", "Save Ecu Project as", "Import / Export Project", "Show Log File", "Exit "}, file.Select(Function(m) m.Text))
            ' Toolbar: separator, new, open, and save, which waits for a project as its menu does.
            Dim bar = f.Controls.OfType(Of ToolBar)().Single()
            Assert.Equal({"0", "3", "1", "2"}, bar.Buttons.Cast(Of ToolBarButton)().Select(Function(b) CStr(b.Tag)))
            Assert.False(bar.Buttons(3).Enabled)
            Assert.False(file(2).Enabled)
        End Using
    End Sub

    ' Clicks a button of the form as the mouse does, answers the message box the click shows and
    ' returns its title (Nothing when none is shown).
    Private Shared Function Click(ByVal f As Form, ByVal name As String) As String
        Dim title As String = Nothing
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(o) o.Modal)
                               If box IsNot Nothing Then title = box.Text : box.Close()
                           End Sub
        t.Start()
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.Controls.Find(name, True)(0), {EventArgs.Empty})
        t.Dispose()
        Return title
    End Function

    Private Shared Function Dialog(ByVal f As Form, ByVal name As String) As FileDialog
        Return CType(GetType(Global.Vsd.Form1).GetProperty(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), FileDialog)
    End Function

    <Fact>
    Public Sub ExportedProjectImportsByteForByte_AFailedImportSaysSo()
        ' Export and import cut the project folder from LocalUserAppDataPath at Vsd's version, which
        ' Vsd's own start has there and the runner's has not: the data folder is given one that does.
        Dim temp As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        Dim dataHome As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", temp & "\" & GetType(Global.Vsd.Form1).Assembly.GetName().Version.ToString())
        ' A saved project: its file, and its ECU's answers and data in the project folder, with
        ' accented text as the data editor keeps it.
        Dim folder As String = temp & "\Project\VsdTestsP\"
        IO.Directory.CreateDirectory(folder)
        Dim data As Byte() = System.Text.Encoding.UTF8.GetBytes("<Datas><Data name='Supplier' value='0' text='Bé°H' /></Datas>")
        IO.File.WriteAllBytes(folder & "INJData.xml", data)
        IO.File.WriteAllText(folder & "INJAnswer.xml", "<Answers />")
        IO.File.WriteAllText(temp & "\VsdTestsP.xml", "<Project><EcuCollection><Ecu name='INJ' url='' Xid='2016' Rid='2024'/></EcuCollection></Project>")
        Try
            Using f As New Global.Vsd.Form1
                f.Show()
                Dialog(f, "ProjectDialog1").FileName = temp & "\VsdTestsP.xml"
                f.Controls.Find("TextBox1", True)(0).Text = temp & "\VsdTestsP.sim"
                Assert.Equal("", Click(f, "Ok1"))
                IO.Directory.Delete(folder, True)
                ' Imported into the project folder again, the data file comes back as it was.
                Dialog(f, "ImportDialog1").FileName = temp & "\VsdTestsP.sim"
                f.Controls.Find("TextBox2", True)(0).Text = temp
                Assert.Equal("Ready to load project", Click(f, "Button2"))
                Assert.Equal(data, IO.File.ReadAllBytes(folder & "INJData.xml"))
                ' Into a folder that is not there, the import fails and says so.
                f.Controls.Find("TextBox2", True)(0).Text = temp & "\missing"
                Assert.Equal("Error", Click(f, "Button2"))
            End Using
        Finally
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", dataHome)
            IO.Directory.Delete(temp, True)
        End Try
    End Sub
End Class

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
End Class

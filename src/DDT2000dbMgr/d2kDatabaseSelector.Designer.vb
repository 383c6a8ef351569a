Partial Class d2kDatabaseSelector
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbMain As System.Windows.Forms.ToolBar
    Friend WithEvents ImageListTbMain As System.Windows.Forms.ImageList
    Friend WithEvents TabControlZone As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TbOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents TbDbswitch As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuOpen As System.Windows.Forms.ContextMenu
    Friend WithEvents CustomFolderSelector As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents MenuOpenCustom As System.Windows.Forms.MenuItem
    Friend WithEvents MenuRefreshFolder As System.Windows.Forms.MenuItem
    Friend WithEvents tbRemoteDb As System.Windows.Forms.ToolBarButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(d2kDatabaseSelector))
        Me.tbMain = New System.Windows.Forms.ToolBar
        Me.TbOpen = New System.Windows.Forms.ToolBarButton
        Me.MenuOpen = New System.Windows.Forms.ContextMenu
        Me.MenuOpenCustom = New System.Windows.Forms.MenuItem
        Me.MenuRefreshFolder = New System.Windows.Forms.MenuItem
        Me.TbDbswitch = New System.Windows.Forms.ToolBarButton
        Me.ImageListTbMain = New System.Windows.Forms.ImageList(Me.components)
        Me.TabControlZone = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.CustomFolderSelector = New System.Windows.Forms.FolderBrowserDialog
        Me.tbRemoteDb = New System.Windows.Forms.ToolBarButton
        Me.TabControlZone.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbMain
        '
        Me.tbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.TbOpen, Me.TbDbswitch, Me.tbRemoteDb})
        Me.tbMain.Divider = False
        Me.tbMain.DropDownArrows = True
        Me.tbMain.ImageList = Me.ImageListTbMain
        Me.tbMain.Location = New System.Drawing.Point(0, 0)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.ShowToolTips = True
        Me.tbMain.Size = New System.Drawing.Size(472, 34)
        Me.tbMain.TabIndex = 0
        '
        'TbOpen
        '
        Me.TbOpen.DropDownMenu = Me.MenuOpen
        Me.TbOpen.ImageIndex = 0
        Me.TbOpen.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.TbOpen.ToolTipText = "Open custom database"
        '
        'MenuOpen
        '
        Me.MenuOpen.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuOpenCustom, Me.MenuRefreshFolder})
        '
        'MenuOpenCustom
        '
        Me.MenuOpenCustom.Index = 0
        Me.MenuOpenCustom.Text = "Open a custom database ..."
        '
        'MenuRefreshFolder
        '
        Me.MenuRefreshFolder.Index = 1
        Me.MenuRefreshFolder.Text = "Refresh custom database index"
        '
        'TbDbswitch
        '
        Me.TbDbswitch.ImageIndex = 1
        Me.TbDbswitch.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.TbDbswitch.ToolTipText = "Swith between central or custom database"
        '
        'ImageListTbMain
        '
        Me.ImageListTbMain.ImageSize = New System.Drawing.Size(27, 24)
        Me.ImageListTbMain.ImageStream = CType(resources.GetObject("ImageListTbMain.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListTbMain.TransparentColor = System.Drawing.Color.Maroon
        '
        'TabControlZone
        '
        Me.TabControlZone.Controls.Add(Me.TabPage1)
        Me.TabControlZone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlZone.Location = New System.Drawing.Point(0, 34)
        Me.TabControlZone.Multiline = True
        Me.TabControlZone.Name = "TabControlZone"
        Me.TabControlZone.SelectedIndex = 0
        Me.TabControlZone.Size = New System.Drawing.Size(472, 454)
        Me.TabControlZone.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(464, 428)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        '
        'tbRemoteDb
        '
        Me.tbRemoteDb.Enabled = False
        Me.tbRemoteDb.ImageIndex = 4
        Me.tbRemoteDb.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbRemoteDb.ToolTipText = "Switch central database between local (hard drive) and remote (server)"
        '
        'd2kDatabaseSelector
        '
        Me.Controls.Add(Me.TabControlZone)
        Me.Controls.Add(Me.tbMain)
        Me.Name = "d2kDatabaseSelector"
        Me.Size = New System.Drawing.Size(472, 488)
        Me.TabControlZone.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents timeDiag As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Id As System.Windows.Forms.ColumnHeader
    Friend WithEvents IdInfo As System.Windows.Forms.ColumnHeader
    Friend WithEvents Request As System.Windows.Forms.ColumnHeader
    Friend WithEvents IdName As System.Windows.Forms.ColumnHeader
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents IdCount As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents IdLast As System.Windows.Forms.ColumnHeader
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents D2kDatabaseSelector1 As DDT2000dbMgr.d2kDatabaseSelector
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents timeValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents PanelDroite As System.Windows.Forms.Panel
    Friend WithEvents IdFirst As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents PanelAnalyse As System.Windows.Forms.Panel
    Friend WithEvents IdHex As System.Windows.Forms.ColumnHeader
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents ListViewDecode As System.Windows.Forms.ListView
    Friend WithEvents timedata As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents ListViewRaw As System.Windows.Forms.ListView

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.D2kDatabaseSelector1 = New DDT2000dbMgr.d2kDatabaseSelector()
        Me.Splitter3 = New System.Windows.Forms.Splitter()
        Me.PanelDroite = New System.Windows.Forms.Panel()
        Me.PanelAnalyse = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.ListViewRaw = New System.Windows.Forms.ListView()
        Me.timeValue = New System.Windows.Forms.ColumnHeader()
        Me.timedata = New System.Windows.Forms.ColumnHeader()
        Me.timeDiag = New System.Windows.Forms.ColumnHeader()
        Me.ListViewDecode = New System.Windows.Forms.ListView()
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.Id = New System.Windows.Forms.ColumnHeader()
        Me.IdHex = New System.Windows.Forms.ColumnHeader()
        Me.IdFirst = New System.Windows.Forms.ColumnHeader()
        Me.IdLast = New System.Windows.Forms.ColumnHeader()
        Me.IdCount = New System.Windows.Forms.ColumnHeader()
        Me.IdName = New System.Windows.Forms.ColumnHeader()
        Me.Request = New System.Windows.Forms.ColumnHeader()
        Me.IdInfo = New System.Windows.Forms.ColumnHeader()
        Me.PanelDroite.SuspendLayout()
        Me.PanelAnalyse.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2})
        Me.MenuItem1.Text = "Fichier"
        '
        'MenuItem2
        '
        Me.MenuItem2.Enabled = False
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "Ouvrir..."
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Spy traces(*.xml)|*.xml"
        '
        'D2kDatabaseSelector1
        '
        Me.D2kDatabaseSelector1.DisplayUnusedFunctions = False
        Me.D2kDatabaseSelector1.Dock = System.Windows.Forms.DockStyle.Left
        Me.D2kDatabaseSelector1.Language = "en"
        Me.D2kDatabaseSelector1.Location = New System.Drawing.Point(0, 0)
        Me.D2kDatabaseSelector1.Name = "D2kDatabaseSelector1"
        Me.D2kDatabaseSelector1.Size = New System.Drawing.Size(229, 521)
        Me.D2kDatabaseSelector1.TabIndex = 9
        '
        'Splitter3
        '
        Me.Splitter3.Location = New System.Drawing.Point(229, 0)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(3, 521)
        Me.Splitter3.TabIndex = 11
        Me.Splitter3.TabStop = False
        '
        'PanelDroite
        '
        Me.PanelDroite.BackColor = System.Drawing.SystemColors.Control
        Me.PanelDroite.Controls.Add(Me.PanelAnalyse)
        Me.PanelDroite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDroite.DockPadding.Left = 4
        Me.PanelDroite.Location = New System.Drawing.Point(232, 0)
        Me.PanelDroite.Name = "PanelDroite"
        Me.PanelDroite.Size = New System.Drawing.Size(568, 521)
        Me.PanelDroite.TabIndex = 12
        '
        'PanelAnalyse
        '
        Me.PanelAnalyse.BackColor = System.Drawing.SystemColors.Control
        Me.PanelAnalyse.Controls.Add(Me.Panel1)
        Me.PanelAnalyse.Controls.Add(Me.Splitter1)
        Me.PanelAnalyse.Controls.Add(Me.ListView1)
        Me.PanelAnalyse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelAnalyse.Location = New System.Drawing.Point(4, 0)
        Me.PanelAnalyse.Name = "PanelAnalyse"
        Me.PanelAnalyse.Size = New System.Drawing.Size(564, 521)
        Me.PanelAnalyse.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.Splitter2)
        Me.Panel1.Controls.Add(Me.ListViewRaw)
        Me.Panel1.Controls.Add(Me.ListViewDecode)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 203)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(564, 318)
        Me.Panel1.TabIndex = 2
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter2.Location = New System.Drawing.Point(217, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(3, 318)
        Me.Splitter2.TabIndex = 3
        Me.Splitter2.TabStop = False
        '
        'ListViewRaw
        '
        Me.ListViewRaw.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.timeValue, Me.timedata, Me.timeDiag})
        Me.ListViewRaw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewRaw.FullRowSelect = True
        Me.ListViewRaw.GridLines = True
        Me.ListViewRaw.HideSelection = False
        Me.ListViewRaw.Location = New System.Drawing.Point(0, 0)
        Me.ListViewRaw.Name = "ListViewRaw"
        Me.ListViewRaw.Size = New System.Drawing.Size(220, 318)
        Me.ListViewRaw.TabIndex = 1
        Me.ListViewRaw.View = System.Windows.Forms.View.Details
        '
        'timeValue
        '
        Me.timeValue.Text = "time"
        Me.timeValue.Width = 98
        '
        'timedata
        '
        Me.timedata.Text = "data"
        Me.timedata.Width = 135
        '
        'timeDiag
        '
        Me.timeDiag.Text = "Diag"
        Me.timeDiag.Width = 100
        '
        'ListViewDecode
        '
        Me.ListViewDecode.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13})
        Me.ListViewDecode.Dock = System.Windows.Forms.DockStyle.Right
        Me.ListViewDecode.FullRowSelect = True
        Me.ListViewDecode.GridLines = True
        Me.ListViewDecode.Location = New System.Drawing.Point(220, 0)
        Me.ListViewDecode.Name = "ListViewDecode"
        Me.ListViewDecode.Size = New System.Drawing.Size(344, 318)
        Me.ListViewDecode.TabIndex = 2
        Me.ListViewDecode.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "name"
        Me.ColumnHeader10.Width = 123
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "text"
        Me.ColumnHeader11.Width = 100
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "value"
        Me.ColumnHeader12.Width = 66
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "unit"
        Me.ColumnHeader13.Width = 42
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 200)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(564, 3)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Id, Me.IdHex, Me.IdFirst, Me.IdLast, Me.IdCount, Me.IdName, Me.Request, Me.IdInfo})
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(0, 0)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(564, 200)
        Me.ListView1.TabIndex = 0
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Id
        '
        Me.Id.Text = "Id"
        Me.Id.Width = 37
        '
        'IdHex
        '
        Me.IdHex.Text = "Hex"
        Me.IdHex.Width = 42
        '
        'IdFirst
        '
        Me.IdFirst.Text = "First"
        Me.IdFirst.Width = 86
        '
        'IdLast
        '
        Me.IdLast.Text = "Last"
        Me.IdLast.Width = 86
        '
        'IdCount
        '
        Me.IdCount.Text = "Count"
        Me.IdCount.Width = 41
        '
        'IdName
        '
        Me.IdName.Text = "Name"
        Me.IdName.Width = 82
        '
        'Request
        '
        Me.Request.Text = "Request"
        Me.Request.Width = 74
        '
        'IdInfo
        '
        Me.IdInfo.Text = "Database Name/Info"
        Me.IdInfo.Width = 133
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(800, 521)
        Me.Controls.Add(Me.PanelDroite)
        Me.Controls.Add(Me.Splitter3)
        Me.Controls.Add(Me.D2kDatabaseSelector1)
        Me.Location = New System.Drawing.Point(190, 0)
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Diag Spy Decoder"
        Me.PanelDroite.ResumeLayout(False)
        Me.PanelAnalyse.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

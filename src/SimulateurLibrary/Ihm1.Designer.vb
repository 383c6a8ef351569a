Partial Class Ihm1
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBoxEcu As System.Windows.Forms.ListBox
    Friend WithEvents ButtonRemove As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxDevice As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonStart As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPageDatabase As System.Windows.Forms.TabPage
    Friend WithEvents TabPageRequests As System.Windows.Forms.TabPage
    Friend WithEvents TabPageData As System.Windows.Forms.TabPage
    Friend WithEvents TabPageSimulation As System.Windows.Forms.TabPage
    Friend WithEvents D2kDatabaseSelector1 As DDT2000dbMgr.d2kDatabaseSelector
    Friend WithEvents ListBoxRequests As System.Windows.Forms.ListBox
    Friend WithEvents ReqSpec_module1 As SimulateurLibrary.ReqSpec_module
    Friend WithEvents ListBoxData As System.Windows.Forms.ListBox
    Friend WithEvents DataModification1 As SimulateurLibrary.DataModification
    Friend WithEvents TextBox3 As SimulateurLibrary.LogTextBox
    Friend WithEvents SimulateurCom1 As SimulateurLibrary.SimulateurCom

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListBoxEcu = New System.Windows.Forms.ListBox
        Me.ButtonRemove = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboBoxDevice = New System.Windows.Forms.ComboBox
        Me.ButtonStart = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPageDatabase = New System.Windows.Forms.TabPage
        Me.TabPageRequests = New System.Windows.Forms.TabPage
        Me.TabPageData = New System.Windows.Forms.TabPage
        Me.TabPageSimulation = New System.Windows.Forms.TabPage
        Me.D2kDatabaseSelector1 = New DDT2000dbMgr.d2kDatabaseSelector
        Me.ListBoxRequests = New System.Windows.Forms.ListBox
        Me.ReqSpec_module1 = New SimulateurLibrary.ReqSpec_module
        Me.ListBoxData = New System.Windows.Forms.ListBox
        Me.DataModification1 = New SimulateurLibrary.DataModification
        Me.TextBox3 = New SimulateurLibrary.LogTextBox
        Me.SimulateurCom1 = New SimulateurLibrary.SimulateurCom
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPageDatabase.SuspendLayout()
        Me.TabPageRequests.SuspendLayout()
        Me.TabPageData.SuspendLayout()
        Me.TabPageSimulation.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.ListBoxEcu)
        Me.Panel1.Controls.Add(Me.ButtonRemove)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.ComboBoxDevice)
        Me.Panel1.Controls.Add(Me.ButtonStart)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(184, 576)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 16)
        Me.Label1.Text = "ECUs of the project :"
        '
        'ListBoxEcu
        '
        Me.ListBoxEcu.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBoxEcu.Location = New System.Drawing.Point(8, 24)
        Me.ListBoxEcu.Name = "ListBoxEcu"
        Me.ListBoxEcu.Size = New System.Drawing.Size(168, 394)
        Me.ListBoxEcu.TabIndex = 0
        '
        'ButtonRemove
        '
        Me.ButtonRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonRemove.Location = New System.Drawing.Point(8, 424)
        Me.ButtonRemove.Name = "ButtonRemove"
        Me.ButtonRemove.Size = New System.Drawing.Size(168, 24)
        Me.ButtonRemove.TabIndex = 1
        Me.ButtonRemove.Text = "Remove ECU"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(8, 464)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 16)
        Me.Label2.Text = "Interface :"
        '
        'ComboBoxDevice
        '
        Me.ComboBoxDevice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxDevice.Location = New System.Drawing.Point(8, 480)
        Me.ComboBoxDevice.Name = "ComboBoxDevice"
        Me.ComboBoxDevice.Size = New System.Drawing.Size(168, 21)
        Me.ComboBoxDevice.TabIndex = 2
        '
        'ButtonStart
        '
        Me.ButtonStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonStart.Location = New System.Drawing.Point(8, 512)
        Me.ButtonStart.Name = "ButtonStart"
        Me.ButtonStart.Size = New System.Drawing.Size(168, 32)
        Me.ButtonStart.TabIndex = 3
        Me.ButtonStart.Text = "Start Simulation"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPageDatabase)
        Me.TabControl1.Controls.Add(Me.TabPageRequests)
        Me.TabControl1.Controls.Add(Me.TabPageData)
        Me.TabControl1.Controls.Add(Me.TabPageSimulation)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.TabIndex = 4
        '
        'TabPageDatabase
        '
        Me.TabPageDatabase.Controls.Add(Me.D2kDatabaseSelector1)
        Me.TabPageDatabase.Name = "TabPageDatabase"
        Me.TabPageDatabase.Text = "ECU database"
        '
        'D2kDatabaseSelector1
        '
        Me.D2kDatabaseSelector1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.D2kDatabaseSelector1.Name = "D2kDatabaseSelector1"
        '
        'TabPageRequests
        '
        Me.TabPageRequests.Controls.Add(Me.ReqSpec_module1)
        Me.TabPageRequests.Controls.Add(Me.ListBoxRequests)
        Me.TabPageRequests.Name = "TabPageRequests"
        Me.TabPageRequests.Text = "Requests"
        '
        'ListBoxRequests
        '
        Me.ListBoxRequests.Dock = System.Windows.Forms.DockStyle.Left
        Me.ListBoxRequests.Name = "ListBoxRequests"
        Me.ListBoxRequests.Size = New System.Drawing.Size(168, 550)
        Me.ListBoxRequests.TabIndex = 0
        '
        'ReqSpec_module1
        '
        Me.ReqSpec_module1.Location = New System.Drawing.Point(176, 8)
        Me.ReqSpec_module1.Enabled = False
        Me.ReqSpec_module1.Name = "ReqSpec_module1"
        '
        'TabPageData
        '
        Me.TabPageData.Controls.Add(Me.DataModification1)
        Me.TabPageData.Controls.Add(Me.ListBoxData)
        Me.TabPageData.Name = "TabPageData"
        Me.TabPageData.Text = "Data"
        '
        'ListBoxData
        '
        Me.ListBoxData.Dock = System.Windows.Forms.DockStyle.Left
        Me.ListBoxData.Name = "ListBoxData"
        Me.ListBoxData.Size = New System.Drawing.Size(168, 550)
        Me.ListBoxData.Sorted = True
        Me.ListBoxData.TabIndex = 0
        '
        'DataModification1
        '
        Me.DataModification1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataModification1.Name = "DataModification1"
        Me.DataModification1.Visible = False
        '
        'TabPageSimulation
        '
        Me.TabPageSimulation.Controls.Add(Me.SimulateurCom1)
        Me.TabPageSimulation.Controls.Add(Me.TextBox3)
        Me.TabPageSimulation.Name = "TabPageSimulation"
        Me.TabPageSimulation.Text = "Simulation"
        '
        'TextBox3
        '
        Me.TextBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBox3.Multiline = True
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox3.Size = New System.Drawing.Size(640, 148)
        Me.TextBox3.TabIndex = 0
        '
        'SimulateurCom1
        '
        Me.SimulateurCom1.Location = New System.Drawing.Point(0, 152)
        Me.SimulateurCom1.Name = "SimulateurCom1"
        '
        'Ihm1
        '
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "Ihm1"
        Me.Padding = New System.Windows.Forms.Padding(0, 40, 0, 0)
        Me.Size = New System.Drawing.Size(832, 576)
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageDatabase.ResumeLayout(False)
        Me.TabPageRequests.ResumeLayout(False)
        Me.TabPageData.ResumeLayout(False)
        Me.TabPageSimulation.ResumeLayout(False)
        Me.TabPageSimulation.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class

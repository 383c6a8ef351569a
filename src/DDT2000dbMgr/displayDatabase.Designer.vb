Partial Public Class displayDatabase
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Windows Control Designer : required variables
    Private components As System.ComponentModel.IContainer

#Region " Windows Control Designer "

    Friend WithEvents Title As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btPrj As System.Windows.Forms.Button
    Friend WithEvents lbPrj As System.Windows.Forms.Label
    Friend WithEvents TVecu As System.Windows.Forms.TreeView
    Friend WithEvents ToolTipTv As System.Windows.Forms.ToolTip
    Friend WithEvents EcuIcon As System.Windows.Forms.ImageList

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(displayDatabase))
        Me.Title = New System.Windows.Forms.GroupBox()
        Me.TVecu = New System.Windows.Forms.TreeView()
        Me.EcuIcon = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbPrj = New System.Windows.Forms.Label()
        Me.btPrj = New System.Windows.Forms.Button()
        Me.ToolTipTv = New System.Windows.Forms.ToolTip(Me.components)
        Me.Title.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Title
        '
        Me.Title.Controls.Add(Me.TVecu)
        Me.Title.Controls.Add(Me.Panel1)
        Me.Title.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Title.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Title.Location = New System.Drawing.Point(0, 0)
        Me.Title.Name = "Title"
        Me.Title.Size = New System.Drawing.Size(400, 416)
        Me.Title.TabIndex = 0
        Me.Title.TabStop = False
        Me.Title.Text = "All Ecus"
        '
        'TVecu
        '
        Me.TVecu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TVecu.HideSelection = False
        Me.TVecu.ImageList = Me.EcuIcon
        Me.TVecu.Indent = 19
        Me.TVecu.Location = New System.Drawing.Point(3, 32)
        Me.TVecu.Name = "TVecu"
        Me.TVecu.Size = New System.Drawing.Size(394, 381)
        Me.TVecu.Sorted = True
        Me.TVecu.TabIndex = 1
        '
        'EcuIcon
        '
        Me.EcuIcon.ImageSize = New System.Drawing.Size(16, 16)
        Me.EcuIcon.ImageStream = CType(resources.GetObject("EcuIcon.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.EcuIcon.TransparentColor = System.Drawing.Color.Transparent
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lbPrj)
        Me.Panel1.Controls.Add(Me.btPrj)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(3, 16)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(394, 16)
        Me.Panel1.TabIndex = 0
        '
        'lbPrj
        '
        Me.lbPrj.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lbPrj.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbPrj.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbPrj.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPrj.Location = New System.Drawing.Point(0, 0)
        Me.lbPrj.Name = "lbPrj"
        Me.lbPrj.Size = New System.Drawing.Size(370, 16)
        Me.lbPrj.TabIndex = 1
        Me.lbPrj.Text = "All projects"
        '
        'btPrj
        '
        Me.btPrj.Dock = System.Windows.Forms.DockStyle.Right
        Me.btPrj.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btPrj.Location = New System.Drawing.Point(370, 0)
        Me.btPrj.Name = "btPrj"
        Me.btPrj.Size = New System.Drawing.Size(24, 16)
        Me.btPrj.TabIndex = 0
        Me.btPrj.Text = "V"
        '
        'displayDatabase
        '
        Me.Controls.Add(Me.Title)
        Me.Name = "displayDatabase"
        Me.Size = New System.Drawing.Size(400, 416)
        Me.Title.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class

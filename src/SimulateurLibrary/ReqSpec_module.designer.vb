Partial Class ReqSpec_module
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Lbl_Request As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ShowReplyButton As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ShowReply1 As ShowReply
    Friend WithEvents RadioButtonNoAnswer As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonListAnswer As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonNegAnswer As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPosAnswer As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DtC_Control1 As SimulateurLibrary.DTC_Control

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ReqSpec_module))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Button4 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Lbl_Request = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.RadioButtonNoAnswer = New System.Windows.Forms.RadioButton
        Me.ShowReplyButton = New System.Windows.Forms.Button
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.RadioButtonListAnswer = New System.Windows.Forms.RadioButton
        Me.RadioButtonNegAnswer = New System.Windows.Forms.RadioButton
        Me.RadioButtonPosAnswer = New System.Windows.Forms.RadioButton
        Me.ShowReply1 = New SimulateurLibrary.ShowReply
        Me.Label2 = New System.Windows.Forms.Label
        Me.DtC_Control1 = New SimulateurLibrary.DTC_Control
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Blue
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(456, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Specifc Request :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.Panel1.Controls.Add(Me.Button4)
        Me.Panel1.Controls.Add(Me.TextBox1)
        Me.Panel1.Controls.Add(Me.Label18)
        Me.Panel1.Controls.Add(Me.Lbl_Request)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(456, 160)
        Me.Panel1.TabIndex = 1
        '
        'Button4
        '
        Me.Button4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button4.BackColor = System.Drawing.Color.DarkGray
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Button4.Location = New System.Drawing.Point(8, 128)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(232, 24)
        Me.Button4.TabIndex = 36
        Me.Button4.Text = "Add this Answer to list"
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox1.Location = New System.Drawing.Point(8, 80)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(232, 48)
        Me.TextBox1.TabIndex = 34
        Me.TextBox1.Text = vbCrLf & vbCrLf
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.SystemColors.HotTrack
        Me.Label18.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.Window
        Me.Label18.Location = New System.Drawing.Point(8, 64)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(122, 21)
        Me.Label18.TabIndex = 35
        Me.Label18.Text = "Byte for Fix Answer"
        '
        'Lbl_Request
        '
        Me.Lbl_Request.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lbl_Request.BackColor = System.Drawing.Color.White
        Me.Lbl_Request.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_Request.Location = New System.Drawing.Point(104, 24)
        Me.Lbl_Request.Name = "Lbl_Request"
        Me.Lbl_Request.Size = New System.Drawing.Size(344, 32)
        Me.Lbl_Request.TabIndex = 32
        Me.Lbl_Request.Text = "---"
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Location = New System.Drawing.Point(8, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(432, 32)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Request :"
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.RadioButtonNoAnswer)
        Me.Panel3.Controls.Add(Me.ShowReplyButton)
        Me.Panel3.Controls.Add(Me.ComboBox1)
        Me.Panel3.Controls.Add(Me.RadioButtonListAnswer)
        Me.Panel3.Controls.Add(Me.RadioButtonNegAnswer)
        Me.Panel3.Controls.Add(Me.RadioButtonPosAnswer)
        Me.Panel3.Location = New System.Drawing.Point(248, 64)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(200, 89)
        Me.Panel3.TabIndex = 33
        '
        'RadioButtonNoAnswer
        '
        Me.RadioButtonNoAnswer.BackColor = System.Drawing.Color.Cornsilk
        Me.RadioButtonNoAnswer.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.RadioButtonNoAnswer.Location = New System.Drawing.Point(8, 40)
        Me.RadioButtonNoAnswer.Name = "RadioButtonNoAnswer"
        Me.RadioButtonNoAnswer.Size = New System.Drawing.Size(184, 18)
        Me.RadioButtonNoAnswer.TabIndex = 32
        Me.RadioButtonNoAnswer.Text = "No Answer"
        '
        'ShowReplyButton
        '
        Me.ShowReplyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShowReplyButton.BackColor = System.Drawing.Color.DarkGray
        Me.ShowReplyButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ShowReplyButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShowReplyButton.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ShowReplyButton.Location = New System.Drawing.Point(80, 59)
        Me.ShowReplyButton.Name = "ShowReplyButton"
        Me.ShowReplyButton.Size = New System.Drawing.Size(112, 24)
        Me.ShowReplyButton.TabIndex = 28
        Me.ShowReplyButton.Text = "Show List Answer"
        '
        'ComboBox1
        '
        Me.ComboBox1.Items.AddRange(New Object() {"11", "12", "21", "22", "23", "33", "35", "80", "87", "78"})
        Me.ComboBox1.Location = New System.Drawing.Point(136, 20)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(56, 21)
        Me.ComboBox1.TabIndex = 31
        Me.ComboBox1.Text = "11"
        '
        'RadioButtonListAnswer
        '
        Me.RadioButtonListAnswer.BackColor = System.Drawing.Color.Cornsilk
        Me.RadioButtonListAnswer.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.RadioButtonListAnswer.Location = New System.Drawing.Point(8, 59)
        Me.RadioButtonListAnswer.Name = "RadioButtonListAnswer"
        Me.RadioButtonListAnswer.Size = New System.Drawing.Size(184, 24)
        Me.RadioButtonListAnswer.TabIndex = 2
        Me.RadioButtonListAnswer.Text = "List Answer"
        '
        'RadioButtonNegAnswer
        '
        Me.RadioButtonNegAnswer.BackColor = System.Drawing.Color.Cornsilk
        Me.RadioButtonNegAnswer.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.RadioButtonNegAnswer.Location = New System.Drawing.Point(8, 20)
        Me.RadioButtonNegAnswer.Name = "RadioButtonNegAnswer"
        Me.RadioButtonNegAnswer.Size = New System.Drawing.Size(184, 19)
        Me.RadioButtonNegAnswer.TabIndex = 1
        Me.RadioButtonNegAnswer.Text = "Negative Answer"
        '
        'RadioButtonPosAnswer
        '
        Me.RadioButtonPosAnswer.BackColor = System.Drawing.Color.Cornsilk
        Me.RadioButtonPosAnswer.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.RadioButtonPosAnswer.Location = New System.Drawing.Point(8, 0)
        Me.RadioButtonPosAnswer.Name = "RadioButtonPosAnswer"
        Me.RadioButtonPosAnswer.Size = New System.Drawing.Size(184, 19)
        Me.RadioButtonPosAnswer.TabIndex = 0
        Me.RadioButtonPosAnswer.Text = "Positive Answer"
        '
        'ShowReply1
        '
        Me.ShowReply1.Location = New System.Drawing.Point(256, 392)
        Me.ShowReply1.Name = "ShowReply1"
        Me.ShowReply1.Size = New System.Drawing.Size(184, 16)
        Me.ShowReply1.TabIndex = 2
        Me.ShowReply1.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(88, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(0, 160)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(456, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Select DTC   :"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label2.Visible = False
        '
        'DtC_Control1
        '
        Me.DtC_Control1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DtC_Control1.Location = New System.Drawing.Point(0, 176)
        Me.DtC_Control1.Name = "DtC_Control1"
        Me.DtC_Control1.Size = New System.Drawing.Size(456, 248)
        Me.DtC_Control1.TabIndex = 4
        '
        'ReqSpec_module
        '
        Me.Controls.Add(Me.ShowReply1)
        Me.Controls.Add(Me.DtC_Control1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ReqSpec_module"
        Me.Size = New System.Drawing.Size(456, 424)
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

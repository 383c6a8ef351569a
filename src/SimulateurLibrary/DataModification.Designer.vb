Partial Class DataModification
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.NUMERICLISTGROUP = New System.Windows.Forms.GroupBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Heval = New System.Windows.Forms.RadioButton
        Me.Dec_Val = New System.Windows.Forms.RadioButton
        Me.Numeric_DecVal = New System.Windows.Forms.NumericUpDown
        Me.HexBox2 = New HexBox.hexBox
        Me.ListView5 = New System.Windows.Forms.ListView
        Me.ColumnHeader15 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader16 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader17 = New System.Windows.Forms.ColumnHeader
        Me.Lbl_listval = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.BCDHEXAGROUP = New System.Windows.Forms.GroupBox
        Me.AsciicodeChar = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Ascii_box = New System.Windows.Forms.TextBox
        Me.Lbl_Byte = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.NUMERICGROUP = New System.Windows.Forms.GroupBox
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown
        Me.HexBox1 = New HexBox.hexBox
        Me.Lbl_Unit = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.NUMERICLISTGROUP.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.Numeric_DecVal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BCDHEXAGROUP.SuspendLayout()
        Me.NUMERICGROUP.SuspendLayout()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NUMERICLISTGROUP
        '
        Me.NUMERICLISTGROUP.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.NUMERICLISTGROUP.Controls.Add(Me.GroupBox4)
        Me.NUMERICLISTGROUP.Controls.Add(Me.ListView5)
        Me.NUMERICLISTGROUP.Controls.Add(Me.Lbl_listval)
        Me.NUMERICLISTGROUP.Controls.Add(Me.Label6)
        Me.NUMERICLISTGROUP.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.NUMERICLISTGROUP.Location = New System.Drawing.Point(0, 0)
        Me.NUMERICLISTGROUP.Name = "NUMERICLISTGROUP"
        Me.NUMERICLISTGROUP.Size = New System.Drawing.Size(624, 236)
        Me.NUMERICLISTGROUP.TabIndex = 33
        Me.NUMERICLISTGROUP.TabStop = False
        Me.NUMERICLISTGROUP.Text = "Numeric List"
        Me.NUMERICLISTGROUP.Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.Heval)
        Me.GroupBox4.Controls.Add(Me.Dec_Val)
        Me.GroupBox4.Controls.Add(Me.Numeric_DecVal)
        Me.GroupBox4.Controls.Add(Me.HexBox2)
        Me.GroupBox4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox4.Location = New System.Drawing.Point(488, 24)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(128, 120)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Other Value :"
        '
        'Heval
        '
        Me.Heval.Location = New System.Drawing.Point(16, 48)
        Me.Heval.Name = "Heval"
        Me.Heval.Size = New System.Drawing.Size(104, 16)
        Me.Heval.TabIndex = 2
        Me.Heval.Text = "Hexa Value :"
        '
        'Dec_Val
        '
        Me.Dec_Val.Checked = True
        Me.Dec_Val.Location = New System.Drawing.Point(16, 24)
        Me.Dec_Val.Name = "Dec_Val"
        Me.Dec_Val.Size = New System.Drawing.Size(104, 16)
        Me.Dec_Val.TabIndex = 1
        Me.Dec_Val.TabStop = True
        Me.Dec_Val.Text = "Decimal Value :"
        '
        'Numeric_DecVal
        '
        Me.Numeric_DecVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Numeric_DecVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Numeric_DecVal.Location = New System.Drawing.Point(8, 72)
        Me.Numeric_DecVal.Maximum = New Decimal(New Integer() {256000, 0, 0, 0})
        Me.Numeric_DecVal.Name = "Numeric_DecVal"
        Me.Numeric_DecVal.Size = New System.Drawing.Size(112, 29)
        Me.Numeric_DecVal.TabIndex = 3
        '
        'HexBox2
        '
        Me.HexBox2.BackColor = System.Drawing.Color.White
        Me.HexBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HexBox2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.HexBox2.Location = New System.Drawing.Point(8, 80)
        Me.HexBox2.Name = "HexBox2"
        Me.HexBox2.Signed = False
        Me.HexBox2.Size = New System.Drawing.Size(112, 20)
        Me.HexBox2.TabIndex = 0
        Me.HexBox2.Text = "0"
        Me.HexBox2.Value = New Decimal(New Integer() {0, 0, 0, 0})
        Me.HexBox2.Visible = False
        '
        'ListView5
        '
        Me.ListView5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListView5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListView5.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader15, Me.ColumnHeader16, Me.ColumnHeader17})
        Me.ListView5.FullRowSelect = True
        Me.ListView5.GridLines = True
        Me.ListView5.HideSelection = False
        Me.ListView5.Location = New System.Drawing.Point(8, 24)
        Me.ListView5.MultiSelect = False
        Me.ListView5.Name = "ListView5"
        Me.ListView5.Size = New System.Drawing.Size(456, 204)
        Me.ListView5.TabIndex = 2
        Me.ListView5.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = "Descirption :"
        Me.ColumnHeader15.Width = 227
        '
        'ColumnHeader16
        '
        Me.ColumnHeader16.Text = "Decimal Value"
        Me.ColumnHeader16.Width = 100
        '
        'ColumnHeader17
        '
        Me.ColumnHeader17.Text = "Hexadecimal Value"
        '
        'Lbl_listval
        '
        Me.Lbl_listval.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lbl_listval.BackColor = System.Drawing.Color.White
        Me.Lbl_listval.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_listval.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Lbl_listval.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Lbl_listval.Location = New System.Drawing.Point(528, 88)
        Me.Lbl_listval.Name = "Lbl_listval"
        Me.Lbl_listval.Size = New System.Drawing.Size(80, 16)
        Me.Lbl_listval.TabIndex = 1
        Me.Lbl_listval.Text = "---"
        Me.Lbl_listval.Visible = False
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label6.Location = New System.Drawing.Point(528, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Actual Value :"
        Me.Label6.Visible = False
        '
        'BCDHEXAGROUP
        '
        Me.BCDHEXAGROUP.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.BCDHEXAGROUP.Controls.Add(Me.AsciicodeChar)
        Me.BCDHEXAGROUP.Controls.Add(Me.Label17)
        Me.BCDHEXAGROUP.Controls.Add(Me.Ascii_box)
        Me.BCDHEXAGROUP.Controls.Add(Me.Lbl_Byte)
        Me.BCDHEXAGROUP.Controls.Add(Me.Label10)
        Me.BCDHEXAGROUP.Controls.Add(Me.CheckBox2)
        Me.BCDHEXAGROUP.Controls.Add(Me.CheckBox1)
        Me.BCDHEXAGROUP.Controls.Add(Me.Label12)
        Me.BCDHEXAGROUP.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BCDHEXAGROUP.Location = New System.Drawing.Point(48, 416)
        Me.BCDHEXAGROUP.Name = "BCDHEXAGROUP"
        Me.BCDHEXAGROUP.Size = New System.Drawing.Size(424, 136)
        Me.BCDHEXAGROUP.TabIndex = 35
        Me.BCDHEXAGROUP.TabStop = False
        Me.BCDHEXAGROUP.Text = "BCD / HEXA"
        '
        'AsciicodeChar
        '
        Me.AsciicodeChar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AsciicodeChar.Location = New System.Drawing.Point(152, 88)
        Me.AsciicodeChar.Name = "AsciicodeChar"
        Me.AsciicodeChar.Size = New System.Drawing.Size(248, 20)
        Me.AsciicodeChar.TabIndex = 12
        Me.AsciicodeChar.Tag = "false"
        Me.AsciicodeChar.Text = ""
        '
        'Label17
        '
        Me.Label17.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label17.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label17.Location = New System.Drawing.Point(16, 80)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(392, 40)
        Me.Label17.TabIndex = 13
        Me.Label17.Text = "Enter Value by Ascii Code :"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Ascii_box
        '
        Me.Ascii_box.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ascii_box.Location = New System.Drawing.Point(104, 48)
        Me.Ascii_box.Name = "Ascii_box"
        Me.Ascii_box.Size = New System.Drawing.Size(296, 20)
        Me.Ascii_box.TabIndex = 5
        Me.Ascii_box.Text = ""
        '
        'Lbl_Byte
        '
        Me.Lbl_Byte.AutoSize = True
        Me.Lbl_Byte.BackColor = System.Drawing.Color.White
        Me.Lbl_Byte.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lbl_Byte.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.7!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Byte.Location = New System.Drawing.Point(96, 16)
        Me.Lbl_Byte.Name = "Lbl_Byte"
        Me.Lbl_Byte.Size = New System.Drawing.Size(20, 20)
        Me.Lbl_Byte.TabIndex = 4
        Me.Lbl_Byte.Text = "00"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(16, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(96, 20)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "Number Byte :"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBox2
        '
        Me.CheckBox2.Enabled = False
        Me.CheckBox2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.CheckBox2.Location = New System.Drawing.Point(232, 16)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(120, 16)
        Me.CheckBox2.TabIndex = 2
        Me.CheckBox2.Text = "BCD / Hexa Value"
        '
        'CheckBox1
        '
        Me.CheckBox1.Enabled = False
        Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.CheckBox1.Location = New System.Drawing.Point(128, 16)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(88, 16)
        Me.CheckBox1.TabIndex = 1
        Me.CheckBox1.Text = "Ascii Value"
        '
        'Label12
        '
        Me.Label12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label12.Location = New System.Drawing.Point(16, 40)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(392, 40)
        Me.Label12.TabIndex = 11
        Me.Label12.Text = "Enter Value :"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NUMERICGROUP
        '
        Me.NUMERICGROUP.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.NUMERICGROUP.Controls.Add(Me.NumericUpDown2)
        Me.NUMERICGROUP.Controls.Add(Me.HexBox1)
        Me.NUMERICGROUP.Controls.Add(Me.Lbl_Unit)
        Me.NUMERICGROUP.Controls.Add(Me.Label9)
        Me.NUMERICGROUP.Controls.Add(Me.NumericUpDown1)
        Me.NUMERICGROUP.Controls.Add(Me.Label11)
        Me.NUMERICGROUP.Controls.Add(Me.Label7)
        Me.NUMERICGROUP.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.NUMERICGROUP.Location = New System.Drawing.Point(104, 256)
        Me.NUMERICGROUP.Name = "NUMERICGROUP"
        Me.NUMERICGROUP.Size = New System.Drawing.Size(328, 144)
        Me.NUMERICGROUP.TabIndex = 36
        Me.NUMERICGROUP.TabStop = False
        Me.NUMERICGROUP.Text = "Numeric"
        Me.NUMERICGROUP.Visible = False
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NumericUpDown2.DecimalPlaces = 3
        Me.NumericUpDown2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown2.Location = New System.Drawing.Point(136, 104)
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {16000000, 0, 0, 0})
        Me.NumericUpDown2.Minimum = New Decimal(New Integer() {16000000, 0, 0, -2147483648})
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(168, 26)
        Me.NumericUpDown2.TabIndex = 11
        Me.NumericUpDown2.ThousandsSeparator = True
        '
        'HexBox1
        '
        Me.HexBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HexBox1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.HexBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HexBox1.Location = New System.Drawing.Point(136, 72)
        Me.HexBox1.Name = "HexBox1"
        Me.HexBox1.Signed = False
        Me.HexBox1.Size = New System.Drawing.Size(168, 26)
        Me.HexBox1.TabIndex = 10
        Me.HexBox1.Text = "0"
        Me.HexBox1.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Lbl_Unit
        '
        Me.Lbl_Unit.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Lbl_Unit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lbl_Unit.Font = New System.Drawing.Font("Verdana", 9.25!)
        Me.Lbl_Unit.ForeColor = System.Drawing.Color.White
        Me.Lbl_Unit.Location = New System.Drawing.Point(16, 104)
        Me.Lbl_Unit.Name = "Lbl_Unit"
        Me.Lbl_Unit.Size = New System.Drawing.Size(184, 26)
        Me.Lbl_Unit.TabIndex = 9
        Me.Lbl_Unit.Text = "Unit :"
        Me.Lbl_Unit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Font = New System.Drawing.Font("Verdana", 9.25!)
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(16, 72)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(184, 24)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Hexadimal Value :"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.NumericUpDown1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumericUpDown1.Location = New System.Drawing.Point(136, 40)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(168, 26)
        Me.NumericUpDown1.TabIndex = 6
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Info
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label11.Location = New System.Drawing.Point(16, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(240, 16)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "Value is defined by : AX + B/C"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(99, Byte), Integer), CType(CType(141, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Font = New System.Drawing.Font("Verdana", 9.25!)
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(16, 40)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(184, 26)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "  Decimal Value : "
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DataModification
        '
        Me.Controls.Add(Me.NUMERICGROUP)
        Me.Controls.Add(Me.NUMERICLISTGROUP)
        Me.Controls.Add(Me.BCDHEXAGROUP)
        Me.Name = "DataModification"
        Me.Size = New System.Drawing.Size(680, 584)
        Me.NUMERICLISTGROUP.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.Numeric_DecVal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BCDHEXAGROUP.ResumeLayout(False)
        Me.NUMERICGROUP.ResumeLayout(False)
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Heval As System.Windows.Forms.RadioButton
    Friend WithEvents Dec_Val As System.Windows.Forms.RadioButton
    Friend WithEvents Numeric_DecVal As System.Windows.Forms.NumericUpDown
    Friend WithEvents HexBox2 As HexBox.hexBox
    Friend WithEvents ListView5 As System.Windows.Forms.ListView
    Friend WithEvents Lbl_listval As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader16 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader17 As System.Windows.Forms.ColumnHeader
    Friend WithEvents AsciicodeChar As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Ascii_box As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_Byte As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents HexBox1 As HexBox.hexBox
    Friend WithEvents Lbl_Unit As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents NUMERICLISTGROUP As System.Windows.Forms.GroupBox
    Friend WithEvents BCDHEXAGROUP As System.Windows.Forms.GroupBox
    Friend WithEvents NUMERICGROUP As System.Windows.Forms.GroupBox

End Class

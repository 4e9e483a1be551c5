<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Control1_Nivo
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.Button26 = New System.Windows.Forms.Button()
        Me.Button25 = New System.Windows.Forms.Button()
        Me.Button69 = New System.Windows.Forms.Button()
        Me.Button27 = New System.Windows.Forms.Button()
        Me.Button28 = New System.Windows.Forms.Button()
        Me.Button29 = New System.Windows.Forms.Button()
        Me.Button30 = New System.Windows.Forms.Button()
        Me.Button31 = New System.Windows.Forms.Button()
        Me.Button32 = New System.Windows.Forms.Button()
        Me.Button33 = New System.Windows.Forms.Button()
        Me.Button34 = New System.Windows.Forms.Button()
        Me.Button35 = New System.Windows.Forms.Button()
        Me.Button36 = New System.Windows.Forms.Button()
        Me.Button37 = New System.Windows.Forms.Button()
        Me.Button38 = New System.Windows.Forms.Button()
        Me.Button39 = New System.Windows.Forms.Button()
        Me.Button40 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(3, 3)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(294, 140)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Br."
        Me.ColumnHeader1.Width = 40
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Naziv"
        Me.ColumnHeader2.Width = 160
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Visina"
        Me.ColumnHeader3.Width = 70
        '
        'Button1
        '
        Me.Button1.Image = Global.SolvoZa.My.Resources.Resources.novinivo
        Me.Button1.Location = New System.Drawing.Point(3, 146)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(46, 38)
        Me.Button1.TabIndex = 1
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Image = Global.SolvoZa.My.Resources.Resources.izmjeninivo
        Me.Button2.Location = New System.Drawing.Point(52, 146)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(46, 38)
        Me.Button2.TabIndex = 2
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Image = Global.SolvoZa.My.Resources.Resources.up
        Me.Button3.Location = New System.Drawing.Point(101, 146)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(46, 38)
        Me.Button3.TabIndex = 3
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Image = Global.SolvoZa.My.Resources.Resources.down
        Me.Button4.Location = New System.Drawing.Point(150, 146)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(46, 38)
        Me.Button4.TabIndex = 4
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Image = Global.SolvoZa.My.Resources.Resources.obrisinivo
        Me.Button5.Location = New System.Drawing.Point(199, 146)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(46, 38)
        Me.Button5.TabIndex = 5
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Image = Global.SolvoZa.My.Resources.Resources.refresh
        Me.Button6.Location = New System.Drawing.Point(248, 146)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(46, 38)
        Me.Button6.TabIndex = 6
        Me.Button6.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(6, 190)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 7
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "SAN"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(80, 190)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 8
        Me.RadioButton2.Text = "TEH"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(154, 190)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.TabIndex = 9
        Me.RadioButton3.Text = "HID"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(6, 214)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.TabIndex = 10
        Me.CheckBox1.Text = "Kut mreže [°]"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(150, 212)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown1.TabIndex = 11
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(6, 238)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.TabIndex = 12
        Me.CheckBox2.Text = "Duljina (L=...m)"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(150, 238)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.TabIndex = 13
        Me.CheckBox3.Text = "Profil"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(6, 262)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.TabIndex = 14
        Me.CheckBox5.Text = "CheckBox5"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(150, 262)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.TabIndex = 15
        Me.CheckBox6.Text = "CheckBox6"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Location = New System.Drawing.Point(6, 286)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.TabIndex = 16
        Me.CheckBox7.Text = "Z = 0"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button7)
        Me.GroupBox2.Controls.Add(Me.Button8)
        Me.GroupBox2.Controls.Add(Me.Button9)
        Me.GroupBox2.Controls.Add(Me.Button10)
        Me.GroupBox2.Controls.Add(Me.Button11)
        Me.GroupBox2.Controls.Add(Me.Button12)
        Me.GroupBox2.Controls.Add(Me.Button13)
        Me.GroupBox2.Controls.Add(Me.Button14)
        Me.GroupBox2.Controls.Add(Me.Button15)
        Me.GroupBox2.Controls.Add(Me.Button16)
        Me.GroupBox2.Controls.Add(Me.Button17)
        Me.GroupBox2.Controls.Add(Me.Button18)
        Me.GroupBox2.Controls.Add(Me.Button19)
        Me.GroupBox2.Controls.Add(Me.Button20)
        Me.GroupBox2.Controls.Add(Me.Button21)
        Me.GroupBox2.Controls.Add(Me.Button22)
        Me.GroupBox2.Controls.Add(Me.Button23)
        Me.GroupBox2.Controls.Add(Me.Button24)
        Me.GroupBox2.Controls.Add(Me.Button26)
        Me.GroupBox2.Controls.Add(Me.Button25)
        Me.GroupBox2.Controls.Add(Me.Button69)
        Me.GroupBox2.Controls.Add(Me.Button27)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 310)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(294, 184)
        Me.GroupBox2.TabIndex = 52
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Crtanje"
        '
        'Button7
        '
        Me.Button7.Image = Global.SolvoZa.My.Resources.Resources.hladna_voda
        Me.Button7.Location = New System.Drawing.Point(6, 18)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(46, 38)
        Me.Button7.TabIndex = 17
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Image = Global.SolvoZa.My.Resources.Resources.topla_voda
        Me.Button8.Location = New System.Drawing.Point(53, 18)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(46, 38)
        Me.Button8.TabIndex = 18
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Image = Global.SolvoZa.My.Resources.Resources.cirkulacija
        Me.Button9.Location = New System.Drawing.Point(100, 18)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(46, 38)
        Me.Button9.TabIndex = 19
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Image = Global.SolvoZa.My.Resources.Resources.hladna_topla
        Me.Button10.Location = New System.Drawing.Point(147, 18)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(46, 38)
        Me.Button10.TabIndex = 20
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Image = Global.SolvoZa.My.Resources.Resources.hladna_cir_topla
        Me.Button11.Location = New System.Drawing.Point(194, 18)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(46, 38)
        Me.Button11.TabIndex = 21
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(241, 18)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(46, 38)
        Me.Button12.TabIndex = 22
        Me.Button12.Text = "Simbol"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(6, 58)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(46, 38)
        Me.Button13.TabIndex = 23
        Me.Button13.Text = "1"
        Me.Button13.UseVisualStyleBackColor = True
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(53, 58)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(46, 38)
        Me.Button14.TabIndex = 24
        Me.Button14.Text = "2"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(100, 58)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(46, 38)
        Me.Button15.TabIndex = 25
        Me.Button15.Text = "3"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(147, 58)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(46, 38)
        Me.Button16.TabIndex = 26
        Me.Button16.Text = "4"
        Me.Button16.UseVisualStyleBackColor = True
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(194, 58)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(46, 38)
        Me.Button17.TabIndex = 27
        Me.Button17.Text = "5"
        Me.Button17.UseVisualStyleBackColor = True
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(241, 58)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(46, 38)
        Me.Button18.TabIndex = 28
        Me.Button18.Text = "6"
        Me.Button18.UseVisualStyleBackColor = True
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(6, 98)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(46, 38)
        Me.Button19.TabIndex = 29
        Me.Button19.Text = "7"
        Me.Button19.UseVisualStyleBackColor = True
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(53, 98)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(46, 38)
        Me.Button20.TabIndex = 30
        Me.Button20.Text = "8"
        Me.Button20.UseVisualStyleBackColor = True
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(100, 98)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(46, 38)
        Me.Button21.TabIndex = 31
        Me.Button21.Text = "9"
        Me.Button21.UseVisualStyleBackColor = True
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(147, 98)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(46, 38)
        Me.Button22.TabIndex = 32
        Me.Button22.Text = "10"
        Me.Button22.UseVisualStyleBackColor = True
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(194, 98)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(46, 38)
        Me.Button23.TabIndex = 33
        Me.Button23.Text = "11"
        Me.Button23.UseVisualStyleBackColor = True
        '
        'Button24
        '
        Me.Button24.Location = New System.Drawing.Point(241, 98)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(46, 38)
        Me.Button24.TabIndex = 34
        Me.Button24.Text = "12"
        Me.Button24.UseVisualStyleBackColor = True
        '
        'Button26
        '
        Me.Button26.Location = New System.Drawing.Point(6, 138)
        Me.Button26.Name = "Button26"
        Me.Button26.Size = New System.Drawing.Size(46, 38)
        Me.Button26.TabIndex = 35
        Me.Button26.Text = "13"
        Me.Button26.UseVisualStyleBackColor = True
        '
        'Button25
        '
        Me.Button25.Location = New System.Drawing.Point(53, 138)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(46, 38)
        Me.Button25.TabIndex = 36
        Me.Button25.Text = "Opc. 1"
        Me.Button25.UseVisualStyleBackColor = True
        '
        'Button69
        '
        Me.Button69.Location = New System.Drawing.Point(100, 138)
        Me.Button69.Name = "Button69"
        Me.Button69.Size = New System.Drawing.Size(46, 38)
        Me.Button69.TabIndex = 37
        Me.Button69.Text = "Opc. 2"
        Me.Button69.UseVisualStyleBackColor = True
        '
        'Button27
        '
        Me.Button27.Image = Global.SolvoZa.My.Resources.Resources.flip_jig
        Me.Button27.Location = New System.Drawing.Point(147, 138)
        Me.Button27.Name = "Button27"
        Me.Button27.Size = New System.Drawing.Size(46, 38)
        Me.Button27.TabIndex = 38
        Me.Button27.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button28)
        Me.GroupBox3.Controls.Add(Me.Button29)
        Me.GroupBox3.Controls.Add(Me.Button30)
        Me.GroupBox3.Controls.Add(Me.Button31)
        Me.GroupBox3.Controls.Add(Me.Button32)
        Me.GroupBox3.Controls.Add(Me.Button33)
        Me.GroupBox3.Controls.Add(Me.Button34)
        Me.GroupBox3.Controls.Add(Me.Button35)
        Me.GroupBox3.Controls.Add(Me.Button36)
        Me.GroupBox3.Controls.Add(Me.Button37)
        Me.GroupBox3.Controls.Add(Me.Button38)
        Me.GroupBox3.Controls.Add(Me.Button39)
        Me.GroupBox3.Controls.Add(Me.Button40)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 498)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(294, 144)
        Me.GroupBox3.TabIndex = 53
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Alati"
        '
        'Button28
        '
        Me.Button28.Image = Global.SolvoZa.My.Resources.Resources.chamfer1
        Me.Button28.Location = New System.Drawing.Point(6, 18)
        Me.Button28.Name = "Button28"
        Me.Button28.Size = New System.Drawing.Size(46, 38)
        Me.Button28.TabIndex = 39
        Me.Button28.UseVisualStyleBackColor = True
        '
        'Button29
        '
        Me.Button29.Image = Global.SolvoZa.My.Resources.Resources.flip_cijev
        Me.Button29.Location = New System.Drawing.Point(53, 18)
        Me.Button29.Name = "Button29"
        Me.Button29.Size = New System.Drawing.Size(46, 38)
        Me.Button29.TabIndex = 40
        Me.Button29.UseVisualStyleBackColor = True
        '
        'Button30
        '
        Me.Button30.Image = Global.SolvoZa.My.Resources.Resources.tekst
        Me.Button30.Location = New System.Drawing.Point(100, 18)
        Me.Button30.Name = "Button30"
        Me.Button30.Size = New System.Drawing.Size(46, 38)
        Me.Button30.TabIndex = 41
        Me.Button30.UseVisualStyleBackColor = True
        '
        'Button31
        '
        Me.Button31.Image = Global.SolvoZa.My.Resources.Resources.micanje
        Me.Button31.Location = New System.Drawing.Point(147, 18)
        Me.Button31.Name = "Button31"
        Me.Button31.Size = New System.Drawing.Size(46, 38)
        Me.Button31.TabIndex = 42
        Me.Button31.UseVisualStyleBackColor = True
        '
        'Button32
        '
        Me.Button32.Image = Global.SolvoZa.My.Resources.Resources.shema
        Me.Button32.Location = New System.Drawing.Point(194, 18)
        Me.Button32.Name = "Button32"
        Me.Button32.Size = New System.Drawing.Size(46, 38)
        Me.Button32.TabIndex = 43
        Me.Button32.UseVisualStyleBackColor = True
        '
        'Button33
        '
        Me.Button33.Image = Global.SolvoZa.My.Resources.Resources.kopiraj_na_dr_slojeve
        Me.Button33.Location = New System.Drawing.Point(241, 18)
        Me.Button33.Name = "Button33"
        Me.Button33.Size = New System.Drawing.Size(46, 38)
        Me.Button33.TabIndex = 44
        Me.Button33.UseVisualStyleBackColor = True
        '
        'Button34
        '
        Me.Button34.Image = Global.SolvoZa.My.Resources.Resources.san1
        Me.Button34.Location = New System.Drawing.Point(6, 58)
        Me.Button34.Name = "Button34"
        Me.Button34.Size = New System.Drawing.Size(46, 38)
        Me.Button34.TabIndex = 45
        Me.Button34.UseVisualStyleBackColor = True
        '
        'Button35
        '
        Me.Button35.Image = Global.SolvoZa.My.Resources.Resources.visina_jiga
        Me.Button35.Location = New System.Drawing.Point(53, 58)
        Me.Button35.Name = "Button35"
        Me.Button35.Size = New System.Drawing.Size(46, 38)
        Me.Button35.TabIndex = 46
        Me.Button35.UseVisualStyleBackColor = True
        '
        'Button36
        '
        Me.Button36.Image = Global.SolvoZa.My.Resources.Resources.ver1
        Me.Button36.Location = New System.Drawing.Point(100, 58)
        Me.Button36.Name = "Button36"
        Me.Button36.Size = New System.Drawing.Size(46, 38)
        Me.Button36.TabIndex = 47
        Me.Button36.UseVisualStyleBackColor = True
        '
        'Button37
        '
        Me.Button37.Image = Global.SolvoZa.My.Resources.Resources.ver2
        Me.Button37.Location = New System.Drawing.Point(147, 58)
        Me.Button37.Name = "Button37"
        Me.Button37.Size = New System.Drawing.Size(46, 38)
        Me.Button37.TabIndex = 48
        Me.Button37.UseVisualStyleBackColor = True
        '
        'Button38
        '
        Me.Button38.Image = Global.SolvoZa.My.Resources.Resources.pv1
        Me.Button38.Location = New System.Drawing.Point(194, 58)
        Me.Button38.Name = "Button38"
        Me.Button38.Size = New System.Drawing.Size(46, 38)
        Me.Button38.TabIndex = 49
        Me.Button38.UseVisualStyleBackColor = True
        '
        'Button39
        '
        Me.Button39.Image = Global.SolvoZa.My.Resources.Resources.izvjestaj11
        Me.Button39.Location = New System.Drawing.Point(241, 58)
        Me.Button39.Name = "Button39"
        Me.Button39.Size = New System.Drawing.Size(46, 38)
        Me.Button39.TabIndex = 50
        Me.Button39.UseVisualStyleBackColor = True
        '
        'Button40
        '
        Me.Button40.Image = Global.SolvoZa.My.Resources.Resources.izvjestaj1
        Me.Button40.Location = New System.Drawing.Point(6, 98)
        Me.Button40.Name = "Button40"
        Me.Button40.Size = New System.Drawing.Size(46, 38)
        Me.Button40.TabIndex = 51
        Me.Button40.UseVisualStyleBackColor = True
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Location = New System.Drawing.Point(6, 650)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.TabIndex = 54
        Me.CheckBox8.Text = "Hv [m/s]"
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.DecimalPlaces = 2
        Me.NumericUpDown2.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown2.Location = New System.Drawing.Point(100, 648)
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown2.TabIndex = 55
        Me.NumericUpDown2.Value = New Decimal(New Integer() {100, 0, 0, 131072})
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Location = New System.Drawing.Point(6, 674)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.TabIndex = 56
        Me.CheckBox9.Text = "Tv [m/s]"
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'NumericUpDown3
        '
        Me.NumericUpDown3.DecimalPlaces = 2
        Me.NumericUpDown3.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown3.Location = New System.Drawing.Point(100, 672)
        Me.NumericUpDown3.Name = "NumericUpDown3"
        Me.NumericUpDown3.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown3.TabIndex = 57
        Me.NumericUpDown3.Value = New Decimal(New Integer() {100, 0, 0, 131072})
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Location = New System.Drawing.Point(6, 698)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.TabIndex = 58
        Me.CheckBox10.Text = "Cv [m/s]"
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'NumericUpDown4
        '
        Me.NumericUpDown4.DecimalPlaces = 2
        Me.NumericUpDown4.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NumericUpDown4.Location = New System.Drawing.Point(100, 696)
        Me.NumericUpDown4.Name = "NumericUpDown4"
        Me.NumericUpDown4.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown4.TabIndex = 59
        Me.NumericUpDown4.Value = New Decimal(New Integer() {100, 0, 0, 131072})
        '
        'CheckBox11
        '
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Location = New System.Drawing.Point(180, 650)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.TabIndex = 60
        Me.CheckBox11.Text = "Manji profil"
        Me.CheckBox11.UseVisualStyleBackColor = True
        '
        'Control1_Nivo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CheckBox11)
        Me.Controls.Add(Me.NumericUpDown4)
        Me.Controls.Add(Me.CheckBox10)
        Me.Controls.Add(Me.NumericUpDown3)
        Me.Controls.Add(Me.CheckBox9)
        Me.Controls.Add(Me.NumericUpDown2)
        Me.Controls.Add(Me.CheckBox8)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.CheckBox7)
        Me.Controls.Add(Me.CheckBox6)
        Me.Controls.Add(Me.CheckBox5)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.NumericUpDown1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.RadioButton3)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ListView1)
        Me.Name = "Control1_Nivo"
        Me.Size = New System.Drawing.Size(300, 726)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Button25 As System.Windows.Forms.Button
    Friend WithEvents Button69 As System.Windows.Forms.Button
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents Button28 As System.Windows.Forms.Button
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents Button30 As System.Windows.Forms.Button
    Friend WithEvents Button31 As System.Windows.Forms.Button
    Friend WithEvents Button32 As System.Windows.Forms.Button
    Friend WithEvents Button33 As System.Windows.Forms.Button
    Friend WithEvents Button34 As System.Windows.Forms.Button
    Friend WithEvents Button35 As System.Windows.Forms.Button
    Friend WithEvents Button36 As System.Windows.Forms.Button
    Friend WithEvents Button37 As System.Windows.Forms.Button
    Friend WithEvents Button38 As System.Windows.Forms.Button
    Friend WithEvents Button39 As System.Windows.Forms.Button
    Friend WithEvents Button40 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox10 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
End Class

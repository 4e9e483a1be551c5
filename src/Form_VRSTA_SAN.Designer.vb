<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_VRSTA_SAN
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown5 = New System.Windows.Forms.NumericUpDown()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown6 = New System.Windows.Forms.NumericUpDown()
        Me.RadioButton7 = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown7 = New System.Windows.Forms.NumericUpDown()
        Me.RadioButton8 = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown8 = New System.Windows.Forms.NumericUpDown()
        Me.RadioButton9 = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown9 = New System.Windows.Forms.NumericUpDown()
        Me.RadioButton10 = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown10 = New System.Windows.Forms.NumericUpDown()
        Me.RadioButton11 = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown11 = New System.Windows.Forms.NumericUpDown()
        Me.RadioButton12 = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown12 = New System.Windows.Forms.NumericUpDown()
        Me.RadioButton13 = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown13 = New System.Windows.Forms.NumericUpDown()
        Me.Button1 = New System.Windows.Forms.Button()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown13, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(18, 15)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 1
        Me.RadioButton1.Text = "WC"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(230, 13)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(100, 26)
        Me.NumericUpDown1.TabIndex = 2
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(18, 49)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 3
        Me.RadioButton2.Text = "Pisoar"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.Location = New System.Drawing.Point(230, 47)
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(100, 26)
        Me.NumericUpDown2.TabIndex = 4
        Me.NumericUpDown2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(18, 83)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.TabIndex = 5
        Me.RadioButton3.Text = "Bide"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'NumericUpDown3
        '
        Me.NumericUpDown3.Location = New System.Drawing.Point(230, 81)
        Me.NumericUpDown3.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown3.Name = "NumericUpDown3"
        Me.NumericUpDown3.Size = New System.Drawing.Size(100, 26)
        Me.NumericUpDown3.TabIndex = 6
        Me.NumericUpDown3.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(18, 117)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.TabIndex = 7
        Me.RadioButton4.Text = "Tuš"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'NumericUpDown4
        '
        Me.NumericUpDown4.Location = New System.Drawing.Point(230, 115)
        Me.NumericUpDown4.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown4.Name = "NumericUpDown4"
        Me.NumericUpDown4.Size = New System.Drawing.Size(100, 26)
        Me.NumericUpDown4.TabIndex = 8
        Me.NumericUpDown4.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(18, 151)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.TabIndex = 9
        Me.RadioButton5.Text = "Kada"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'NumericUpDown5
        '
        Me.NumericUpDown5.Location = New System.Drawing.Point(230, 149)
        Me.NumericUpDown5.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown5.Name = "NumericUpDown5"
        Me.NumericUpDown5.Size = New System.Drawing.Size(100, 26)
        Me.NumericUpDown5.TabIndex = 10
        Me.NumericUpDown5.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(18, 185)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.TabIndex = 11
        Me.RadioButton6.Text = "Jakuzzi"
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'NumericUpDown6
        '
        Me.NumericUpDown6.Location = New System.Drawing.Point(230, 183)
        Me.NumericUpDown6.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown6.Name = "NumericUpDown6"
        Me.NumericUpDown6.Size = New System.Drawing.Size(100, 26)
        Me.NumericUpDown6.TabIndex = 12
        Me.NumericUpDown6.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RadioButton7
        '
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.Location = New System.Drawing.Point(18, 219)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.TabIndex = 13
        Me.RadioButton7.Text = "Umivaonik"
        Me.RadioButton7.UseVisualStyleBackColor = True
        '
        'NumericUpDown7
        '
        Me.NumericUpDown7.Location = New System.Drawing.Point(230, 217)
        Me.NumericUpDown7.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown7.Name = "NumericUpDown7"
        Me.NumericUpDown7.Size = New System.Drawing.Size(100, 26)
        Me.NumericUpDown7.TabIndex = 14
        Me.NumericUpDown7.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RadioButton8
        '
        Me.RadioButton8.AutoSize = True
        Me.RadioButton8.Location = New System.Drawing.Point(18, 253)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.TabIndex = 15
        Me.RadioButton8.Text = "Perilica rublja"
        Me.RadioButton8.UseVisualStyleBackColor = True
        '
        'NumericUpDown8
        '
        Me.NumericUpDown8.Location = New System.Drawing.Point(230, 251)
        Me.NumericUpDown8.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown8.Name = "NumericUpDown8"
        Me.NumericUpDown8.Size = New System.Drawing.Size(100, 26)
        Me.NumericUpDown8.TabIndex = 16
        Me.NumericUpDown8.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RadioButton9
        '
        Me.RadioButton9.AutoSize = True
        Me.RadioButton9.Location = New System.Drawing.Point(18, 287)
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.TabIndex = 17
        Me.RadioButton9.Text = "Perilica suđa"
        Me.RadioButton9.UseVisualStyleBackColor = True
        '
        'NumericUpDown9
        '
        Me.NumericUpDown9.Location = New System.Drawing.Point(230, 285)
        Me.NumericUpDown9.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown9.Name = "NumericUpDown9"
        Me.NumericUpDown9.Size = New System.Drawing.Size(100, 26)
        Me.NumericUpDown9.TabIndex = 18
        Me.NumericUpDown9.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RadioButton10
        '
        Me.RadioButton10.AutoSize = True
        Me.RadioButton10.Location = New System.Drawing.Point(18, 321)
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.TabIndex = 19
        Me.RadioButton10.Text = "Sudoper"
        Me.RadioButton10.UseVisualStyleBackColor = True
        '
        'NumericUpDown10
        '
        Me.NumericUpDown10.Location = New System.Drawing.Point(230, 319)
        Me.NumericUpDown10.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown10.Name = "NumericUpDown10"
        Me.NumericUpDown10.Size = New System.Drawing.Size(100, 26)
        Me.NumericUpDown10.TabIndex = 20
        Me.NumericUpDown10.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RadioButton11
        '
        Me.RadioButton11.AutoSize = True
        Me.RadioButton11.Location = New System.Drawing.Point(18, 355)
        Me.RadioButton11.Name = "RadioButton11"
        Me.RadioButton11.TabIndex = 21
        Me.RadioButton11.Text = "Trocadero"
        Me.RadioButton11.UseVisualStyleBackColor = True
        '
        'NumericUpDown11
        '
        Me.NumericUpDown11.Location = New System.Drawing.Point(230, 353)
        Me.NumericUpDown11.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown11.Name = "NumericUpDown11"
        Me.NumericUpDown11.Size = New System.Drawing.Size(100, 26)
        Me.NumericUpDown11.TabIndex = 22
        Me.NumericUpDown11.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RadioButton12
        '
        Me.RadioButton12.AutoSize = True
        Me.RadioButton12.Location = New System.Drawing.Point(18, 389)
        Me.RadioButton12.Name = "RadioButton12"
        Me.RadioButton12.TabIndex = 23
        Me.RadioButton12.Text = "Holender slavina"
        Me.RadioButton12.UseVisualStyleBackColor = True
        '
        'NumericUpDown12
        '
        Me.NumericUpDown12.Location = New System.Drawing.Point(230, 387)
        Me.NumericUpDown12.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown12.Name = "NumericUpDown12"
        Me.NumericUpDown12.Size = New System.Drawing.Size(100, 26)
        Me.NumericUpDown12.TabIndex = 24
        Me.NumericUpDown12.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RadioButton13
        '
        Me.RadioButton13.AutoSize = True
        Me.RadioButton13.Location = New System.Drawing.Point(18, 423)
        Me.RadioButton13.Name = "RadioButton13"
        Me.RadioButton13.TabIndex = 25
        Me.RadioButton13.Text = "Bojler"
        Me.RadioButton13.UseVisualStyleBackColor = True
        '
        'NumericUpDown13
        '
        Me.NumericUpDown13.Location = New System.Drawing.Point(230, 421)
        Me.NumericUpDown13.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown13.Name = "NumericUpDown13"
        Me.NumericUpDown13.Size = New System.Drawing.Size(100, 26)
        Me.NumericUpDown13.TabIndex = 26
        Me.NumericUpDown13.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Button1
        '
        Me.Button1.Image = Global.SolvoZa.My.Resources.Resources.potvrdi
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(140, 465)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(190, 70)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Potvrdi"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Form_VRSTA_SAN
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(350, 550)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.NumericUpDown13)
        Me.Controls.Add(Me.RadioButton13)
        Me.Controls.Add(Me.NumericUpDown12)
        Me.Controls.Add(Me.RadioButton12)
        Me.Controls.Add(Me.NumericUpDown11)
        Me.Controls.Add(Me.RadioButton11)
        Me.Controls.Add(Me.NumericUpDown10)
        Me.Controls.Add(Me.RadioButton10)
        Me.Controls.Add(Me.NumericUpDown9)
        Me.Controls.Add(Me.RadioButton9)
        Me.Controls.Add(Me.NumericUpDown8)
        Me.Controls.Add(Me.RadioButton8)
        Me.Controls.Add(Me.NumericUpDown7)
        Me.Controls.Add(Me.RadioButton7)
        Me.Controls.Add(Me.NumericUpDown6)
        Me.Controls.Add(Me.RadioButton6)
        Me.Controls.Add(Me.NumericUpDown5)
        Me.Controls.Add(Me.RadioButton5)
        Me.Controls.Add(Me.NumericUpDown4)
        Me.Controls.Add(Me.RadioButton4)
        Me.Controls.Add(Me.NumericUpDown3)
        Me.Controls.Add(Me.RadioButton3)
        Me.Controls.Add(Me.NumericUpDown2)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.NumericUpDown1)
        Me.Controls.Add(Me.RadioButton1)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_VRSTA_SAN"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Vrsta sanitarije"
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown13, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown7 As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown8 As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown9 As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown10 As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton11 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown11 As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton12 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown12 As System.Windows.Forms.NumericUpDown
    Friend WithEvents RadioButton13 As System.Windows.Forms.RadioButton
    Friend WithEvents NumericUpDown13 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmChgDim
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.NoneButtonL = New System.Windows.Forms.RadioButton
        Me.ArrowButtonL = New System.Windows.Forms.RadioButton
        Me.DotButtonL = New System.Windows.Forms.RadioButton
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.DIMSE1Button1 = New System.Windows.Forms.RadioButton
        Me.DIMSE1Button0 = New System.Windows.Forms.RadioButton
        Me.Label6 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.DIMSDButton1 = New System.Windows.Forms.RadioButton
        Me.DIMSDButton0 = New System.Windows.Forms.RadioButton
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.DIMSE2Button1 = New System.Windows.Forms.RadioButton
        Me.DIMSE2Button0 = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CheckBoxU = New System.Windows.Forms.CheckBox
        Me.CheckBoxO = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RadioButton15 = New System.Windows.Forms.RadioButton
        Me.RadioButton14 = New System.Windows.Forms.RadioButton
        Me.RadioButton13 = New System.Windows.Forms.RadioButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.NoneButtonR = New System.Windows.Forms.RadioButton
        Me.ArrowButtonR = New System.Windows.Forms.RadioButton
        Me.DotButtonR = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.TopLine = New System.Windows.Forms.PictureBox
        Me.Dim1L = New System.Windows.Forms.PictureBox
        Me.Dim2L = New System.Windows.Forms.PictureBox
        Me.Dim2R = New System.Windows.Forms.PictureBox
        Me.Dim1R = New System.Windows.Forms.PictureBox
        Me.DIM0 = New System.Windows.Forms.PictureBox
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.TopLine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dim1L, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dim2L, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dim2R, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dim1R, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DIM0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(188, 198)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(94, 21)
        Me.ButtonCancel.TabIndex = 8
        Me.ButtonCancel.Text = "閉じる(&C)"
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(73, 198)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(94, 21)
        Me.ButtonOK.TabIndex = 7
        Me.ButtonOK.Text = "実行 (&R)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Maroon
        Me.Label1.Location = New System.Drawing.Point(160, 126)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 21)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "↑"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Maroon
        Me.Label3.Location = New System.Drawing.Point(243, 139)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 21)
        Me.Label3.TabIndex = 35
        Me.Label3.Text = "→"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Maroon
        Me.Label4.Location = New System.Drawing.Point(158, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(31, 21)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "↓"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(142, 103)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 16)
        Me.Label5.TabIndex = 36
        Me.Label5.Text = "314159"
        '
        'ComboBox1
        '
        Me.ComboBox1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"", ")", ">", "]", "|", "}", "】"})
        Me.ComboBox1.Location = New System.Drawing.Point(203, 100)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(30, 24)
        Me.ComboBox1.TabIndex = 37
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.NoneButtonL)
        Me.Panel3.Controls.Add(Me.ArrowButtonL)
        Me.Panel3.Controls.Add(Me.DotButtonL)
        Me.Panel3.Location = New System.Drawing.Point(14, 84)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(50, 68)
        Me.Panel3.TabIndex = 2
        '
        'NoneButtonL
        '
        Me.NoneButtonL.AutoSize = True
        Me.NoneButtonL.Location = New System.Drawing.Point(3, 47)
        Me.NoneButtonL.Name = "NoneButtonL"
        Me.NoneButtonL.Size = New System.Drawing.Size(42, 16)
        Me.NoneButtonL.TabIndex = 1
        Me.NoneButtonL.Text = "なし"
        Me.NoneButtonL.UseVisualStyleBackColor = True
        '
        'ArrowButtonL
        '
        Me.ArrowButtonL.AutoSize = True
        Me.ArrowButtonL.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ArrowButtonL.Location = New System.Drawing.Point(3, 25)
        Me.ArrowButtonL.Name = "ArrowButtonL"
        Me.ArrowButtonL.Size = New System.Drawing.Size(36, 16)
        Me.ArrowButtonL.TabIndex = 0
        Me.ArrowButtonL.Text = "←"
        Me.ArrowButtonL.UseVisualStyleBackColor = True
        '
        'DotButtonL
        '
        Me.DotButtonL.AutoSize = True
        Me.DotButtonL.Checked = True
        Me.DotButtonL.Location = New System.Drawing.Point(3, 3)
        Me.DotButtonL.Name = "DotButtonL"
        Me.DotButtonL.Size = New System.Drawing.Size(35, 16)
        Me.DotButtonL.TabIndex = 0
        Me.DotButtonL.TabStop = True
        Me.DotButtonL.Text = "●"
        Me.DotButtonL.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.DIMSE1Button1)
        Me.Panel2.Controls.Add(Me.DIMSE1Button0)
        Me.Panel2.Location = New System.Drawing.Point(115, 140)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(45, 48)
        Me.Panel2.TabIndex = 4
        '
        'DIMSE1Button1
        '
        Me.DIMSE1Button1.AutoSize = True
        Me.DIMSE1Button1.Location = New System.Drawing.Point(3, 25)
        Me.DIMSE1Button1.Name = "DIMSE1Button1"
        Me.DIMSE1Button1.Size = New System.Drawing.Size(42, 16)
        Me.DIMSE1Button1.TabIndex = 1
        Me.DIMSE1Button1.Text = "なし"
        Me.DIMSE1Button1.UseVisualStyleBackColor = True
        '
        'DIMSE1Button0
        '
        Me.DIMSE1Button0.AutoSize = True
        Me.DIMSE1Button0.Checked = True
        Me.DIMSE1Button0.Location = New System.Drawing.Point(4, 4)
        Me.DIMSE1Button0.Name = "DIMSE1Button0"
        Me.DIMSE1Button0.Size = New System.Drawing.Size(41, 16)
        Me.DIMSE1Button0.TabIndex = 0
        Me.DIMSE1Button0.TabStop = True
        Me.DIMSE1Button0.Text = "あり"
        Me.DIMSE1Button0.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Maroon
        Me.Label6.Location = New System.Drawing.Point(94, 139)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(31, 21)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "←"
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.Add(Me.DIMSDButton1)
        Me.Panel4.Controls.Add(Me.DIMSDButton0)
        Me.Panel4.Location = New System.Drawing.Point(159, 140)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(45, 48)
        Me.Panel4.TabIndex = 5
        '
        'DIMSDButton1
        '
        Me.DIMSDButton1.AutoSize = True
        Me.DIMSDButton1.Location = New System.Drawing.Point(3, 25)
        Me.DIMSDButton1.Name = "DIMSDButton1"
        Me.DIMSDButton1.Size = New System.Drawing.Size(42, 16)
        Me.DIMSDButton1.TabIndex = 1
        Me.DIMSDButton1.Text = "なし"
        Me.DIMSDButton1.UseVisualStyleBackColor = True
        '
        'DIMSDButton0
        '
        Me.DIMSDButton0.AutoSize = True
        Me.DIMSDButton0.Checked = True
        Me.DIMSDButton0.Location = New System.Drawing.Point(4, 4)
        Me.DIMSDButton0.Name = "DIMSDButton0"
        Me.DIMSDButton0.Size = New System.Drawing.Size(41, 16)
        Me.DIMSDButton0.TabIndex = 0
        Me.DIMSDButton0.TabStop = True
        Me.DIMSDButton0.Text = "あり"
        Me.DIMSDButton0.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel5.Controls.Add(Me.DIMSE2Button1)
        Me.Panel5.Controls.Add(Me.DIMSE2Button0)
        Me.Panel5.Location = New System.Drawing.Point(203, 140)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(45, 48)
        Me.Panel5.TabIndex = 6
        '
        'DIMSE2Button1
        '
        Me.DIMSE2Button1.AutoSize = True
        Me.DIMSE2Button1.Location = New System.Drawing.Point(3, 25)
        Me.DIMSE2Button1.Name = "DIMSE2Button1"
        Me.DIMSE2Button1.Size = New System.Drawing.Size(42, 16)
        Me.DIMSE2Button1.TabIndex = 1
        Me.DIMSE2Button1.Text = "なし"
        Me.DIMSE2Button1.UseVisualStyleBackColor = True
        '
        'DIMSE2Button0
        '
        Me.DIMSE2Button0.AutoSize = True
        Me.DIMSE2Button0.Checked = True
        Me.DIMSE2Button0.Location = New System.Drawing.Point(4, 4)
        Me.DIMSE2Button0.Name = "DIMSE2Button0"
        Me.DIMSE2Button0.Size = New System.Drawing.Size(41, 16)
        Me.DIMSE2Button0.TabIndex = 0
        Me.DIMSE2Button0.TabStop = True
        Me.DIMSE2Button0.Text = "あり"
        Me.DIMSE2Button0.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBoxU)
        Me.GroupBox1.Controls.Add(Me.CheckBoxO)
        Me.GroupBox1.Location = New System.Drawing.Point(95, 11)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(72, 61)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "文字飾り"
        '
        'CheckBoxU
        '
        Me.CheckBoxU.AutoSize = True
        Me.CheckBoxU.Location = New System.Drawing.Point(9, 39)
        Me.CheckBoxU.Name = "CheckBoxU"
        Me.CheckBoxU.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxU.TabIndex = 1
        Me.CheckBoxU.Text = "下線"
        Me.CheckBoxU.UseVisualStyleBackColor = True
        '
        'CheckBoxO
        '
        Me.CheckBoxO.AutoSize = True
        Me.CheckBoxO.Location = New System.Drawing.Point(9, 18)
        Me.CheckBoxO.Name = "CheckBoxO"
        Me.CheckBoxO.Size = New System.Drawing.Size(48, 16)
        Me.CheckBoxO.TabIndex = 0
        Me.CheckBoxO.Text = "上線"
        Me.CheckBoxO.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButton15)
        Me.GroupBox2.Controls.Add(Me.RadioButton14)
        Me.GroupBox2.Controls.Add(Me.RadioButton13)
        Me.GroupBox2.Location = New System.Drawing.Point(179, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(149, 61)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "3桁区切り"
        '
        'RadioButton15
        '
        Me.RadioButton15.AutoSize = True
        Me.RadioButton15.Checked = True
        Me.RadioButton15.Location = New System.Drawing.Point(9, 37)
        Me.RadioButton15.Name = "RadioButton15"
        Me.RadioButton15.Size = New System.Drawing.Size(42, 16)
        Me.RadioButton15.TabIndex = 2
        Me.RadioButton15.TabStop = True
        Me.RadioButton15.Text = "なし"
        Me.RadioButton15.UseVisualStyleBackColor = True
        '
        'RadioButton14
        '
        Me.RadioButton14.AutoSize = True
        Me.RadioButton14.Location = New System.Drawing.Point(72, 17)
        Me.RadioButton14.Name = "RadioButton14"
        Me.RadioButton14.Size = New System.Drawing.Size(69, 16)
        Me.RadioButton14.TabIndex = 1
        Me.RadioButton14.Text = "(スペース)"
        Me.RadioButton14.UseVisualStyleBackColor = True
        '
        'RadioButton13
        '
        Me.RadioButton13.AutoSize = True
        Me.RadioButton13.Location = New System.Drawing.Point(9, 17)
        Me.RadioButton13.Name = "RadioButton13"
        Me.RadioButton13.Size = New System.Drawing.Size(63, 16)
        Me.RadioButton13.TabIndex = 0
        Me.RadioButton13.Text = ", (コンマ)"
        Me.RadioButton13.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.NoneButtonR)
        Me.Panel1.Controls.Add(Me.ArrowButtonR)
        Me.Panel1.Controls.Add(Me.DotButtonR)
        Me.Panel1.Location = New System.Drawing.Point(301, 87)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(50, 68)
        Me.Panel1.TabIndex = 3
        '
        'NoneButtonR
        '
        Me.NoneButtonR.AutoSize = True
        Me.NoneButtonR.Location = New System.Drawing.Point(3, 47)
        Me.NoneButtonR.Name = "NoneButtonR"
        Me.NoneButtonR.Size = New System.Drawing.Size(42, 16)
        Me.NoneButtonR.TabIndex = 1
        Me.NoneButtonR.Text = "なし"
        Me.NoneButtonR.UseVisualStyleBackColor = True
        '
        'ArrowButtonR
        '
        Me.ArrowButtonR.AutoSize = True
        Me.ArrowButtonR.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ArrowButtonR.Location = New System.Drawing.Point(3, 25)
        Me.ArrowButtonR.Name = "ArrowButtonR"
        Me.ArrowButtonR.Size = New System.Drawing.Size(36, 16)
        Me.ArrowButtonR.TabIndex = 0
        Me.ArrowButtonR.Text = "→"
        Me.ArrowButtonR.UseVisualStyleBackColor = True
        '
        'DotButtonR
        '
        Me.DotButtonR.AutoSize = True
        Me.DotButtonR.Checked = True
        Me.DotButtonR.Location = New System.Drawing.Point(3, 3)
        Me.DotButtonR.Name = "DotButtonR"
        Me.DotButtonR.Size = New System.Drawing.Size(35, 16)
        Me.DotButtonR.TabIndex = 0
        Me.DotButtonR.TabStop = True
        Me.DotButtonR.Text = "●"
        Me.DotButtonR.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(130, 103)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 16)
        Me.Label2.TabIndex = 50
        '
        'TopLine
        '
        Me.TopLine.Image = My.Resources.Resources.TopLine
        Me.TopLine.Location = New System.Drawing.Point(146, 97)
        Me.TopLine.Name = "TopLine"
        Me.TopLine.Size = New System.Drawing.Size(50, 3)
        Me.TopLine.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.TopLine.TabIndex = 51
        Me.TopLine.TabStop = False
        Me.TopLine.Visible = False
        '
        'Dim1L
        '
        Me.Dim1L.BackColor = System.Drawing.Color.Transparent
        Me.Dim1L.Image = My.Resources.Resources.DIM1L
        Me.Dim1L.Location = New System.Drawing.Point(73, 103)
        Me.Dim1L.Name = "Dim1L"
        Me.Dim1L.Size = New System.Drawing.Size(213, 71)
        Me.Dim1L.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Dim1L.TabIndex = 28
        Me.Dim1L.TabStop = False
        '
        'Dim2L
        '
        Me.Dim2L.BackColor = System.Drawing.Color.Transparent
        Me.Dim2L.Image = My.Resources.Resources.DIM2L
        Me.Dim2L.Location = New System.Drawing.Point(73, 103)
        Me.Dim2L.Name = "Dim2L"
        Me.Dim2L.Size = New System.Drawing.Size(213, 71)
        Me.Dim2L.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Dim2L.TabIndex = 31
        Me.Dim2L.TabStop = False
        '
        'Dim2R
        '
        Me.Dim2R.BackColor = System.Drawing.Color.Transparent
        Me.Dim2R.Image = My.Resources.Resources.DIM2R
        Me.Dim2R.Location = New System.Drawing.Point(73, 103)
        Me.Dim2R.Name = "Dim2R"
        Me.Dim2R.Size = New System.Drawing.Size(213, 71)
        Me.Dim2R.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Dim2R.TabIndex = 30
        Me.Dim2R.TabStop = False
        '
        'Dim1R
        '
        Me.Dim1R.BackColor = System.Drawing.Color.Transparent
        Me.Dim1R.Image = My.Resources.Resources.DIM1R
        Me.Dim1R.Location = New System.Drawing.Point(73, 103)
        Me.Dim1R.Name = "Dim1R"
        Me.Dim1R.Size = New System.Drawing.Size(213, 71)
        Me.Dim1R.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Dim1R.TabIndex = 29
        Me.Dim1R.TabStop = False
        '
        'DIM0
        '
        Me.DIM0.BackColor = System.Drawing.Color.Transparent
        Me.DIM0.Image = My.Resources.Resources.DIM0
        Me.DIM0.Location = New System.Drawing.Point(73, 103)
        Me.DIM0.Name = "DIM0"
        Me.DIM0.Size = New System.Drawing.Size(213, 71)
        Me.DIM0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.DIM0.TabIndex = 49
        Me.DIM0.TabStop = False
        '
        'FrmChgDim
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(363, 227)
        Me.Controls.Add(Me.TopLine)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Dim1L)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.Dim2L)
        Me.Controls.Add(Me.Dim2R)
        Me.Controls.Add(Me.Dim1R)
        Me.Controls.Add(Me.DIM0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmChgDim"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "寸法書式の変更"
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.TopLine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dim1L, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dim2L, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dim2R, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dim1R, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DIM0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents Dim1L As System.Windows.Forms.PictureBox
    Friend WithEvents Dim1R As System.Windows.Forms.PictureBox
    Friend WithEvents Dim2R As System.Windows.Forms.PictureBox
    Friend WithEvents Dim2L As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents NoneButtonL As System.Windows.Forms.RadioButton
    Friend WithEvents ArrowButtonL As System.Windows.Forms.RadioButton
    Friend WithEvents DotButtonL As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents DIMSE1Button1 As System.Windows.Forms.RadioButton
    Friend WithEvents DIMSE1Button0 As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents DIMSDButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents DIMSDButton0 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents DIMSE2Button1 As System.Windows.Forms.RadioButton
    Friend WithEvents DIMSE2Button0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxU As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxO As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton14 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton13 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton15 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents NoneButtonR As System.Windows.Forms.RadioButton
    Friend WithEvents ArrowButtonR As System.Windows.Forms.RadioButton
    Friend WithEvents DotButtonR As System.Windows.Forms.RadioButton
    Friend WithEvents DIM0 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TopLine As System.Windows.Forms.PictureBox
End Class

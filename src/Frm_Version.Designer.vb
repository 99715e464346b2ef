<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Version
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Version))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Lbl_VerJaContent2 = New System.Windows.Forms.Label()
        Me.Lbl_VerJaContent1 = New System.Windows.Forms.Label()
        Me.Lbl_VerContext2 = New System.Windows.Forms.Label()
        Me.Lbl_VerContext1 = New System.Windows.Forms.Label()
        Me.Lbl_AppVerNo = New System.Windows.Forms.Label()
        Me.Lbl_AppTitleName = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.orcapusher
        Me.PictureBox1.Location = New System.Drawing.Point(12, 20)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(70, 70)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 40
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(21, 161)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(267, 15)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "著作権の侵害となりますのでご注意ください。"
        '
        'Lbl_VerJaContent2
        '
        Me.Lbl_VerJaContent2.AutoSize = True
        Me.Lbl_VerJaContent2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_VerJaContent2.Location = New System.Drawing.Point(21, 143)
        Me.Lbl_VerJaContent2.Name = "Lbl_VerJaContent2"
        Me.Lbl_VerJaContent2.Size = New System.Drawing.Size(463, 15)
        Me.Lbl_VerJaContent2.TabIndex = 38
        Me.Lbl_VerJaContent2.Text = "この製品の全部または一部を無断で複製したり、無断で複製物を頒布すると、"
        '
        'Lbl_VerJaContent1
        '
        Me.Lbl_VerJaContent1.AutoSize = True
        Me.Lbl_VerJaContent1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_VerJaContent1.Location = New System.Drawing.Point(21, 126)
        Me.Lbl_VerJaContent1.Name = "Lbl_VerJaContent1"
        Me.Lbl_VerJaContent1.Size = New System.Drawing.Size(422, 15)
        Me.Lbl_VerJaContent1.TabIndex = 37
        Me.Lbl_VerJaContent1.Text = "この製品は、著作権に関する法律および国際条約により保護されます。"
        '
        'Lbl_VerContext2
        '
        Me.Lbl_VerContext2.AutoSize = True
        Me.Lbl_VerContext2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_VerContext2.Location = New System.Drawing.Point(262, 90)
        Me.Lbl_VerContext2.Name = "Lbl_VerContext2"
        Me.Lbl_VerContext2.Size = New System.Drawing.Size(144, 17)
        Me.Lbl_VerContext2.TabIndex = 36
        Me.Lbl_VerContext2.Text = "All rights reserved."
        '
        'Lbl_VerContext1
        '
        Me.Lbl_VerContext1.AutoSize = True
        Me.Lbl_VerContext1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_VerContext1.Location = New System.Drawing.Point(220, 73)
        Me.Lbl_VerContext1.Name = "Lbl_VerContext1"
        Me.Lbl_VerContext1.Size = New System.Drawing.Size(144, 17)
        Me.Lbl_VerContext1.TabIndex = 35
        Me.Lbl_VerContext1.Text = "(C) 2026 Quarirel corp."
        '
        'Lbl_AppVerNo
        '
        Me.Lbl_AppVerNo.AutoSize = True
        Me.Lbl_AppVerNo.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_AppVerNo.ForeColor = System.Drawing.Color.Navy
        Me.Lbl_AppVerNo.Location = New System.Drawing.Point(139, 50)
        Me.Lbl_AppVerNo.Name = "Lbl_AppVerNo"
        Me.Lbl_AppVerNo.Size = New System.Drawing.Size(112, 20)
        Me.Lbl_AppVerNo.TabIndex = 34
        Me.Lbl_AppVerNo.Text = "Ver.1.00.00"
        '
        'Lbl_AppTitleName
        '
        Me.Lbl_AppTitleName.AutoSize = True
        Me.Lbl_AppTitleName.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Lbl_AppTitleName.ForeColor = System.Drawing.Color.Navy
        Me.Lbl_AppTitleName.Location = New System.Drawing.Point(110, 20)
        Me.Lbl_AppTitleName.Name = "Lbl_AppTitleName"
        Me.Lbl_AppTitleName.Size = New System.Drawing.Size(288, 24)
        Me.Lbl_AppTitleName.TabIndex = 33
        Me.Lbl_AppTitleName.Text = "RenveLin連携アプリ"
        '
        'Frm_Version
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(525, 208)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Lbl_VerJaContent2)
        Me.Controls.Add(Me.Lbl_VerJaContent1)
        Me.Controls.Add(Me.Lbl_VerContext2)
        Me.Controls.Add(Me.Lbl_VerContext1)
        Me.Controls.Add(Me.Lbl_AppVerNo)
        Me.Controls.Add(Me.Lbl_AppTitleName)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_Version"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RenveLin [バージョン情報]"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Lbl_VerJaContent2 As Label
    Friend WithEvents Lbl_VerJaContent1 As Label
    Friend WithEvents Lbl_VerContext2 As Label
    Friend WithEvents Lbl_VerContext1 As Label
    Friend WithEvents Lbl_AppVerNo As Label
    Friend WithEvents Lbl_AppTitleName As Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Option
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Option))
        Me.Cmd_Cancel = New System.Windows.Forms.Button()
        Me.Cmd_Ok = New System.Windows.Forms.Button()
        Me.Grp_SvrCnntOpt = New System.Windows.Forms.GroupBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Cmb_OrcaOperationType = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Lbl_UrlExCase2 = New System.Windows.Forms.Label()
        Me.Lbl_UrlExCase1 = New System.Windows.Forms.Label()
        Me.Txt_OrcaPushUrl = New System.Windows.Forms.TextBox()
        Me.LblName_OrcaPushUrl = New System.Windows.Forms.Label()
        Me.Grp_SslAuthOpt = New System.Windows.Forms.GroupBox()
        Me.Txt_SslCertFilePasswd = New System.Windows.Forms.TextBox()
        Me.Lbl_SslCertFilePasswd = New System.Windows.Forms.Label()
        Me.Cmd_OpenFile_SslCertFile = New System.Windows.Forms.Button()
        Me.Txt_SslCertFile = New System.Windows.Forms.TextBox()
        Me.Lbl_SslCertFile = New System.Windows.Forms.Label()
        Me.Chk_CloudSslAuthFlag = New System.Windows.Forms.CheckBox()
        Me.Grp_OptionAction = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Txt_ReconnectIntervalSec = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Txt_BellatraLoginComputerId = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Txt_BellatraSvrHostUrl = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Grp_SvrCnntOpt.SuspendLayout()
        Me.Grp_SslAuthOpt.SuspendLayout()
        Me.Grp_OptionAction.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cmd_Cancel
        '
        Me.Cmd_Cancel.BackColor = System.Drawing.SystemColors.ButtonShadow
        resources.ApplyResources(Me.Cmd_Cancel, "Cmd_Cancel")
        Me.Cmd_Cancel.ForeColor = System.Drawing.Color.White
        Me.Cmd_Cancel.Name = "Cmd_Cancel"
        Me.Cmd_Cancel.UseVisualStyleBackColor = False
        '
        'Cmd_Ok
        '
        Me.Cmd_Ok.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        resources.ApplyResources(Me.Cmd_Ok, "Cmd_Ok")
        Me.Cmd_Ok.ForeColor = System.Drawing.Color.White
        Me.Cmd_Ok.Name = "Cmd_Ok"
        Me.Cmd_Ok.UseVisualStyleBackColor = False
        '
        'Grp_SvrCnntOpt
        '
        Me.Grp_SvrCnntOpt.Controls.Add(Me.TextBox2)
        Me.Grp_SvrCnntOpt.Controls.Add(Me.Label1)
        Me.Grp_SvrCnntOpt.Controls.Add(Me.TextBox1)
        Me.Grp_SvrCnntOpt.Controls.Add(Me.Cmb_OrcaOperationType)
        Me.Grp_SvrCnntOpt.Controls.Add(Me.Label6)
        Me.Grp_SvrCnntOpt.Controls.Add(Me.Lbl_UrlExCase2)
        Me.Grp_SvrCnntOpt.Controls.Add(Me.Lbl_UrlExCase1)
        Me.Grp_SvrCnntOpt.Controls.Add(Me.Txt_OrcaPushUrl)
        Me.Grp_SvrCnntOpt.Controls.Add(Me.LblName_OrcaPushUrl)
        resources.ApplyResources(Me.Grp_SvrCnntOpt, "Grp_SvrCnntOpt")
        Me.Grp_SvrCnntOpt.Name = "Grp_SvrCnntOpt"
        Me.Grp_SvrCnntOpt.TabStop = False
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.TextBox2, "TextBox2")
        Me.TextBox2.Name = "TextBox2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.Name = "TextBox1"
        '
        'Cmb_OrcaOperationType
        '
        Me.Cmb_OrcaOperationType.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmb_OrcaOperationType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_OrcaOperationType.FormattingEnabled = True
        resources.ApplyResources(Me.Cmb_OrcaOperationType, "Cmb_OrcaOperationType")
        Me.Cmb_OrcaOperationType.Name = "Cmb_OrcaOperationType"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Lbl_UrlExCase2
        '
        resources.ApplyResources(Me.Lbl_UrlExCase2, "Lbl_UrlExCase2")
        Me.Lbl_UrlExCase2.Name = "Lbl_UrlExCase2"
        '
        'Lbl_UrlExCase1
        '
        resources.ApplyResources(Me.Lbl_UrlExCase1, "Lbl_UrlExCase1")
        Me.Lbl_UrlExCase1.Name = "Lbl_UrlExCase1"
        '
        'Txt_OrcaPushUrl
        '
        Me.Txt_OrcaPushUrl.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.Txt_OrcaPushUrl, "Txt_OrcaPushUrl")
        Me.Txt_OrcaPushUrl.Name = "Txt_OrcaPushUrl"
        '
        'LblName_OrcaPushUrl
        '
        resources.ApplyResources(Me.LblName_OrcaPushUrl, "LblName_OrcaPushUrl")
        Me.LblName_OrcaPushUrl.Name = "LblName_OrcaPushUrl"
        '
        'Grp_SslAuthOpt
        '
        Me.Grp_SslAuthOpt.Controls.Add(Me.Txt_SslCertFilePasswd)
        Me.Grp_SslAuthOpt.Controls.Add(Me.Lbl_SslCertFilePasswd)
        Me.Grp_SslAuthOpt.Controls.Add(Me.Cmd_OpenFile_SslCertFile)
        Me.Grp_SslAuthOpt.Controls.Add(Me.Txt_SslCertFile)
        Me.Grp_SslAuthOpt.Controls.Add(Me.Lbl_SslCertFile)
        Me.Grp_SslAuthOpt.Controls.Add(Me.Chk_CloudSslAuthFlag)
        resources.ApplyResources(Me.Grp_SslAuthOpt, "Grp_SslAuthOpt")
        Me.Grp_SslAuthOpt.Name = "Grp_SslAuthOpt"
        Me.Grp_SslAuthOpt.TabStop = False
        '
        'Txt_SslCertFilePasswd
        '
        Me.Txt_SslCertFilePasswd.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.Txt_SslCertFilePasswd, "Txt_SslCertFilePasswd")
        Me.Txt_SslCertFilePasswd.Name = "Txt_SslCertFilePasswd"
        '
        'Lbl_SslCertFilePasswd
        '
        resources.ApplyResources(Me.Lbl_SslCertFilePasswd, "Lbl_SslCertFilePasswd")
        Me.Lbl_SslCertFilePasswd.Name = "Lbl_SslCertFilePasswd"
        '
        'Cmd_OpenFile_SslCertFile
        '
        Me.Cmd_OpenFile_SslCertFile.BackColor = System.Drawing.SystemColors.ButtonShadow
        resources.ApplyResources(Me.Cmd_OpenFile_SslCertFile, "Cmd_OpenFile_SslCertFile")
        Me.Cmd_OpenFile_SslCertFile.ForeColor = System.Drawing.Color.White
        Me.Cmd_OpenFile_SslCertFile.Name = "Cmd_OpenFile_SslCertFile"
        Me.Cmd_OpenFile_SslCertFile.UseVisualStyleBackColor = False
        '
        'Txt_SslCertFile
        '
        Me.Txt_SslCertFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.Txt_SslCertFile, "Txt_SslCertFile")
        Me.Txt_SslCertFile.Name = "Txt_SslCertFile"
        '
        'Lbl_SslCertFile
        '
        resources.ApplyResources(Me.Lbl_SslCertFile, "Lbl_SslCertFile")
        Me.Lbl_SslCertFile.Name = "Lbl_SslCertFile"
        '
        'Chk_CloudSslAuthFlag
        '
        resources.ApplyResources(Me.Chk_CloudSslAuthFlag, "Chk_CloudSslAuthFlag")
        Me.Chk_CloudSslAuthFlag.Name = "Chk_CloudSslAuthFlag"
        Me.Chk_CloudSslAuthFlag.UseVisualStyleBackColor = True
        '
        'Grp_OptionAction
        '
        Me.Grp_OptionAction.Controls.Add(Me.Label13)
        Me.Grp_OptionAction.Controls.Add(Me.Txt_ReconnectIntervalSec)
        Me.Grp_OptionAction.Controls.Add(Me.Label12)
        resources.ApplyResources(Me.Grp_OptionAction, "Grp_OptionAction")
        Me.Grp_OptionAction.Name = "Grp_OptionAction"
        Me.Grp_OptionAction.TabStop = False
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'Txt_ReconnectIntervalSec
        '
        resources.ApplyResources(Me.Txt_ReconnectIntervalSec, "Txt_ReconnectIntervalSec")
        Me.Txt_ReconnectIntervalSec.Name = "Txt_ReconnectIntervalSec"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.Txt_BellatraLoginComputerId)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Txt_BellatraSvrHostUrl)
        Me.GroupBox3.Controls.Add(Me.Label7)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'Txt_BellatraLoginComputerId
        '
        Me.Txt_BellatraLoginComputerId.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.Txt_BellatraLoginComputerId, "Txt_BellatraLoginComputerId")
        Me.Txt_BellatraLoginComputerId.Name = "Txt_BellatraLoginComputerId"
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Txt_BellatraSvrHostUrl
        '
        Me.Txt_BellatraSvrHostUrl.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        resources.ApplyResources(Me.Txt_BellatraSvrHostUrl, "Txt_BellatraSvrHostUrl")
        Me.Txt_BellatraSvrHostUrl.Name = "Txt_BellatraSvrHostUrl"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Frm_Option
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Grp_OptionAction)
        Me.Controls.Add(Me.Grp_SslAuthOpt)
        Me.Controls.Add(Me.Grp_SvrCnntOpt)
        Me.Controls.Add(Me.Cmd_Cancel)
        Me.Controls.Add(Me.Cmd_Ok)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_Option"
        Me.Grp_SvrCnntOpt.ResumeLayout(False)
        Me.Grp_SvrCnntOpt.PerformLayout()
        Me.Grp_SslAuthOpt.ResumeLayout(False)
        Me.Grp_SslAuthOpt.PerformLayout()
        Me.Grp_OptionAction.ResumeLayout(False)
        Me.Grp_OptionAction.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Cmd_Cancel As System.Windows.Forms.Button
    Friend WithEvents Cmd_Ok As System.Windows.Forms.Button
    Friend WithEvents Grp_SvrCnntOpt As GroupBox
    Friend WithEvents Lbl_UrlExCase2 As Label
    Friend WithEvents Lbl_UrlExCase1 As Label
    Friend WithEvents Txt_OrcaPushUrl As TextBox
    Friend WithEvents LblName_OrcaPushUrl As Label
    Friend WithEvents Cmb_OrcaOperationType As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Grp_SslAuthOpt As GroupBox
    Friend WithEvents Txt_SslCertFilePasswd As TextBox
    Friend WithEvents Lbl_SslCertFilePasswd As Label
    Friend WithEvents Cmd_OpenFile_SslCertFile As Button
    Friend WithEvents Txt_SslCertFile As TextBox
    Friend WithEvents Lbl_SslCertFile As Label
    Friend WithEvents Chk_CloudSslAuthFlag As CheckBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Grp_OptionAction As GroupBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Txt_ReconnectIntervalSec As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label20 As Label
    Friend WithEvents Txt_BellatraLoginComputerId As TextBox
    Friend WithEvents Label19 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Txt_BellatraSvrHostUrl As TextBox
    Friend WithEvents Label7 As Label
End Class

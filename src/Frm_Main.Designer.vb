<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Frm_Main
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Main))
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ConMenu_App = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MnuTool_LogStatus = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuTool_Option = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuTool_CheckUpdatePatch = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTool_Version = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuTool_Exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConMenu_App.SuspendLayout()
        Me.SuspendLayout()
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ConMenu_App
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "RenveLin連携アプリ"
        Me.NotifyIcon1.Visible = True
        '
        'ConMenu_App
        '
        Me.ConMenu_App.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ConMenu_App.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuTool_LogStatus, Me.ToolStripSeparator2, Me.MnuTool_Option, Me.ToolStripSeparator1, Me.MnuTool_CheckUpdatePatch, Me.MnuTool_Version, Me.ToolStripSeparator4, Me.MnuTool_Exit})
        Me.ConMenu_App.Name = "ConMenu_App"
        Me.ConMenu_App.Size = New System.Drawing.Size(215, 170)
        '
        'MnuTool_LogStatus
        '
        Me.MnuTool_LogStatus.Name = "MnuTool_LogStatus"
        Me.MnuTool_LogStatus.Size = New System.Drawing.Size(214, 24)
        Me.MnuTool_LogStatus.Text = "連携ログステータス..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(211, 6)
        '
        'MnuTool_Option
        '
        Me.MnuTool_Option.Name = "MnuTool_Option"
        Me.MnuTool_Option.Size = New System.Drawing.Size(214, 24)
        Me.MnuTool_Option.Text = "オプション設定..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(211, 6)
        '
        'MnuTool_CheckUpdatePatch
        '
        Me.MnuTool_CheckUpdatePatch.Name = "MnuTool_CheckUpdatePatch"
        Me.MnuTool_CheckUpdatePatch.Size = New System.Drawing.Size(214, 24)
        Me.MnuTool_CheckUpdatePatch.Text = "更新プログラムの確認..."
        '
        'MnuTool_Version
        '
        Me.MnuTool_Version.Name = "MnuTool_Version"
        Me.MnuTool_Version.Size = New System.Drawing.Size(214, 24)
        Me.MnuTool_Version.Text = "バージョン情報..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(211, 6)
        '
        'MnuTool_Exit
        '
        Me.MnuTool_Exit.Name = "MnuTool_Exit"
        Me.MnuTool_Exit.Size = New System.Drawing.Size(214, 24)
        Me.MnuTool_Exit.Text = "終了(&X)"
        '
        'Frm_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(620, 339)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_Main"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "RenveLin連携アプリ"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.ConMenu_App.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents ConMenu_App As ContextMenuStrip
    Friend WithEvents MnuTool_LogStatus As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents MnuTool_Option As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents MnuTool_CheckUpdatePatch As ToolStripMenuItem
    Friend WithEvents MnuTool_Version As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents MnuTool_Exit As ToolStripMenuItem
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Frm_LinkLogStatus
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_LinkLogStatus))
        Me.Lstv_LogStatus = New System.Windows.Forms.ListView()
        Me.Tmr_Refresh = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Lstv_LogStatus
        '
        Me.Lstv_LogStatus.GridLines = True
        Me.Lstv_LogStatus.HideSelection = False
        Me.Lstv_LogStatus.Location = New System.Drawing.Point(14, 14)
        Me.Lstv_LogStatus.Name = "Lstv_LogStatus"
        Me.Lstv_LogStatus.Size = New System.Drawing.Size(642, 380)
        Me.Lstv_LogStatus.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.Lstv_LogStatus.TabIndex = 2
        Me.Lstv_LogStatus.UseCompatibleStateImageBehavior = False
        Me.Lstv_LogStatus.View = System.Windows.Forms.View.Details
        '
        'Tmr_Refresh
        '
        Me.Tmr_Refresh.Interval = 3000
        '
        'Frm_LinkLogStatus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 510)
        Me.Controls.Add(Me.Lstv_LogStatus)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Frm_LinkLogStatus"
        Me.Text = "RenveLin [連携ログステータス]"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Lstv_LogStatus As System.Windows.Forms.ListView
    Friend WithEvents Tmr_Refresh As Timer
End Class

' Shows the version number and its update date in the form's label when the form loads.
Imports Microsoft.VisualBasic.CompilerServices
Public Class Frm_Version
    Private Sub Frm_Version_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' エラートラップ設定
        On Error GoTo sub_err

        ' バージョン番号＆更新日をセット
        Dim strAppVer As String

        strAppVer = "Ver."
        strAppVer = strAppVer & cnORCA_PUSHER_SYSTEM_VER_NO
        ' If the update date fails to parse, control jumps to sub_err and the label is left
        ' unchanged.
        strAppVer = strAppVer & " ( " & Format(Date.Parse(cnORCA_PUSHER_SYSTEM_VER_UPDATE), "yyyy年MM月dd日") & " )"
        Me.Lbl_AppVerNo.Text = strAppVer

sub_Exit:
        Exit Sub
sub_err:
        Exit Sub
    End Sub
End Class

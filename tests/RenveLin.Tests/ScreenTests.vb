Public Class ScreenTests

    <Fact>
    Public Sub VersionWindowShowsVersionAndDate()
        Using frmVersion As New Frm_Version
            frmVersion.Show()
            Assert.Equal("Ver.1.00.01 ( 2026年02月04日 )", frmVersion.Lbl_AppVerNo.Text)
        End Using
    End Sub

End Class

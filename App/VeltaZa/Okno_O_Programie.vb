' Fills a version label with the application's ProductVersion when the form loads.
Namespace VeltaZa
Public Class Okno_O_Programie

    Private Sub Okno_O_Programie_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        lblVersion.Text = ProductVersion

    End Sub

End Class
End Namespace

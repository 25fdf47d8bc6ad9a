''' <summary>
''' Diálogo Acerca de: nombre, versión y descripción del programa. Se cierra con Aceptar.
''' </summary>
Public Class frmAcercade

    Private Sub frmAcercade_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblVersion.Text = "Versión " & My.Application.Info.Version.ToString
    End Sub

End Class

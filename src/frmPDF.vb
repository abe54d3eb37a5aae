''' <summary>
''' Mostra o relatório de ImpressaoADO2; Esc fecha.
''' </summary>
Public Class frmPDF

    Private Sub frmPDF_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

End Class

''' <summary>
''' Wait window that starts its timer as soon as it loads.
''' </summary>
Public Class frmFortschritt
    Dim WithEvents tim As New Timer

    Private Sub frmFortschritt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tim.Start()
    End Sub
End Class

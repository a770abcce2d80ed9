''' <summary>
''' Form that FrmMain_Load creates hidden inside the main window. Nothing shows it.
''' </summary>
Public Class frmMehrfachdruck
    Inherits Form

    Public Sub InitForm()
    End Sub
End Class

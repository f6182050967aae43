' Declares a Windows form whose Load handler runs no code when the form loads.
Imports System.Windows.Forms


Public Class ELRALIX3DView

    Private Sub ELRALIX3DView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class

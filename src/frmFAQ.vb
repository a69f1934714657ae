' A form that closes itself when its exit button is clicked.
Option Explicit On
Option Strict On

Public Class frmFAQ

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        ' Disposing destroys the window and releases the form's resources.
        Me.Dispose()
    End Sub
End Class

''' <summary>
''' Modal prompt that CustomInstaller shows while Office programs are running. Its three buttons set
''' DialogResult to Retry, Abort or Cancel, which closes the form and tells the caller to check
''' again, kill the processes, or stop setup. On Shown and Activated it keeps itself topmost and
''' focused.
''' </summary>
Public Class frmDialog
    Private Sub btnRetry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetry.Click
        Me.DialogResult = Windows.Forms.DialogResult.Retry
    End Sub

    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        Me.DialogResult = Windows.Forms.DialogResult.Abort
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub frmDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.TopMost = True
        Me.Focus()
    End Sub

    Private Sub frmDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.TopMost = True
        Me.Focus()
    End Sub
End Class

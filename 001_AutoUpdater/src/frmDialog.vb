''' <summary>
''' Each of the three buttons sets DialogResult to its own value. When the dialog is shown modally,
''' that closes it and hands the value back to the caller. Activated and Shown both make the dialog
''' topmost and focused.
''' </summary>
Public Class frmDialog

    Private Sub btnRetry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetry.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Retry
    End Sub

    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Abort
    End Sub
	
	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
	End Sub

    ''' <summary>
    ''' Reapplying TopMost on every activation, not only on first showing, keeps the dialog above
    ''' other windows each time it regains focus.
    ''' </summary>
    Private Sub frmDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.TopMost = True
        Me.Focus()
    End Sub

    Private Sub frmDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.TopMost = True
        Me.Focus()
    End Sub
End Class

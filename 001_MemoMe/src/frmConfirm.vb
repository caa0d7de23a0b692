''' <summary>
''' Asks the user to confirm. OK sets RetVal True and Cancel sets it False, which Confirm returns.
''' </summary>
Public Class frmConfirm

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        btnSound()
        RetVal = True
        Me.Close()
    End Sub

    Private Sub btnCANCEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCANCEL.Click
        btnSound()
        RetVal = False
        Me.Close()
    End Sub
End Class

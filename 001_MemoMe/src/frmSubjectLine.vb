''' <summary>
''' Asks for a memo subject line and returns it to the caller through the shared RetStr. Loading
''' plays a sound, clears and focuses the box, shows the input panel, and sets alignment and caption
''' by language.
''' </summary>
Public Class frmSubjectLine

    Private Sub frmSubjectLine_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call PlayEmbeddedWAV("Sonar.wav")
        txtMemoSubject.Text = ""
        txtMemoSubject.Focus()

        'always show NSIP when form opens

        InputPanel1.Enabled = True

        ' Only the exact value "Hebrew" gives right-aligned text; any other value gets
        ' left-aligned English.
        If _cmbLanguage_ = "Hebrew" Then
            txtMemoSubject.TextAlign = HorizontalAlignment.Right
            lblMSG.Text = "שורת נושא למזכר"
        Else
            txtMemoSubject.TextAlign = HorizontalAlignment.Left
            lblMSG.Text = "Memo Subject Line"
        End If

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        btnSound()
        RetStr = txtMemoSubject.Text
        InputPanel1.Enabled = False
        Me.Close()
    End Sub

    Private Sub btnCANCEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCANCEL.Click
        btnSound()
        ' An empty RetStr therefore means either Cancel or a blank subject.
        RetStr = ""
        InputPanel1.Enabled = False
        Me.Close()
    End Sub

    Private Sub btnKB_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKB.Click
        InputPanel1.Enabled = Not InputPanel1.Enabled
    End Sub
End Class

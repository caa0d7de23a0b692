''' <summary>
''' Starts fMain with and without an INI. Without one it shows a message and opens Config. With one
''' it fills every Config field from the file and opens Home or AutoPilot.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub WithoutIniShowsMessageAndConfigPanel()
        Using app As New MemoApp(Nothing)
            Assert.Contains(app.Dialogs.Shown, Function(s) s.Contains("INI file was not found"))
            Assert.Equal(2, app.Form.ToolbarControl1.SelectedIndex)
            Assert.Same(app.Form.panelConfig, app.Form.Controls(0))
        End Using
    End Sub

    <Theory>
    <InlineData(False, 0)>
    <InlineData(True, 1)>
    Public Sub WithIniFillsConfigAndOpensHomeOrAutoPilot(ByVal autoPilot As Boolean, ByVal panel As Integer)
        ' The auto-pilot flag decides the panel: index 0 is Home and index 1 is AutoPilot.
        Using app As New MemoApp(MemoApp.Ini(recordTime:="60", autoPilot:=autoPilot, compress:=True, subjectLine:=True))
            Dim frm As fMain = app.Form
            Assert.Empty(app.Dialogs.Shown)
            Assert.Equal(panel, frm.ToolbarControl1.SelectedIndex)
            Assert.Same(If(autoPilot, frm.panelAutoPilot, frm.panelHome), frm.Controls(0))
            Assert.Equal({"me@example.com", "English", "60", "Work"}, {frm.txtEmail.Text, frm.cmbLanguage.Text, frm.cmbRecordTime.Text, frm.cmbHow2Send.Text})
            ' The checkboxes follow INI lines three and six to ten: sound effects, auto-pilot,
            ' compression, minimize, subject line, pause/resume.
            Assert.Equal({False, autoPilot, True, False, True, False}, {frm.ChkSoundFX.Checked, frm.chkAutoPilot.Checked, frm.chkSoundCompress.Checked, frm.chkMinimize.Checked, frm.chkSubjectLine.Checked, frm.chkPauseResume.Checked})
            ' The account list holds only Work, the single account folder MemoApp creates.
            Assert.Equal({"Work"}, frm.cmbHow2Send.Items.Cast(Of String).ToArray())
            Assert.Equal("V 1.6.0", frm.lblVersion.Text)
            Assert.Equal(60, RECORD_DURATION)
            Assert.EndsWith("MemoMe.ogg", VoiceName)
        End Using
    End Sub
End Class

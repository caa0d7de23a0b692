Public Class StartTests
    <Fact>
    Public Sub WithoutIniShowsMessageAndConfigPanel()
        If File.Exists(INIFileName) Then File.Delete(INIFileName)
        Using dlg As Dialogs = Dialogs.CloseAll(), frm As New fMain
            frm.Show()
            Assert.True(Dialogs.WaitFor(Function() frm.lblVersion.Text = AppVersion))
            Assert.Contains(dlg.Shown, Function(s) s.Contains("INI file was not found"))
            Assert.Equal(2, frm.ToolbarControl1.SelectedIndex)
            Assert.Same(frm.panelConfig, frm.Controls(0))
        End Using
    End Sub
End Class

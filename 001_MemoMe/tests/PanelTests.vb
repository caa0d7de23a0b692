''' <summary>
''' Taps each toolbar item and checks that its panel becomes the form's first control. While a
''' recording runs, tapping Config must leave Home in place.
''' </summary>
Public Class PanelTests
    <Fact>
    Public Sub ToolbarItemsShowTheirPanelsButNotWhileRecording()
        Environment.SetEnvironmentVariable("RENVAREN_AUDIO_IN", Nothing)
        Using app As New MemoApp(MemoApp.Ini())
            Dim frm As fMain = app.Form
            Dim panels() As Panel = {frm.panelHome, frm.panelAutoPilot, frm.panelConfig, frm.panelAbout, frm.panelInfo}
            Assert.Equal({"Home", "AutoPilot", "Config", "About", "Info"}, frm.ToolbarControl1.Items.Select(Function(item) item.Name).ToArray())
            ' Stepping from Info down to Home means every tap has to change the panel.
            For index As Integer = 4 To 0 Step -1
                app.Toolbar(index)
                Assert.Same(panels(index), frm.Controls(0))
            Next

            MemoApp.Click(frm.btnRECORD)
            app.Toolbar(2)
            Assert.Same(frm.panelHome, frm.Controls(0))
            MemoApp.Click(frm.btnRECORD)
            app.Toolbar(2)
            Assert.Same(frm.panelConfig, frm.Controls(0))
        End Using
    End Sub
End Class

''' <summary>
''' Checks the two ways btnAPPEXIT ends. With minimize set, it rings the doorbell and keeps the form
''' shown. Otherwise it shows a thank-you splash, plays the gong and hides the form.
''' </summary>
Public Class ExitTests
    <Fact>
    Public Sub MinimizeSettingRingsAndMinimizesInsteadOfClosing()
        Using app As New MemoApp(MemoApp.Ini(soundFX:=True, minimize:=True))
            MemoApp.Click(app.Form.btnAPPEXIT)
            ' The window call is the last logged entry, and the form is still visible after it.
            Assert.Equal({"PlaySound Splat", "PlaySound Tick", "PlaySound Doorbell", "ShowWindow 6"}, app.Phone().ToArray())
            Assert.True(app.Form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ExitThanksWithTheGongAndCloses()
        Using app As New MemoApp(MemoApp.Ini(soundFX:=True))
            Dim thanked As Boolean = False
            ' The Click call blocks for three to six seconds, so only this timer, ticking during
            ' that wait, can see the splash text.
            Using watch As New Timer With {.Interval = 100}
                AddHandler watch.Tick, Sub() thanked = thanked OrElse (app.Form.panelSplash.Visible AndAlso app.Form.lblINFO.Text = "Thank You")
                watch.Start()
                Dim sw As Stopwatch = Stopwatch.StartNew()
                MemoApp.Click(app.Form.btnAPPEXIT)
                Assert.InRange(sw.ElapsedMilliseconds, 3000, 6000)
            End Using
            Assert.True(thanked)
            Assert.Equal({"PlaySound Splat", "PlaySound Tick", "PlaySound Gong"}, app.Phone().ToArray())
            Assert.True(Dialogs.WaitFor(Function() Not app.Form.Visible))
        End Using
    End Sub
End Class

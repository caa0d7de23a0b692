''' <summary>
''' Records, plays, overwrites and sends memos through fMain using a synthetic microphone WAV. The
''' tests wait on the UI with Dialogs.WaitFor, then check the memo file, an account's outbox and the
''' phone log. Every record time is shorter than its microphone file, so recordings end at the
''' limit.
''' </summary>
Public Class MemoTests
    Private Shared Function Recording(ByVal frm As fMain) As Boolean
        ' The tests treat a disabled toolbar as a recording in progress.
        Return Not frm.ToolbarControl1.Enabled
    End Function

    <Fact>
    Public Sub RecordsUntilMaxRecTimeThenPlaysTheMemo()
        ' A five-second microphone against a two-second record time, so recording stops at the
        ' limit rather than at the end of the input.
        MemoApp.Microphone(5)
        Dim speaker As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".wav")
        Environment.SetEnvironmentVariable("RENVAREN_AUDIO_OUT", speaker)
        Using app As New MemoApp(MemoApp.Ini(recordTime:="2"))
            Dim frm As fMain = app.Form
            MemoApp.Click(frm.btnRECORD)
            Assert.True(Recording(frm))
            Assert.True(Dialogs.WaitFor(Function() Not Recording(frm)))
            Assert.Equal(2L, WAV_Duration(VoiceName))

            ' lblHTime is shown while the memo plays and hidden when playback ends. It then holds
            ' the played seconds.
            MemoApp.Click(frm.btnPLAY)
            Assert.True(frm.lblHTime.Visible)
            Assert.True(Dialogs.WaitFor(Function() Not frm.lblHTime.Visible))
            Assert.Equal("2", frm.lblHTime.Text)
        End Using
        ' the memo, at the volume PlayMemo sets
        Dim heard() As Byte = File.ReadAllBytes(speaker)
        Dim memo() As Byte = File.ReadAllBytes(VoiceName)
        Assert.Equal(memo.Length, heard.Length)
        ' Skips the 44-byte WAV header and compares each 16-bit sample. The heard value must equal
        ' the memo value times &HFDE8 over &HFFFF, give or take one for the integer division.
        For i As Integer = 44 To memo.Length - 2 Step 2
            Assert.InRange(BitConverter.ToInt16(heard, i) - BitConverter.ToInt16(memo, i) * &HFDE8 \ &HFFFF, -1, 1)
        Next
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub UnsentMemoIsOverwrittenOnlyWhenConfirmed(ByVal confirmed As Boolean)
        ' This file content is not a WAV. Only a confirmed overwrite replaces it with a one-second
        ' recording.
        MemoApp.Microphone(2)
        Using app As New MemoApp(MemoApp.Ini(recordTime:="1"), Sub(frm)
                                                            If TypeOf frm Is frmConfirm Then
                                                                MemoApp.Click(If(confirmed, CType(frm, frmConfirm).btnOK, CType(frm, frmConfirm).btnCANCEL))
                                                            Else
                                                                frm.Close()
                                                            End If
                                                        End Sub)
            File.WriteAllText(VoiceName, "unsent")
            ' Click returns after the confirm dialog is answered. Recording has therefore already
            ' started when OK was chosen, and does not start at all on Cancel.
            MemoApp.Click(app.Form.btnRECORD)
            Assert.Contains(app.Dialogs.Shown, Function(s) s.Contains("There is an unsent Memo file."))
            Assert.Equal(confirmed, Recording(app.Form))
            Assert.True(Dialogs.WaitFor(Function() Not Recording(app.Form)))
            If confirmed Then
                Assert.Equal(1L, WAV_Duration(VoiceName))
            Else
                Assert.Equal("unsent", File.ReadAllText(VoiceName))
            End If
        End Using
    End Sub

    <Fact>
    Public Sub SendMailsTheMemoWithTheDefaultSubjectAndDeletesIt()
        MemoApp.Microphone(2)
        ' Compression gives an .ogg memo. The subject dialog is closed by the default answer,
        ' which leaves the default subject.
        Using app As New MemoApp(MemoApp.Ini(recordTime:="1", compress:=True, subjectLine:=True))
            MemoApp.Click(app.Form.btnRECORD)
            Assert.True(Dialogs.WaitFor(Function() Not Recording(app.Form)))
            Dim memo() As Byte = File.ReadAllBytes(VoiceName)
            Assert.Equal(1L, OGG_Duration(VoiceName))

            MemoApp.Click(app.Form.btnSendMEMO)
            Assert.Contains(app.Dialogs.Shown, Function(s) s.Contains("Memo Subject Line"))
            ' Exactly one mail, dated today, carries the recorded bytes unchanged. The memo file
            ' is removed after sending.
            Dim mail As String = Assert.Single(app.Outbox())
            Assert.Contains("Subject: MemoMe - " & Format(Now, "Short Date"), mail)
            Assert.Equal(memo, MemoApp.Attachment(mail, "MemoMe.ogg"))
            Assert.False(File.Exists(VoiceName))
        End Using
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub FailedSendAsksToRetry(ByVal retry As Boolean)
        MemoApp.Microphone(2)
        ' app is declared first so the answer lambda can reach app.Store. The lambda runs only
        ' when a dialog comes up, after the constructor has assigned app.
        Dim app As MemoApp = Nothing
        app = New MemoApp(MemoApp.Ini(account:="Later", recordTime:="1"), Sub(frm)
                                                                      If TypeOf frm Is frmConfirm Then
                                                                          ' Later has no folder, so the first send fails. On
                                                                          ' retry the folder is created before OK, so the
                                                                          ' second try lands in its outbox. Cancel keeps the
                                                                          ' memo file instead.
                                                                          If retry Then Directory.CreateDirectory(Path.Combine(app.Store, "Later"))
                                                                          MemoApp.Click(If(retry, CType(frm, frmConfirm).btnOK, CType(frm, frmConfirm).btnCANCEL))
                                                                      Else
                                                                          frm.Close()
                                                                      End If
                                                                  End Sub)
        Using app
            MemoApp.Click(app.Form.btnRECORD)
            Assert.True(Dialogs.WaitFor(Function() Not Recording(app.Form)))
            MemoApp.Click(app.Form.btnSendMEMO)
            ' Exactly one error prompt appears in both cases, so a successful retry does not
            ' prompt again.
            Assert.Single(app.Dialogs.Shown, Function(s) s.Contains("Error Sending Memo" & vbCrLf & "Tap OK to retry"))
            Assert.Equal(If(retry, 1, 0), app.Outbox("Later").Length)
            Assert.Equal(Not retry, File.Exists(VoiceName))
        End Using
    End Sub

    <Fact>
    Public Sub AutoPilotRecordsPausesMailsAndMinimizes()
        MemoApp.Microphone(5)
        Using app As New MemoApp(MemoApp.Ini(autoPilot:=True, recordTime:="2", minimize:=True, pauseResume:=True))
            Dim frm As fMain = app.Form
            ' With pause/resume on, btnPauseRec appears. While paused, the count must hold at 1
            ' for 1.5 seconds.
            MemoApp.Click(frm.imgAutoPilot)
            Assert.True(frm.lblTime.Visible)
            Assert.True(frm.btnPauseRec.Visible)
            Assert.True(Dialogs.WaitFor(Function() frm.lblTime.Text = "1"))
            MemoApp.Click(frm.btnPauseRec)
            Dim paused As New Stopwatch
            paused.Start()
            ' WaitFor's result is ignored here; it only pumps messages for the length of the
            ' pause.
            Dialogs.WaitFor(Function() paused.ElapsedMilliseconds > 1500)
            Assert.Equal("1", frm.lblTime.Text)
            MemoApp.Click(frm.btnPauseRec)
            ' After resuming, the recording finishes and is mailed. With minimize set, the window
            ' call appears in the log and the .wav is gone.
            Assert.True(Dialogs.WaitFor(Function() app.Outbox().Length = 1))
            Assert.Contains("ShowWindow 6", app.Phone())
            Assert.False(File.Exists(_VoiceName_ & ".wav"))
        End Using
    End Sub
End Class

''' <summary>
''' Drives the Config panel through fMain: each test fills the fields, clicks btnOK and then checks
''' the Work outbox, MemoMe's INI file and the dialog texts that Dialogs recorded. A valid setup
''' both mails a welcome note through the chosen account and writes the INI. A rejected setup leaves
''' the INI unwritten and shows a validation message.
''' </summary>
Public Class ConfigTests
    ''' <summary>
    ''' Only Work has a folder in the test store, so Nowhere and a bad address are rejected. Don't
    ''' Send is saved without any mail.
    ''' </summary>
    <Theory>
    <InlineData("Work", "me@example.com", True, True)>
    <InlineData("Don't Send", "me@example.com", True, False)>
    <InlineData("Nowhere", "me@example.com", False, False)>
    <InlineData("Work", "not an address", False, False)>
    Public Sub SaveSendsTheWelcomeMailThenWritesTheIni(ByVal account As String, ByVal email As String, ByVal saved As Boolean, ByVal mailed As Boolean)
        Using app As New MemoApp(Nothing)
            Dim frm As fMain = app.Form
            frm.txtEmail.Text = email
            frm.cmbHow2Send.Text = account
            frm.cmbRecordTime.Text = "60"
            frm.chkSoundCompress.Checked = True
            frm.chkMinimize.Checked = True
            MemoApp.Click(frm.btnOK)

            Dim outbox As String = Path.Combine(app.Store, "Work", "Outbox")
            Dim mails() As String = If(Directory.Exists(outbox), Directory.GetFiles(outbox, "*.eml"), {})
            Assert.Equal(If(mailed, 1, 0), mails.Length)
            If mailed Then Assert.Contains("Subject: Welcome to MemoMe", File.ReadAllText(mails(0)))
            Assert.Equal(saved, File.Exists(INIFileName))
            If saved Then
                Assert.Contains(app.Dialogs.Shown, Function(s) s.Contains("Parameters Verified & Saved"))
                ' The ten lines follow the order of MemoApp.Ini. The checked compress and minimize
                ' boxes become 1 in the seventh and eighth lines, and sound effects stay 0.
                Assert.Equal({email, "English", "0", "60", account, "0", "1", "1", "0", "0"}, File.ReadAllLines(INIFileName))
                ' Saving also sets RECORD_DURATION from the record time and, with compression on,
                ' gives VoiceName an .ogg ending.
                Assert.Equal(60, RECORD_DURATION)
                Assert.EndsWith("MemoMe.ogg", VoiceName)
            Else
                Assert.Contains(app.Dialogs.Shown, Function(s) s.Contains("Email Validation FAILED"))
            End If
        End Using
    End Sub

    <Fact>
    Public Sub FailedSaveKeepsTheIniAsItWas()
        ' Starts from a valid INI. Switching to an account without a folder and clicking OK must
        ' leave every line as it was.
        Using app As New MemoApp(MemoApp.Ini())
            Dim before() As String = File.ReadAllLines(INIFileName)
            app.Form.cmbHow2Send.Text = "Nowhere"
            app.Form.cmbRecordTime.Text = "90"
            MemoApp.Click(app.Form.btnOK)
            Assert.Equal(before, File.ReadAllLines(INIFileName))
        End Using
    End Sub

    <Fact>
    Public Sub EmptyFieldGetsTheFocusAndNothingIsSaved()
        ' Each empty field stops the save and takes the focus: the email first, then the record
        ' time once the email is filled.
        Using app As New MemoApp(Nothing)
            Dim frm As fMain = app.Form
            frm.txtEmail.Text = ""
            MemoApp.Click(frm.btnOK)
            Assert.Same(frm.txtEmail, frm.ActiveControl)
            frm.txtEmail.Text = "me@example.com"
            frm.cmbRecordTime.Text = ""
            MemoApp.Click(frm.btnOK)
            Assert.Same(frm.cmbRecordTime, frm.ActiveControl)
            Assert.False(File.Exists(INIFileName))
        End Using
    End Sub

    <Fact>
    Public Sub KeyboardButtonTogglesTheInputPanel()
        ' Two clicks on btnKB must bring InputPanel1 back to the state it started in.
        Using app As New MemoApp(MemoApp.Ini())
            Dim enabled As Boolean = app.Form.InputPanel1.Enabled
            MemoApp.Click(app.Form.btnKB)
            Assert.Equal(Not enabled, app.Form.InputPanel1.Enabled)
            MemoApp.Click(app.Form.btnKB)
            Assert.Equal(enabled, app.Form.InputPanel1.Enabled)
        End Using
    End Sub
End Class

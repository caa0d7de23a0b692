' A single form that records a voice memo, plays it back and emails it as an attachment through a
' Pocket Outlook account, with a toolbar that switches between Home, AutoPilot, Config, About and
' Info panels. Record and Play are toggles guarded by flgRECORD and flgPLAY, so only one runs at a
' time and sending or exiting waits until both are off. Each mode starts a one-second timer that
' counts up and, at the limit, calls the same toggle to stop. Settings are loaded once, on the
' first activation, and copied into the controls; the OK button writes them back.
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Runtime.InteropServices
Imports Microsoft.WindowsCE.Forms
Imports Microsoft.WindowsMobile.PocketOutlook
Public Class fMain
    ''' <summary>
    ''' Native ShowWindow from coredll, declared with its minimize command constant below.
    ''' </summary>
    Private Declare Function ShowWindow Lib "coredll.dll" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Integer
    Const SW_MINIMIZED = 6
    Dim RecTime As Integer = 0
    Dim PlayTime As Integer = 0
    Dim flgPLAY As Boolean = False
    Dim flgRECORD As Boolean = False
    Dim bPictureExists As Boolean = False
    ''' <summary>
    ''' Milliseconds the closing splash stays up in AppExit; it is compared against
    ''' Environment.TickCount differences.
    ''' </summary>
    Dim SplashTime As Integer = 3000
    ''' <summary>
    ''' Folder of the running assembly, taken from its CodeBase.
    ''' </summary>
    Dim appPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.GetName().CodeBase)
    Dim PlaySecs As Integer
    Dim RecSecs As Integer
    Dim AutoRecSecs As Integer
    Dim Paused As Boolean

    ''' <summary>
    ''' Ticks once a second while playing. When the count reaches PlayTime it calls the Play toggle,
    ''' which takes its stop branch because flgPLAY is still True. For example, with PlayTime = 5
    ''' playback stops on the fifth tick, and with PlayTime = 0 it stops on the first.
    ''' </summary>
    Private Sub TimerPlay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerPLAY.Tick
        PlaySecs += 1
        lblHTime.Text = PlaySecs.ToString
        If PlaySecs >= PlayTime Then
            TimerPLAY.Enabled = False
            btnPLAY_Click("", EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' The home-mode recording counterpart of the play timer. When RecSecs reaches RECORD_DURATION,
    ''' the call to Record finds flgRECORD True and stops the recording.
    ''' </summary>
    Private Sub TimerREC_Tick_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRECORD.Tick
        RecSecs += 1
        lblHTime.Text = RecSecs.ToString
        If RecSecs >= RECORD_DURATION Then
            TimerRECORD.Enabled = False
            btnRECORD_Click("", EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while playing or recording, or when there is no memo file. It hides the buttons
    ''' and shows the sand clock, then refreshes and pumps events so the busy state is painted
    ''' before the blocking send. On failure it asks to retry and loops back to Resend until a send
    ''' succeeds or the user cancels.
    ''' </summary>
    Private Sub MailMemo()
        Dim mRes As Boolean
        Dim strErr As String = ""
        mRes = False
        If (flgPLAY Or flgRECORD) Then Exit Sub
        If Not IO.File.Exists(VoiceName) Then Exit Sub

        btnSound()
        imgSandClock.Visible = True
        btnAPPEXIT.Visible = False
        btnRECORD.Visible = False
        btnPLAY.Visible = False
        btnSendMEMO.Visible = False
        Me.Refresh()
        Application.DoEvents()
Resend:
        mRes = Send()
        If mRes = False Then
            errSound()
            ' Any language other than "English" gets the Hebrew text here.
            If _cmbLanguage_ = "English" Then
                strErr = "Error Sending Memo" & vbNewLine & "Tap OK to retry"
            Else
                strErr = "תקלה במשלוח המזכר" & vbNewLine & "לנסיון חוזר הקש אישור"
            End If
            If Confirm(strErr) Then
                imgSandClock.Visible = True
                btnAPPEXIT.Visible = False
                btnRECORD.Visible = False
                btnPLAY.Visible = False
                btnSendMEMO.Visible = False
                Me.Refresh()
                Application.DoEvents()
                GoTo Resend

            End If
        End If

        imgSandClock.Visible = False
        btnAPPEXIT.Visible = True
        btnRECORD.Visible = True
        btnPLAY.Visible = True
        btnSendMEMO.Visible = True
        Me.Refresh()
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Attaches only the current voice file, clearing any earlier attachment first. On success it
    ''' deletes the file, so Play and MailMemo then find nothing and return at once.
    ''' </summary>
    Private Function Send() As Boolean
        Send = False
        OUTLOOK_API.AttachmentList.Items.Clear()
        OUTLOOK_API.AttachmentList.Items.Add(VoiceName)
        Send = SendMailMemo_OUTLOOK()
        If Send = True Then IO.File.Delete(VoiceName)
    End Function
    ''' <summary>
    ''' Start/stop toggle, refused while playing. The toolbar is disabled while recording, so
    ''' SelectedIndex is the same at stop as at start. The stop branch depends on this to restore
    ''' the Record button only in home mode.
    ''' </summary>
    Private Sub Record()

        If flgPLAY Then Exit Sub
        btnSound()

        If flgRECORD = False Then
            flgRECORD = True
            ToolbarControl1.Enabled = False
            ' Index 0 is the Home panel; any other index records through the AutoPilot counter and
            ' label.
            If ToolbarControl1.SelectedIndex = 0 Then
                If IO.File.Exists(VoiceName) Then
                    Dim strMsg As String
                    ' Here any language other than "Hebrew" gets the English text. Cancelling
                    ' undoes the flag and the toolbar lock before returning.
                    If _cmbLanguage_ = "Hebrew" Then
                        strMsg = "נמצא קובץ תזכורת שלא נשלח" & vbNewLine & _
                                        "נא לחץ [אישור] על מנת להקליט תזכורת חדשה או [ביטול] על מנת לחזור"
                    Else
                        strMsg = "There is an unsent Memo file." & vbNewLine & _
                                        "press [OK] to record a new Memo or [Cancel] to go back"
                    End If
                    If Confirm(strMsg) Then
                        IO.File.Delete(VoiceName)
                    Else
                        flgRECORD = False
                        ToolbarControl1.Enabled = True
                        Exit Sub
                    End If

                End If
                ' imgSaver holds the button's normal icon while the stop icon is shown. Play and
                ' Record share it, which works only because the two never run together.
                imgSaver.Image = btnRECORD.ImageDefault
                btnRECORD.ImageDefault = imgStop.Image
                btnRECORD.BackColor = Color.Gold
                btnRECORD.FocusedBackColor = Color.Gold
            End If

            RecTime = RECORD_DURATION
            'Start monitoring
            If ToolbarControl1.SelectedIndex = 0 Then
                TimerRECORD.Interval = 1000
                RecSecs = 0
                TimerRECORD.Enabled = True
                lblHTime.Text = "0"
                lblHTime.Visible = True
            Else
                TimerAutoPilot.Interval = 1000
                AutoRecSecs = 0
                TimerAutoPilot.Enabled = True
                lblTime.Text = "0"
                lblTime.Visible = True
            End If

            'Start recording
            StartRecording()
        Else
            flgRECORD = False
            lblHTime.Visible = False
            lblTime.Visible = False
            ToolbarControl1.Enabled = True
            'Stop the TimerRECORD
            TimerRECORD.Enabled = False
            TimerAutoPilot.Enabled = False
            StopRecording()
            If ToolbarControl1.SelectedIndex = 0 Then
                btnRECORD.ImageDefault = imgSaver.Image
                btnRECORD.BackColor = Color.Transparent
                btnRECORD.FocusedBackColor = Color.Transparent
            End If
        End If

    End Sub
    ''' <summary>
    ''' Start/stop toggle, refused while recording or when no memo file exists. The length comes
    ''' from OGG_Duration or WAV_Duration, chosen by SoundCompress, and becomes the tick count at
    ''' which TimerPLAY stops playback.
    ''' </summary>
    Private Sub Play()
        If flgRECORD Then Exit Sub
        If Not IO.File.Exists(VoiceName) Then Exit Sub
        btnSound()

        If flgPLAY = False Then
            flgPLAY = True
            ToolbarControl1.Enabled = False
            lblHTime.Visible = True
            lblHTime.Text = "0"
            imgSaver.Image = btnPLAY.ImageDefault
            btnPLAY.ImageDefault = imgStop.Image
            btnPLAY.BackColor = Color.Gold
            btnPLAY.FocusedBackColor = Color.Gold
            If SoundCompress Then
                PlayTime = OGG_Duration(VoiceName)
            Else
                PlayTime = WAV_Duration(VoiceName)
            End If
            TimerPLAY.Interval = 1000
            PlaySecs = 0
            TimerPLAY.Enabled = True

            'Start playing
            PlayMemo()
        Else
            flgPLAY = False
            ToolbarControl1.Enabled = True
            lblHTime.Visible = False
            btnPLAY.ImageDefault = imgSaver.Image
            btnPLAY.BackColor = Color.Transparent
            btnPLAY.FocusedBackColor = Color.Transparent

            'stop the TimerPLAY
            TimerPLAY.Enabled = False

            'Stop playing
            StopPlay()
        End If

    End Sub

    Private Sub btnPLAY_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPLAY.Click
        Play()
    End Sub
    Private Sub btnRECORD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRECORD.Click
        Record()
    End Sub
    Private Sub btnAPPEXIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAPPEXIT.Click
        AppExit()
    End Sub
    Private Sub btnSendMEMO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendMEMO.Click
        MailMemo()
    End Sub
    Private Sub ToolbarControl1_ItemEntered(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolbarControl1.ItemEntered
        Dim indx As Integer
        Dim formName As String
        indx = ToolbarControl1.SelectedIndex
        ' formName is read but not passed on; only the index drives the panel switch.
        formName = ToolbarControl1.Items(indx).Name
        Toolbar_Select(indx)
    End Sub

    Private Sub ToolbarControl1_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolbarControl1.SelectionChanged
        Dim indx As Integer
        indx = ToolbarControl1.SelectedIndex
        Toolbar_Select(indx)
    End Sub
    ''' <summary>
    ''' Shows and raises the panel for toolbar index 0 to 4; any other index leaves the panels
    ''' unchanged. The index is then written back into the toolbar, so calls from code also move the
    ''' selection.
    ''' </summary>
    Private Sub Toolbar_Select(ByVal indx As Integer)
        Select Case indx
            Case 0
                panelHome.Show()
                panelHome.BringToFront()
            Case 1
                panelAutoPilot.Show()
                panelAutoPilot.BringToFront()
            Case 2
                panelConfig.Show()
                panelConfig.BringToFront()
            Case 3
                panelAbout.Show()
                panelAbout.BringToFront()
            Case 4
                panelInfo.Show()
                panelInfo.BringToFront()
        End Select

        ToolbarControl1.SelectedIndex = indx
        Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Refused while recording or playing. With the minimize option it only hides the form.
    ''' Otherwise it shows the splash and spins for SplashTime milliseconds, pumping events so the
    ''' gong sound and the painting continue, before ending the application.
    ''' </summary>
    Private Sub AppExit()

        If flgRECORD Or flgPLAY Then Exit Sub
        'minimize window

        btnSound()
        If _chkMinimize_ Then
            PlayEmbeddedWAV("Doorbell.wav")
            Minimize(Me)
        Else
            Dim mTick As Double
            mTick = Environment.TickCount
            PlayEmbeddedWAV("Gong.wav")
            lblINFO.Text = "Thank You"
            panelToolbar.Visible = False
            panelSplash.Show()
            panelSplash.BringToFront()
            Application.DoEvents()

            Do
                Application.DoEvents()
            Loop Until (Environment.TickCount - mTick >= SplashTime)

            Application.Exit()
        End If

    End Sub

    ''' <summary>
    ''' The static Splash flag limits the setup to the first activation; later activations, such as
    ''' restoring from minimized, return at once.
    ''' </summary>
    Private Sub fMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim myTick As Double
        Static Splash As Boolean
        myTick = Environment.TickCount
        If Splash Then Exit Sub
        Splash = True
        panelToolbar.Visible = False
        panelSplash.Dock = DockStyle.Fill
        panelSplash.BringToFront()
        Me.Refresh()
        ' ResetFields fills the combos with defaults first, so the loaded INI values below
        ' overwrite them. Its later call at the end is a no-op because of its own static guard.
        ResetFields()
        If ChkINI() = False Then
            If _cmbLanguage_ = "English" Then
                MsgBox("INI file was not found" & vbNewLine & "You must setup your parameters first", MsgBoxStyle.Critical)
            Else
                MsgBox("קובץ פרמטרים לא נמצא" & vbNewLine & "יש להזין נתוני איתחול לפני תחילת השימוש", MsgBoxStyle.Critical)

            End If
            ' With no INI file the user is sent to the Config panel (index 2).
            Toolbar_Select(2)
        Else
            LoadINI()
            txtEmail.Text = _txtEmail_
            cmbLanguage.Text = _cmbLanguage_
            ChkSoundFX.Checked = _ChkSoundFX_
            cmbRecordTime.Text = _cmbRecordTime_
            cmbHow2Send.Text = _cmbHow2Send_
            chkAutoPilot.Checked = _chkAutoPilot_
            chkSoundCompress.Checked = _chkSoundCompress_
            chkMinimize.Checked = _chkMinimize_
            chkSubjectLine.Checked = _chkSubjectLine_
            chkPauseResume.Checked = _chkPauseResume_
            ' The AutoPilot setting decides the start panel: index 1 for AutoPilot, index 0 for
            ' Home.
            If _chkAutoPilot_ = True Then
                Toolbar_Select(1)
                'Autopilot
            Else
                Toolbar_Select(0)
            End If
        End If
        lblVersion.Text = AppVersion


        ResetFields()
        panelToolbar.Visible = True
        Application.DoEvents()
        PlayEmbeddedWAV("Splat.wav")
    End Sub
    ''' <summary>
    ''' Runs its body once per process because of the static AlreadyReset guard. This keeps the
    ''' Outlook account names from being added to cmbHow2Send again on later calls.
    ''' </summary>
    Private Sub ResetFields()

        Dim oSession As OutlookSession
        Dim i As Integer
        Static AlreadyReset As Boolean
        If AlreadyReset Then Exit Sub
        oSession = New OutlookSession
        For i = 0 To oSession.EmailAccounts.Count - 1
            cmbHow2Send.Items.Add(oSession.EmailAccounts(i).Name)
        Next
        oSession.Dispose()
        If cmbHow2Send.Items.Count > 0 Then cmbHow2Send.SelectedIndex = 0
        cmbLanguage.SelectedIndex = 0
        cmbRecordTime.SelectedIndex = 0

        panelInfo.Dock = DockStyle.Fill
        panelAbout.Dock = DockStyle.Fill
        panelConfig.Dock = DockStyle.Fill
        panelAutoPilot.Dock = DockStyle.Fill
        panelHome.Dock = DockStyle.Fill
        panelSplash.Hide()
        ' Centres the AutoPilot image on the form.
        imgAutoPilot.Top = (Me.Height / 2) - (imgAutoPilot.Height / 2)
        imgAutoPilot.Left = (Me.Width / 2) - (imgAutoPilot.Width / 2)
        ' Places each item 10 pixels above the toolbar. For example, a 268-pixel panel, a 20-pixel
        ' label and a 40-pixel toolbar give Top = 268 - 20 - 10 - 40 = 198.
        lblTime.Top = panelAutoPilot.Height - lblTime.Height - 10 - panelToolbar.Height
        lblHTime.Top = panelHome.Height - lblHTime.Height - 10 - panelToolbar.Height
        btnPauseRec.Top = panelAutoPilot.Height - btnPauseRec.Height - 10 - panelToolbar.Height
        AlreadyReset = True
    End Sub
    Private Sub btnKB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKB.Click
        ' Toggles the on-screen soft keyboard.
        InputPanel1.Enabled = Not (InputPanel1.Enabled)

    End Sub

    ''' <summary>
    ''' Checks the account, email, language and record-time fields in that order. The first empty
    ''' one gets focus and nothing is saved. Once all are filled, the values are copied into the
    ''' shared settings and written out with SaveINI.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If cmbHow2Send.Text = "" Then
            cmbHow2Send.Focus()
            Exit Sub
        End If
        If txtEmail.Text = "" Then
            txtEmail.Focus()
            Exit Sub
        End If
        If cmbLanguage.Text = "" Then
            cmbLanguage.Focus()
            Exit Sub
        End If
        If cmbRecordTime.Text = "" Then
            cmbRecordTime.Focus()
            Exit Sub
        End If

        _txtEmail_ = txtEmail.Text
        _cmbLanguage_ = cmbLanguage.Text
        _ChkSoundFX_ = ChkSoundFX.Checked
        _cmbRecordTime_ = cmbRecordTime.Text
        _cmbHow2Send_ = cmbHow2Send.Text
        _chkAutoPilot_ = chkAutoPilot.Checked
        _chkSoundCompress_ = chkSoundCompress.Checked
        _chkMinimize_ = chkMinimize.Checked
        _chkSubjectLine_ = chkSubjectLine.Checked
        _chkPauseResume_ = chkPauseResume.Checked
        SaveINI()
        ResetFields()

    End Sub

    ''' <summary>
    ''' The static AlreadyPressed flag alternates taps between start and stop. The first tap starts
    ''' recording through Record; the AutoPilot panel is showing, so the non-home branch runs. The
    ''' stop path must call Record before MailMemo: MailMemo returns at once while flgRECORD is
    ''' still True. After the send attempt the app exits or minimizes through AppExit.
    ''' </summary>
    Private Sub imgAutoPilot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgAutoPilot.Click
        Static AlreadyPressed As Boolean
        If AlreadyPressed = True Then
            lblTime.Visible = False
            btnPauseRec.Visible = False
            ' A pause still on ends with this recording, so the next one starts unpaused.
            Paused = False
            btnPauseRec.ImageDefault = ibPause.ImageDefault
            AlreadyPressed = False
            Record()


            imgAutoPilot.Image = imgBIGSandClock.Image
            Application.DoEvents()

            MailMemo()

            imgAutoPilot.Image = imgOriginal.Image

            AppExit()
            Exit Sub
        End If
        lblTime.Text = "0"
        lblTime.Visible = True
        ' The pause button is offered only when the pause/resume option is on.
        If _chkPauseResume_ = True Then btnPauseRec.Visible = True
        AlreadyPressed = True
        imgAutoPilot.Image = imgBigStop.Image
        Record()

    End Sub
    ''' <summary>
    ''' Counts AutoPilot seconds. At RECORD_DURATION it runs the same stop, send and exit path as a
    ''' second tap on the image, which also resets AlreadyPressed. This timer is off while paused,
    ''' so paused time is not counted.
    ''' </summary>
    Private Sub TimerAutoPilot_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAutoPilot.Tick

        AutoRecSecs += 1
        lblTime.Text = AutoRecSecs.ToString
        RecTime = RECORD_DURATION
        If AutoRecSecs >= RECORD_DURATION Then
            TimerAutoPilot.Enabled = False
            imgAutoPilot_Click("", EventArgs.Empty)
        End If

    End Sub

    ''' <summary>
    ''' Pauses or resumes the recorder and stops or restarts the AutoPilot counter together. The
    ''' button then shows the action the next tap will take, and Paused is flipped last to match.
    ''' </summary>
    Private Sub btnPauseRec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPauseRec.Click
        If Paused = False Then
            PauseRecording(True)
            TimerAutoPilot.Enabled = False
            btnPauseRec.ImageDefault = ibRec.ImageDefault
        Else
            PauseRecording(False)
            TimerAutoPilot.Enabled = True
            btnPauseRec.ImageDefault = ibPause.ImageDefault
        End If
        Paused = Not Paused
    End Sub

    ''' <summary>
    ''' Marks every key press as handled, so the character is not processed further by the text box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = True
    End Sub

End Class

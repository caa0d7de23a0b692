' Holds the app's settings as shared public fields, keeps them in a ten-line INI file beside the
' program, and records, plays and mails one voice memo file. LoadINI fills the fields and derives
' RECORD_DURATION, SoundCompress and VoiceName; recording and playback both use VoiceName, so
' LoadINI must run before either. SaveINI sends a welcome mail to check the account and address,
' rewrites the INI only if that send succeeds, then calls LoadINI again. RetVal and RetStr carry
' results back from SaveINI and the modal dialogs.
Option Explicit On
Imports System.IO
Module MemoMe_Module
  ''' <summary>
  ''' Folder that holds the file of the running assembly's first module; INIFileName and _VoiceName_
  ''' are built from it.
  ''' </summary>
  Public AppPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName)
  Public Const AppVersion As String = "V 1.6.0"
  Public INIFileName As String = AppPath & "\MemoMe.INI"

#Region "Variables"
  Public _VoiceName_ As String = AppPath & "\MemoMe"
  Public VoiceName As String = ""

  Public _txtEmail_ As String = ""
  Public _cmbLanguage_ As String = "English"
  Public _ChkSoundFX_ As Boolean = False
  Public _cmbRecordTime_ As String = ""
  Public _cmbHow2Send_ As String = ""
  Public _chkAutoPilot_ As Boolean = False
  Public _chkSoundCompress_ As Boolean = False
  Public _chkPauseResume_ As Boolean = False
  Public _chkMinimize_ As Boolean = False
  Public _chkSubjectLine_ As Boolean = False
  Public _SubjectLine_ As String = ""

  Public RECORD_DURATION As Integer = 30

  Public RetVal As Boolean = False
  Public RetStr As String = ""
  Public SoundCompress As Boolean = False

#End Region
#Region "SLEEP module"
  Public Sub Sleep(ByVal MilliSecs As Integer)
    System.Threading.Thread.Sleep(MilliSecs)
  End Sub
#End Region
#Region "AUDIO PLAYER"

  Private AudioStream As System.IO.Stream
  Dim m_ap As Renvaren.Audio.AudioPlayer
  Public Sub PlayMemo()
    ' Closes any earlier player first, so each call replays VoiceName from the start with only one
    ' player open.
    If m_ap IsNot Nothing Then m_ap.Close()
    m_ap = New Renvaren.Audio.AudioPlayer(True)
    m_ap.Open(VoiceName)
    m_ap.Volume = &HFDE8
    m_ap.Play()
  End Sub
  ''' <summary>
  ''' Needs a prior PlayMemo: m_ap is Nothing until then, and calling Stop on it would raise
  ''' NullReferenceException.
  ''' </summary>
  Public Sub StopPlay()
    m_ap.Stop()
    m_ap.Close()
  End Sub
#End Region
#Region "AUDIO RECORDER"
  Dim m_ar As Renvaren.Audio.AudioRecorder
  ''' <summary>
  ''' Each call opens a new recorder on VoiceName; the start cue plays before recording begins.
  ''' </summary>
  Public Sub StartRecording()
    PlayEmbeddedWAV("RecStart.wav")
    m_ar = New Renvaren.Audio.AudioRecorder(True)
    m_ar.Open(VoiceName, True)
    m_ar.Record()
  End Sub
  ''' <summary>
  ''' Op True pauses and then plays the end cue; Op False plays the start cue and resumes the same
  ''' recorder, so StartRecording must have run first.
  ''' </summary>
  Public Sub PauseRecording(ByVal Op As Boolean)
    If Op = True Then
      m_ar.Pause()
      PlayEmbeddedWAV("RecEnd.wav")
    Else
      PlayEmbeddedWAV("RecStart.wav")
      m_ar.Record()
    End If
  End Sub
  Public Sub StopRecording()
    m_ar.Close()
    PlayEmbeddedWAV("RecEnd.wav")
  End Sub
#End Region

#Region "OutLook"

  ''' <summary>
  ''' Mails the memo to the user's own address through the account named in _cmbHow2Send_, with
  ''' whatever paths OUTLOOK_API.AttachmentList holds. A subject typed in the subject dialog wins;
  ''' an empty one falls back to the date and time. Only the body depends on the language. Result
  ''' boxes are off, so the caller gets just the send result.
  ''' </summary>
  Public Function SendMailMemo_OUTLOOK() As Boolean
    Dim TheSubject, MyMsg As String
    TheSubject = ""
    MyMsg = ""
    If _chkSubjectLine_ Then
      TheSubject = GetSubjectLine()
    End If
    If _cmbLanguage_ = "English" Then
      If TheSubject = "" Then TheSubject = "MemoMe - " & Format(Now, "Short Date") & " - " & Format(Now, "hh:mm:ss")
      MyMsg = "MemoMe - Voice Memo to myself" & vbCrLf & "Powered by Example Software" & vbCrLf & "www.vendor.example"
    Else
      If TheSubject = "" Then TheSubject = "MemoMe - " & Format(Now, "Short Date") & " - " & Format(Now, "hh:mm:ss")
      MyMsg = "MemoMe - מזכרים קוליים" & vbCrLf & "מבית חברת תוכנה לדוגמה" & vbCrLf & "www.vendor.example"
    End If
    ' The address is passed as both recipient name and address, with no CC or BCC.
    Return OutlookSendMail(_cmbHow2Send_, _txtEmail_, _txtEmail_, "", "", TheSubject, MyMsg & vbCrLf, MemoMe.OUTLOOK_API.AttachmentList, False, False)
  End Function

  Public Function ChkINI() As Boolean
    If File.Exists(INIFileName) Then Return True Else Return False
  End Function

  ''' <summary>
  ''' Returns False when the file is missing or any read fails, True otherwise. Lines are read in
  ''' the order SaveINI writes them; a missing line reads as Nothing, which makes a flag False.
  ''' </summary>
  Public Function LoadINI() As Boolean
    If Not File.Exists(MemoMe.INIFileName) Then
      Exit Function
    End If
    Dim s As IO.StreamReader = Nothing
    Try
      s = File.OpenText(MemoMe.INIFileName)
      _txtEmail_ = s.ReadLine
      _cmbLanguage_ = s.ReadLine
      _ChkSoundFX_ = IIf(s.ReadLine = "1", True, False)
      _cmbRecordTime_ = s.ReadLine
      _cmbHow2Send_ = s.ReadLine
      _chkAutoPilot_ = IIf(s.ReadLine = "1", True, False)
      _chkSoundCompress_ = IIf(s.ReadLine = "1", True, False)
      _chkMinimize_ = IIf(s.ReadLine = "1", True, False)
      _chkSubjectLine_ = IIf(s.ReadLine = "1", True, False)
      _chkPauseResume_ = IIf(s.ReadLine = "1", True, False)
      ' RECORD_DURATION and VoiceName change only after all ten lines are read; a non-numeric
      ' record time throws here, leaving the earlier fields updated and the derived ones
      ' unchanged. For example, a seventh line of "1" sets VoiceName to the app folder plus
      ' \MemoMe.ogg.
      RECORD_DURATION = CInt(_cmbRecordTime_)
      SoundCompress = _chkSoundCompress_
      If SoundCompress Then
        VoiceName = _VoiceName_ & ".ogg"
      Else
        VoiceName = _VoiceName_ & ".wav"
      End If
      s.Close()
    Catch ex As Exception
      If s IsNot Nothing Then s.Close()
      If _cmbLanguage_ = "English" Then
        MsgBox("Error Loading INI" & vbCrLf & ex.Message)
      Else
        MsgBox("שגיאה בטעינת פרמטרים" & vbCrLf & ex.Message)
      End If
      Exit Function
    End Try
    Return True
  End Function

  ''' <summary>
  ''' Returns 0 for a missing file. The result is the RIFF chunk size divided by vSamplesPerSec *
  ''' vBlockAlign (the bytes per second) and rounded by CLng. For example, 1,280,036 / (8000 * 2)
  ''' gives 80.
  ''' </summary>
  Public Function WAV_Duration(ByVal MediaFN As String) As Long
    Dim vDataLen As Long, vSamplesPerSec As Long
    Dim vBlockAlign As Integer
    Dim chk() As Char = New Char(4) {}
    If Not IO.File.Exists(MediaFN) Then
      Return 0
    End If
    ' Reads fixed header offsets, so it expects the fmt chunk directly after WAVE.
    Dim fs As New IO.FileStream(MediaFN, IO.FileMode.Open, IO.FileAccess.Read)
    Dim r As New IO.BinaryReader(fs)
    Try
      chk = r.ReadChars(4)            'RIFF
      vDataLen = r.ReadInt32()
      ' The RIFF chunk size counts every byte after the first eight, header included, and is the
      ' byte count divided later.
      WAV_Duration = vDataLen
      chk = r.ReadChars(4)            'WAVE
      chk = r.ReadChars(4)            'fmt_
      vDataLen = r.ReadInt32()        'Sub Chuck2 Size
      vDataLen = r.ReadInt16()        'wFormatTag
      vDataLen = r.ReadInt16()        'nChanels
      vDataLen = r.ReadInt32()        'nSamplesPerSec
      vSamplesPerSec = vDataLen
      ' Two 16-bit reads skip the 32-bit average-bytes field so the next read lands on
      ' nBlockAlign.
      vDataLen = r.ReadInt16()        'nAvgBytesPerSec: low word
      vDataLen = r.ReadInt16()        'nAvgBytesPerSec: high word
      vDataLen = r.ReadInt16()        'nBlockAlign
      vBlockAlign = vDataLen

    Finally
      r.Close()
      fs.Close()
    End Try
    ' The division is done in Double; CLng rounds half to even, so 2.5 seconds gives 2.
    WAV_Duration = CLng(WAV_Duration / (vSamplesPerSec * vBlockAlign))
  End Function

  ''' <summary>
  ''' Opens the file with the Ogg decoder and divides its TotalTime by 1000, rounding half to even;
  ''' a TotalTime of 80,400 gives 80.
  ''' </summary>
  Public Function OGG_Duration(ByVal MediaFN As String) As Long
    Dim player As New Renvaren.Audio.AudioDecoderOgg
    Dim file As New IO.FileStream(MediaFN, IO.FileMode.Open)
    player.Open(file)
    OGG_Duration = CInt(Math.Round(CDec(player.Properties.TotalTime) / 1000))
    player.Dispose()
    file.Close()
  End Function

#End Region

#Region "Buttons & WAV FILES"
  Public Sub btnSound()
    PlayEmbeddedWAV("Tick.wav")
  End Sub
  Public Sub errSound()
    PlayEmbeddedWAV("Error.wav")
  End Sub

  ''' <summary>
  ''' Clearing the attachment list keeps the welcome mail bare and also empties what
  ''' SendMailMemo_OUTLOOK would attach. Choosing Don't Send skips the mail; otherwise the send
  ''' result decides whether the settings are saved.
  ''' </summary>
  Public Sub SaveINI()
    Dim SendOK As Boolean = False
    OUTLOOK_API.AttachmentList.Items.Clear()
    If _cmbHow2Send_ = "Don't Send" Then
      SendOK = True
    Else
      If _cmbLanguage_ = "English" Then
        SendOK = OutlookSendMail(_cmbHow2Send_, "MemoMe", _txtEmail_, "", "", "Welcome to MemoMe", "MemoMe - Voice Memo 2 Myself Welcome Notice", OUTLOOK_API.AttachmentList, False, False)
      Else
        SendOK = OutlookSendMail(_cmbHow2Send_, "MemoMe", _txtEmail_, "", "", "ברוכים הבאים ל MemoMe", "MemoMe - Voice Memo 2 Myself Welcome Notice", OUTLOOK_API.AttachmentList, False, False)
      End If
    End If
    If SendOK Then
      If File.Exists(INIFileName) Then
        File.Delete(INIFileName)
      End If
      ' Writes the ten lines in the exact order LoadINI reads them; flags become "1" or "0".
      Dim sw As StreamWriter = File.CreateText(INIFileName)
      sw.WriteLine(_txtEmail_)
      sw.WriteLine(_cmbLanguage_)
      sw.WriteLine(IIf(_ChkSoundFX_, "1", "0"))
      sw.WriteLine(_cmbRecordTime_)
      sw.WriteLine(_cmbHow2Send_)
      sw.WriteLine(IIf(_chkAutoPilot_, "1", "0"))
      sw.WriteLine(IIf(_chkSoundCompress_, "1", "0"))
      sw.WriteLine(IIf(_chkMinimize_, "1", "0"))
      sw.WriteLine(IIf(_chkSubjectLine_, "1", "0"))
      sw.WriteLine(IIf(_chkPauseResume_, "1", "0"))
      sw.Flush()
      sw.Close()
      ' Reloading refreshes RECORD_DURATION, SoundCompress and VoiceName from the file just
      ' written.
      LoadINI()
      PlayEmbeddedWAV("Alarm2.wav")
      If _cmbLanguage_ = "English" Then
        MsgBox("Parameters Verified & Saved", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Save Parameters")
      Else
        MsgBox("פרמטרים נשמרו בהצלחה", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxRight, "שמירת פרמטרים")
      End If
      ' RetVal tells the caller whether the save happened; Confirm returns the same shared field.
      RetVal = True
    Else
      PlayEmbeddedWAV("Error.wav")
      If _cmbLanguage_ = "English" Then
        MsgBox("Email Validation FAILED" & vbCrLf & "Please check the data you entered and try again", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Error")
      Else
        MsgBox("אימות דואר אלקטרוני נכשל" & vbCrLf & "נא בדוק את הנתונים ונסה שנית", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "שגיאה")
      End If
      RetVal = False
    End If
  End Sub

  ''' <summary>
  ''' Every sound cue in the module goes through here; with _ChkSoundFX_ off it does nothing.
  ''' </summary>
  Public Sub PlayEmbeddedWAV(ByVal WavName As String)
    If _ChkSoundFX_ = True Then
      Call PlayEmbeddedResource.PlayWAV.PlayWavResource(WavName)
    End If
  End Sub

  ''' <summary>
  ''' Shows the modal confirm form, right-aligned for Hebrew, and returns whatever RetVal holds once
  ''' it closes.
  ''' </summary>
  Public Function Confirm(ByVal Msg) As Boolean
    Dim frm As New frmConfirm
    If _cmbLanguage_ = "Hebrew" Then
      frm.lblMSG.TextAlign = ContentAlignment.TopRight
      frm.lblMSG.Text = CStr(Msg)
    Else
      frm.lblMSG.TextAlign = ContentAlignment.TopLeft
      frm.lblMSG.Text = CStr(Msg)
    End If
    frm.ShowDialog()
    Return RetVal
  End Function

  ''' <summary>
  ''' Returns whatever RetStr holds once the modal subject form closes.
  ''' </summary>
  Public Function GetSubjectLine() As String
    Dim frm As New frmSubjectLine
    frm.ShowDialog()
    Return RetStr
  End Function
#End Region
#Region "Minimize WINDOW"
  Private Declare Function ShowWindow Lib "coredll.dll" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Int32
  Private Const SW_MINIMIZED As Integer = 6
  Public Sub Minimize(ByVal frm As Form)
    ShowWindow(frm.Handle, SW_MINIMIZED)
  End Sub
#End Region
End Module

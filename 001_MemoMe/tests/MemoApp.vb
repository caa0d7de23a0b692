Imports System.Reflection

''' <summary>
''' Starts fMain as the program does: a mail store with the account "Work", the phone's log, the
''' settings file given, and a Dialogs that answers what comes up.
''' </summary>
Public Class MemoApp
    Implements IDisposable

    Public Form As fMain
    Public Dialogs As Dialogs
    ''' <summary>
    ''' Store and Log take fresh names from a new GUID, so every MemoApp writes to its own mail
    ''' store and phone log under the temp folder.
    ''' </summary>
    Public Store As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Public Log As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".log")
    ''' <summary>
    ''' Phone maps a logged sound back to one of these names by resource size, trying them in this
    ''' order.
    ''' </summary>
    Private Shared ReadOnly Cues() As String = {"RecStart", "RecEnd", "Tick", "Error", "Alarm2", "Sonar", "Doorbell", "Gong", "Splat"}

    ''' <summary>
    ''' Set-up order matters. The store, environment and files are prepared and the shared settings
    ''' are reset before fMain is created. Dialogs also starts before Form.Show, so dialogs raised
    ''' while the form loads get answered. Without an answer, each modal form is simply closed.
    ''' </summary>
    Public Sub New(ByVal ini As String(), Optional ByVal answer As Action(Of Form) = Nothing)
        Directory.CreateDirectory(Path.Combine(Store, "Work"))
        ' These variables point the code under test at this instance's store and log.
        Environment.SetEnvironmentVariable("POCKETOUTLOOK_STORE", Store)
        Environment.SetEnvironmentVariable("COREDLL_LOG", Log)
        ' Any INI or memo left by an earlier test is deleted. Passing Nothing for ini reproduces a
        ' first start.
        If File.Exists(INIFileName) Then File.Delete(INIFileName)
        If ini IsNot Nothing Then File.WriteAllLines(INIFileName, ini)
        For Each memo As String In {_VoiceName_ & ".wav", _VoiceName_ & ".ogg"}
            If File.Exists(memo) Then File.Delete(memo)
        Next
        ' These shared values would otherwise carry over from the previous test.
        _cmbLanguage_ = "English"
        _ChkSoundFX_ = False
        Dialogs = New Dialogs(If(answer, Sub(frm) frm.Close()))
        Form = New fMain
        Form.Show()
        ' Returns only once lblVersion shows AppVersion, and fails the test if that takes longer
        ' than WaitFor's ten seconds.
        Assert.True(Dialogs.WaitFor(Function() Form.lblVersion.Text = AppVersion))
    End Sub

    ''' <summary>
    ''' The ten lines of MemoMe.INI, flags as True or False.
    ''' </summary>
    Public Shared Function Ini(Optional ByVal account As String = "Work", Optional ByVal language As String = "English",
                               Optional ByVal soundFX As Boolean = False, Optional ByVal recordTime As String = "30",
                               Optional ByVal autoPilot As Boolean = False, Optional ByVal compress As Boolean = False,
                               Optional ByVal minimize As Boolean = False, Optional ByVal subjectLine As Boolean = False,
                               Optional ByVal pauseResume As Boolean = False) As String()
        ' Line order: email, language, sound effects, record time, account, auto-pilot,
        ' compression, minimize, subject line, pause/resume.
        Return {"me@example.com", language, Flag(soundFX), recordTime, account, Flag(autoPilot), Flag(compress), Flag(minimize), Flag(subjectLine), Flag(pauseResume)}
    End Function

    Private Shared Function Flag(ByVal value As Boolean) As String
        Return If(value, "1", "0")
    End Function

    ''' <summary>
    ''' The lines the phone noted, cues by name: "PlaySound Gong", "ShowWindow 6".
    ''' </summary>
    Public Function Phone() As List(Of String)
        Dim lines As New List(Of String)
        If Not File.Exists(Log) Then Return lines
        For Each line As String In File.ReadAllLines(Log)
            ' A PlaySound line's second field is a byte count, matched against the embedded cue
            ' sizes; with no match the name is left empty. Any other line is read as ShowWindow
            ' with its value in the third field.
            Dim parts() As String = line.Split(" "c)
            If parts(0) = "PlaySound" Then
                lines.Add("PlaySound " & Cues.FirstOrDefault(Function(cue) CueSize(cue) = CInt(parts(1))))
            Else
                lines.Add("ShowWindow " & parts(2))
            End If
        Next
        Return lines
    End Function

    Private Shared Function CueSize(ByVal cue As String) As Integer
        ' The resource name is MemoMe. plus the cue plus .wav, for example MemoMe.Gong.wav.
        Using stream As Stream = GetType(fMain).Assembly.GetManifestResourceStream("MemoMe." & cue & ".wav")
            Return CInt(stream.Length)
        End Using
    End Function

    ''' <summary>
    ''' Clicks a control as the user's tap does.
    ''' </summary>
    Public Shared Sub Click(ByVal ctl As Control)
        ' Calls the protected OnClick through reflection, so Click is raised without mouse input.
        ' Its handlers, including ones that open modal dialogs, run before this returns.
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctl, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Taps toolbar item index.
    ''' </summary>
    Public Sub Toolbar(ByVal index As Integer)
        ' The tap lands at x = index*48+10, y = 10, so index 2 lands at x = 106.
        Dim tap As New MouseEventArgs(MouseButtons.Left, 1, index * 48 + 10, 10, 0)
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Form.ToolbarControl1, {tap})
        ' Pumps messages once, so work queued by the toolbar runs before the test checks.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The mails in the outbox of an account.
    ''' </summary>
    Public Function Outbox(Optional ByVal account As String = "Work") As String()
        Dim folder As String = Path.Combine(Store, account, "Outbox")
        ' Returns the mail texts rather than their paths, and an empty array when the account has
        ' no outbox yet.
        Return If(Directory.Exists(folder), Directory.GetFiles(folder, "*.eml").Select(Function(f) File.ReadAllText(f)).ToArray(), New String() {})
    End Function

    ''' <summary>
    ''' The bytes of a mail's attachment, from its base64 part.
    ''' </summary>
    Public Shared Function Attachment(ByVal mail As String, ByVal name As String) As Byte()
        ' Matches name= with an optional quote and the escaped file name, skips lazily to the
        ' first blank line, and captures the base64 block after it. Line breaks are stripped
        ' before decoding.
        Dim part As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(mail, "name=""?" & Text.RegularExpressions.Regex.Escape(name) & "[\s\S]*?\r?\n\r?\n([A-Za-z0-9+/=\r\n]+)")
        Assert.True(part.Success, "no attachment " & name)
        Return Convert.FromBase64String(part.Groups(1).Value.Replace(vbCr, "").Replace(vbLf, ""))
    End Function

    ''' <summary>
    ''' Gives the microphone a WAV of a 440 Hz tone, 16-bit mono at 8000 Hz.
    ''' </summary>
    Public Shared Function Microphone(ByVal seconds As Integer) As String
        Dim mic As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".wav")
        Using writer As New BinaryWriter(File.Create(mic))
            ' Two seconds gives 16000 samples and 32000 data bytes. The RIFF size is then 32036,
            ' because 36 header bytes follow RIFF's size field before the data.
            Dim samples As Integer = 8000 * seconds
            writer.Write(Text.Encoding.ASCII.GetBytes("RIFF")) : writer.Write(36 + samples * 2)
            writer.Write(Text.Encoding.ASCII.GetBytes("WAVEfmt ")) : writer.Write(16) : writer.Write(CShort(1)) : writer.Write(CShort(1))
            ' Sample rate 8000, byte rate 16000 (two bytes per sample), block align 2, 16 bits.
            writer.Write(8000) : writer.Write(16000) : writer.Write(CShort(2)) : writer.Write(CShort(16))
            writer.Write(Text.Encoding.ASCII.GetBytes("data")) : writer.Write(samples * 2)
            For i As Integer = 0 To samples - 1
                ' Each sample is a 440 Hz sine of amplitude 8000, well inside the 16-bit range.
                writer.Write(CShort(8000 * Math.Sin(2 * Math.PI * 440 * i / 8000)))
            Next
        End Using
        ' The path stays in the environment after return, so later MemoApps in the same run keep
        ' this microphone until it is replaced or cleared.
        Environment.SetEnvironmentVariable("RENVAREN_AUDIO_IN", mic)
        Return mic
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The dialog timer is stopped before the form is disposed.
        Dialogs.Dispose()
        Form.Dispose()
    End Sub
End Class

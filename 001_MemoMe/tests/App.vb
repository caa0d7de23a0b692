Imports System.Reflection

''' <summary>
''' Starts fMain as the program does: a mail store with the account "Work", the phone's log, the
''' settings file given, and a Dialogs that answers what comes up.
''' </summary>
Public Class App
    Implements IDisposable

    Public Form As fMain
    Public Dialogs As Dialogs
    Public Store As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Public Log As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".log")
    Private Shared ReadOnly Cues() As String = {"RecStart", "RecEnd", "Tick", "Error", "Alarm2", "Sonar", "Doorbell", "Gong", "Splat"}

    Public Sub New(ByVal ini As String(), Optional ByVal answer As Action(Of Form) = Nothing)
        Directory.CreateDirectory(Path.Combine(Store, "Work"))
        Environment.SetEnvironmentVariable("POCKETOUTLOOK_STORE", Store)
        Environment.SetEnvironmentVariable("COREDLL_LOG", Log)
        If File.Exists(INIFileName) Then File.Delete(INIFileName)
        If ini IsNot Nothing Then File.WriteAllLines(INIFileName, ini)
        For Each memo As String In {_VoiceName_ & ".wav", _VoiceName_ & ".ogg"}
            If File.Exists(memo) Then File.Delete(memo)
        Next
        _cmbLanguage_ = "English"
        _ChkSoundFX_ = False
        Dialogs = New Dialogs(If(answer, Sub(frm) frm.Close()))
        Form = New fMain
        Form.Show()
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
        Using stream As Stream = GetType(fMain).Assembly.GetManifestResourceStream("MemoMe." & cue & ".wav")
            Return CInt(stream.Length)
        End Using
    End Function

    ''' <summary>
    ''' Clicks a control as the user's tap does.
    ''' </summary>
    Public Shared Sub Click(ByVal ctl As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctl, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Taps toolbar item index.
    ''' </summary>
    Public Sub Toolbar(ByVal index As Integer)
        Dim tap As New MouseEventArgs(MouseButtons.Left, 1, index * 48 + 10, 10, 0)
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Form.ToolbarControl1, {tap})
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dialogs.Dispose()
        Form.Dispose()
    End Sub
End Class

''' <summary>
''' Plays every embedded cue and checks that the phone log holds them only when sound effects are
''' on, after the start-up Splat.
''' </summary>
Public Class SoundTests
    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub CuesPlayOnlyWithSoundEffects(ByVal soundFX As Boolean)
        Using app As New MemoApp(MemoApp.Ini(soundFX:=soundFX))
            Dim cues() As String = {"RecStart", "RecEnd", "Tick", "Error", "Alarm2", "Sonar", "Doorbell", "Gong", "Splat"}
            For Each cue As String In cues
                PlayEmbeddedWAV(cue & ".wav")
            Next
            ' the last cue plays on from memory while the collector runs
            GC.Collect()
            Dim garbage As New List(Of Byte())
            ' About 8 MB, in 8000 arrays of 1001 bytes, to keep the collector busy while the sound
            ' plays.
            For i As Integer = 1 To 8000
                garbage.Add(New Byte(1000) {})
            Next
            Threading.Thread.Sleep(300)
            Dim expected = If(soundFX, {"Splat"}.Concat(cues).Select(Function(cue) "PlaySound " & cue).ToArray(), New String() {})
            Assert.Equal(expected, app.Phone().ToArray())
        End Using
    End Sub
End Class

Imports System
Imports System.IO
Imports System.Reflection      
Imports System.Media   

Namespace PlayEmbeddedResource
Public Class PlayWAV
  Public Const SND_ASYNC As Integer = &H1
  Public Const SND_MEMORY As Integer = &H4
  Public Declare Function PlaySound Lib "coredll.dll" (ByVal data As IntPtr, ByVal hMod As IntPtr, ByVal dwFlags As Integer) As Boolean
  ' The image of the sound now playing, pinned until the next sound stops it.
  Private Shared m_hPlaying As GCHandle

  Public Shared Sub PlayWavResource(ByVal wav As String)
    Dim myAssembly As [Assembly]
    Dim myStream As Stream
    Dim sAsmName As String = Assembly.GetExecutingAssembly().GetName().Name
    myAssembly = Assembly.GetExecutingAssembly()
    ' The resource name is the assembly name plus the file name, for example
    ' "<assembly>.Tick.wav". A missing resource makes CanRead throw, and the empty Catch turns
    ' that into silence.
    myStream = myAssembly.GetManifestResourceStream(sAsmName & "." & wav)
    Try
      If myStream.CanRead() Then
        Dim buffer(CInt(myStream.Length)) As Byte
        myStream.Read(buffer, 0, Int(myStream.Length))
        myStream.Close()
        ' SND_MEMORY plays from the byte image. SND_ASYNC returns at once, so later code runs
        ' while the sound plays from the image: it stays pinned until the next PlaySound, which
        ' stops this sound, has returned.
        Dim hPlayed As GCHandle = m_hPlaying
        m_hPlaying = GCHandle.Alloc(buffer, GCHandleType.Pinned)
        PlaySound(m_hPlaying.AddrOfPinnedObject(), System.IntPtr.Zero, SND_ASYNC Or SND_MEMORY)
        If hPlayed.IsAllocated Then hPlayed.Free()
      End If
    Catch ex As Exception
    End Try
  End Sub
End Class
End Namespace

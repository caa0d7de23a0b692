Imports System.Reflection

''' <summary>
''' Answers the modal dialogs a test opens: a timer on the test's thread hands each modal form to
''' the test's answer and keeps the texts it showed.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Private WithEvents m_timer As New Timer With {.Interval = 100}
    Private m_answer As Action(Of Form)
    Public Shown As New List(Of String)

    Public Sub New(ByVal answer As Action(Of Form))
        m_answer = answer
        m_timer.Start()
    End Sub

    ''' <summary>
    ''' Closes whatever dialog comes up.
    ''' </summary>
    Public Shared Function CloseAll() As Dialogs
        Return New Dialogs(Sub(frm) frm.Close())
    End Function

    Private Sub m_timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_timer.Tick
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If frm.Modal AndAlso frm.Visible Then
                Shown.Add(TextsOf(frm))
                m_answer(frm)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The caption, the texts of its controls and the strings it holds (a message box keeps its message in a field).
    ''' </summary>
    Private Shared Function TextsOf(ByVal frm As Form) As String
        Dim texts As New List(Of String) From {frm.Text}
        For Each ctl As Control In frm.Controls
            texts.Add(ctl.Text)
        Next
        For Each fld As FieldInfo In frm.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            If fld.FieldType Is GetType(String) Then texts.Add(CStr(fld.GetValue(frm)))
        Next
        Return String.Join(vbLf, texts)
    End Function

    ''' <summary>
    ''' Pumps messages until the condition holds or the time runs out.
    ''' </summary>
    Public Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal millis As Integer = 10000) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until condition()
            If sw.ElapsedMilliseconds > millis Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Stop()
        m_timer.Dispose()
    End Sub
End Class

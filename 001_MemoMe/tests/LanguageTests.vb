''' <summary>
''' Checks that the confirm and subject dialogs follow the configured language, and that the subject
''' dialog returns what was typed. Each test answers the dialogs with its own Dialogs.
''' </summary>
Public Class LanguageTests
    <Theory>
    <InlineData("English", ContentAlignment.TopLeft, HorizontalAlignment.Left, "Memo Subject Line")>
    <InlineData("Hebrew", ContentAlignment.TopRight, HorizontalAlignment.Right, "שורת נושא למזכר")>
    Public Sub DialogsTakeTheLanguagesTextAndAlignment(ByVal language As String, ByVal confirmAlign As ContentAlignment, ByVal subjectAlign As HorizontalAlignment, ByVal subjectLabel As String)
        Dim seen As New List(Of Object)
        Using app As New MemoApp(MemoApp.Ini(language:=language))
            ' The default helper is disposed first; otherwise its timer would also close the
            ' dialogs this answer has to inspect.
            app.Dialogs.Dispose()
            ' The answer records the confirm label's alignment and clicks OK, then records the
            ' subject box's alignment and caption and cancels. So Confirm returns True and
            ' GetSubjectLine returns an empty string.
            Using dlg As New Dialogs(Sub(frm)
                                         If TypeOf frm Is frmConfirm Then
                                             seen.Add(CType(frm, frmConfirm).lblMSG.TextAlign)
                                             MemoApp.Click(CType(frm, frmConfirm).btnOK)
                                         Else
                                             Dim subject As frmSubjectLine = CType(frm, frmSubjectLine)
                                             seen.AddRange({subject.txtMemoSubject.TextAlign, subject.lblMSG.Text})
                                             MemoApp.Click(subject.btnCANCEL)
                                         End If
                                     End Sub)
                Assert.True(Confirm("?"))
                Assert.Equal("", GetSubjectLine())
            End Using
        End Using
        ' Confirm is asked before GetSubjectLine, so the confirm alignment comes first in the
        ' list.
        Assert.Equal(New Object() {confirmAlign, subjectAlign, subjectLabel}, seen.ToArray())
    End Sub

    <Fact>
    Public Sub SubjectDialogShowsTheKeyboardAndReturnsTheText()
        Dim keyboard As New List(Of Boolean)
        Using app As New MemoApp(MemoApp.Ini())
            app.Dialogs.Dispose()
            ' Records the keyboard state three times: as the dialog opens, after btnKB and after
            ' OK. The expected states are on, then off, and still off once the text is accepted.
            Using dlg As New Dialogs(Sub(frm)
                                         Dim subject As frmSubjectLine = CType(frm, frmSubjectLine)
                                         keyboard.Add(subject.InputPanel1.Enabled)
                                         MemoApp.Click(subject.btnKB)
                                         keyboard.Add(subject.InputPanel1.Enabled)
                                         subject.txtMemoSubject.Text = "Groceries"
                                         MemoApp.Click(subject.btnOK)
                                         keyboard.Add(subject.InputPanel1.Enabled)
                                     End Sub)
                Assert.Equal("Groceries", GetSubjectLine())
            End Using
        End Using
        Assert.Equal({True, False, False}, keyboard.ToArray())
    End Sub
End Class

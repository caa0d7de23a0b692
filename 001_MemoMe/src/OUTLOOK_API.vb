' Builds a Pocket Outlook email from plain strings and submits it through a named account,
' returning True only if no step threw. Callers put attachment file paths into the shared
' AttachmentList and clear it themselves. A success or failure box in English or Hebrew appears
' only when ShowMsgs is set. GetOutlookContact shows the contact chooser and hands back the
' dialog.
Imports System
Imports Microsoft.WindowsMobile.PocketOutlook
Imports Microsoft.WindowsMobile.Forms
Module OUTLOOK_API
  Private Const h_TitleSuccess As String = "הצלחה"
  Private Const e_TitleSuccess As String = "Success"
  Private Const h_TitleFail As String = "כישלון"
  Private Const e_TitleFail As String = "Failure"
  Private Const h_Success As String = _
          "ההודעה הועברה למשלוח בהצלחה" & vbCrLf & _
          "ההודעה תישלח בעת ביצוע שלח/קבל"
  Private Const e_Success As String = _
          "Message submitted SUCCESSFULLY" & vbCrLf & _
          "Your message will be sent next time you Send/Recv"
  Private Const h_Fail As String = _
          "כישלון בהעברת ההודעה למשלוח" & vbCrLf & _
          "ההודעה לא הועברה למשלוח"
  Private Const e_Fail As String = _
          "Message submission FAILED" & vbCrLf & _
          "Your message was not submitted to outbox"
  ''' <summary>
  ''' Used only as a list of attachment paths: each item's ToString is a file path, and empty
  ''' entries are skipped.
  ''' </summary>
  Public AttachmentList As New ListBox
  Public Function OutlookSendMail(ByVal AccountName As String, ByVal Name As String, ByVal MsgTO As String, ByVal MsgCC As String, ByVal MsgBCC As String, ByVal Subject As String, ByVal BodyText As String, ByVal AttachList As ListBox, ByVal HebrewMsgs As Boolean, ByVal ShowMsgs As Boolean) As Boolean
    'Reference : http://www.atmob.com/en/docs/pocketoutlook_en.htm
    Dim m_mail As New EmailMessage()
    Dim RetVal As Boolean = True
    Dim MsgText, MsgTitle As String
    MsgText = "" : MsgTitle = ""
    Dim I As Integer = 0 : Dim Att As String = ""
    Try
      ' An empty address leaves that field out; every recipient gets the same display Name.
      If MsgTO.Length > 0 Then
        m_mail.To.Add(New Recipient(Name, MsgTO))
      End If
      If MsgCC.Length > 0 Then
        m_mail.CC.Add(New Recipient(Name, MsgCC))
      End If
      If MsgBCC.Length > 0 Then
        m_mail.Bcc.Add(New Recipient(Name, MsgBCC))
      End If
      m_mail.Subject = Subject
      m_mail.BodyText = BodyText
      For I = 0 To AttachList.Items.Count - 1
        Att = AttachList.Items(I).ToString
        If Att <> "" Then m_mail.Attachments.Add(New Attachment(Att))
      Next
      ' Any exception while building or sending sets RetVal False and keeps its message for the
      ' failure box.
      m_mail.Send(AccountName)
    Catch e As Exception
      MsgText = e.Message
      RetVal = False
    End Try
    If RetVal Then
      If ShowMsgs Then
        ' In a one-line If, every colon-joined statement after Then runs when true and every one
        ' after Else runs when false, so each branch sets both text and title.
        If HebrewMsgs Then MsgText = h_Success : MsgTitle = h_TitleSuccess Else _
            MsgText = e_Success : MsgTitle = e_TitleSuccess
        Beep()
        MsgBox(MsgText, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, MsgTitle)
      End If
    Else
      If ShowMsgs Then
        If HebrewMsgs Then MsgTitle = h_TitleFail : MsgText = h_Fail & vbCrLf & vbCrLf & MsgText Else _
                              MsgTitle = e_TitleFail : MsgText = e_Fail & vbCrLf & vbCrLf & MsgText
        Beep()
        MsgBox(MsgText, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, MsgTitle)
      End If
    End If
    Return RetVal
  End Function

  ''' <summary>
  ''' On OK returns the still-open dialog so the caller can read the choice and dispose it;
  ''' otherwise disposes it and returns Nothing.
  ''' </summary>
  Function GetOutlookContact() As ChooseContactDialog
    ' Instantiate the ChooseContactDialog
    Dim contactDialog As ChooseContactDialog
    contactDialog = New ChooseContactDialog
    ' Show dialog and return result.
    Dim result As DialogResult
    result = contactDialog.ShowDialog()

    If result = DialogResult.OK Then
      ' The user clicked OK.
      Return contactDialog
    End If
    contactDialog.Dispose()
    Return Nothing   ' The user did not click OK.
  End Function
End Module

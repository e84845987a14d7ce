' Records an approver's decision on a leave request and then emails the outcome by rendering an
' on-page panel of labels and grids to HTML. SendEmail reads the employee and officer addresses
' from sp_SendPanelToEmail and sets the label text for each case: shift mode, amendment,
' supervisor, or endorsement count. It mails the employee first, then the second officer, HR staff
' or first officer, depending on Session("endorsements") and whether grdLeaveApprove3 has rows.
' MailMessenger turns the panel into the mail body. It relies on the empty
' VerifyRenderingInServerForm override, and it reads its SMTP settings from Session.
#Region "References"
Imports Microsoft.VisualBasic
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Security.Cryptography
Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports System.Web.Services
Imports System.Drawing
Imports System.Text

Imports System.Data

#End Region

Partial Public Class eLeaveApproval
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Returns False when the procedure reports an error message or throws; either way the work is
    ''' rolled back.
    ''' </summary>
    Private Function LeaveDetailsChangeStatus(ByVal isAuthorize As Boolean, ByVal isApprove As Boolean, ByVal Remarks As String, ByVal HRowID As Integer) As Boolean
        Dim gmsg As String
        Try
            gmsg = ""
            ' Success is the default, and only a reported message or an exception turns it to
            ' False. Nothing here commits, so on success any open transaction on dbConn is left
            ' for the caller to finish.
            LeaveDetailsChangeStatus = True

            With mcommUpdateDetailsChangeStat
                .Parameters("@pAuthorize").Value = isAuthorize
                .Parameters("@pApprove").Value = isApprove
                ' Appending "" makes a Nothing remark an empty string before it is trimmed into
                ' the parameter.
                .Parameters("@pRemarks").Value = Trim(Remarks) & ""
                .Parameters("@pHRowID").Value = HRowID
                ' The approver's level comes from ViewState, so it must have been set earlier in
                ' the page's life.
                .Parameters("@pSuperiorLevel").Value = ViewState("SuperiorLevel")

                .Execute()
                ' The procedure signals failure through its @pErrMsg output, and a null output is
                ' read as empty, which counts as success.
                gmsg = .Parameters("@pErrMsg").Value & ""
                If Trim(gmsg & "") <> "" Then
                    ' The rollback comes before the alert, so the error message is shown only
                    ' after the pending work has been discarded.
                    dbConn.RollbackTrans()
                    SendAlert("Error", gmsg, "warning")
                    LeaveDetailsChangeStatus = False
                    Exit Function
                End If
            End With

        Catch ex As Exception
            LeaveDetailsChangeStatus = False
            dbConn.RollbackTrans()
            CatchErrors()
        End Try
    End Function

    Protected Sub btnModalMsgPopupOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnModalMsgPopupOk.Click
        Try
            ' The message is sent first, and the popup closes only if sending does not throw.
            SendPanelToEmail(False)
            ModalMsgPopup.Hide()
        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub

    ''' <summary>
    ''' An empty override turns off the page check that throws when a server control is rendered
    ''' outside a runat=server form. MailMessenger needs this to call RenderControl on panEmailMsg.
    ''' </summary>
    Public Overrides Sub VerifyRenderingInServerForm(ByVal control As Control)
    End Sub

#Region "Email Sending"

    Private Sub SendEmail()
        Dim gEmployee As String = ""
        Dim gEmailTo As String = ""
        Dim gOfficer As String = ""
        Dim gOfficerEmail As String = ""
        Dim qrySendPanelToEmail As ADODB.Recordset
        Dim gOfficer2 As String = ""
        Dim gOfficer2Email As String = ""
        Dim gSubject As String

        Dim row As DataRow = Nothing
        Dim dt As New DataTable

        Try

            ' CInt forces the row id to an integer before it is joined into the SQL text, so a
            ' non-numeric ViewState value throws here instead of reaching the query.
            Dim qryParam As String = "EXEC sp_SendPanelToEmail " & CInt(ViewState("pRowID").ToString) & ""
            qrySendPanelToEmail = dbConn.Execute(qryParam)

            ' EOF on a fresh recordset means the procedure returned no row for this id, so no mail
            ' is attempted.
            If qrySendPanelToEmail.EOF Then
                SendAlert("Error", "Leave Application not found.", "warning")
                qrySendPanelToEmail.Close()
                Exit Sub
            End If

            gEmployee = qrySendPanelToEmail.Fields("Employee").Value
            gEmailTo = qrySendPanelToEmail.Fields("EmailAdd").Value

            gOfficer = GetPrimaryOfficer(ViewState("pOfficer"))
            gOfficer2 = GetSecondaryOfficerIfAny(ViewState("pOfficer2"))
            gOfficerEmail = qrySendPanelToEmail.Fields("OfficerEmail").Value
            gOfficer2Email = qrySendPanelToEmail.Fields("OfficerEmail2").Value

            ' The buttons and status panel are hidden so the rendered mail holds only the message
            ' content. They are shown again at the end.
            panLeaveStatus.Visible = False
            btnMsgOk.Visible = False
            btnMsgClose.Visible = False
            lblAddress.Visible = True
            lblBody.Visible = False
            lblReminder.Visible = True
            ' The notice appears only while endorsements are pending, that is, when the value is
            ' non-zero.
            lblNotice.Visible = IIf(Session("endorsements") = 0, False, True)


            gSubject = "Leave Application of " & gEmployee
            ' The grids must be filled before rendering, because grdLeaveApprove3's row count
            ' decides the approved or disapproved wording.
            LoadGridViews(False)

            If Not ViewState("ShiftMode") Then
                If Session("Amend") = 0 Then
                    If Session("WithSupervisor") Then
                        ' With zero rows the text reads DISAPPROVED. Otherwise it reads APPROVED
                        ' when endorsements is 0 and ENDORSED otherwise. For example, 2 rows and
                        ' endorsements 1 give "ENDORSED by" followed by gOfficer.
                        lblReminder.Text = "Your leave application has been" _
                                            & IIf(grdLeaveApprove3.Rows.Count = 0, " DISAPPROVED ", IIf(grdLeaveApprove3.Rows.Count = 0, " DISAPPROVED ", IIf(Session("endorsements") = 0, " APPROVED ", " ENDORSED "))) _
                                            & "by " & If(Session("endorsements") = 0, gOfficer2, gOfficer) & ". Details are as follows:"
                    Else
                        ' Without a supervisor there is no endorsed state, and gOfficer2 is named
                        ' only when endorsements is exactly 1.
                        lblReminder.Text = "Your leave application has been" _
                                            & IIf(grdLeaveApprove3.Rows.Count = 0, " DISAPPROVED ", " APPROVED ") _
                                            & "by " & If(Session("endorsements") = 1, gOfficer2, gOfficer) & ". Details are as follows;"
                    End If

                Else
                    gSubject = "Leave Amendment Request of " & gEmployee
                    ' Only a pApprove value of "YES" produces the endorsed wording, and any other
                    ' value gives the disapproval text.
                    lblReminder.Text = IIf(ViewState("pApprove") = "YES",
                                            "The leave amendment request of " & gEmployee & " was endorsed to " & If(Session("endorsements") = 0, "HRDAO", "you") & " by " & If(Session("endorsements") = 0, gOfficer2, gOfficer) & ". Details are as follows:",
                                            "Sorry, your leave amendment request was DISAPPROVED by your manager.")
                End If
            Else
                ' In shift mode the subject reuses whatever lblBody currently holds.
                gSubject = lblBody.Text
                lblReminder.Text = "Your filed date will be transferred on other dates by your immediate superior. Details are as follows;"
            End If


            ' This is the employee's copy. Passing isFiller True leaves EmailLeaveBalance's
            ' display untouched, and isOfficer2 False clears grdLeaveApprove3's child controls
            ' during rendering.
            MailMessenger(gSubject, gEmailTo, False, False, True)

            ' The employee mail cleared grdLeaveApprove3's controls, so the grids are reloaded
            ' before their row counts are tested and the later mails are rendered.
            LoadGridViews(False)

            If (Session("endorsements") = 1 And Not ViewState("ShiftMode")) Then
                If grdLeaveApprove3.Rows.Count <> 0 Then
                    If gOfficer2Email <> "" Then
                        lblNotice.Visible = False
                        lblAddress.Text = "Dear " & Trim(gOfficer2) & ","
                        ' This branch runs only with rows present and endorsements equal to 1, so
                        ' the text always reads ENDORSED and names gOfficer.
                        lblReminder.Text = "The leave application of " & gEmployee & " has been" _
                                            & IIf(grdLeaveApprove3.Rows.Count = 0, " DISAPPROVED ", " ENDORSED ") _
                                            & "to you by " & If(Session("endorsements") = 0, gOfficer2, gOfficer) & ". Details are as follows:"

                        ' For the second officer, isOfficer2 keeps grdLeaveApprove3 and hides
                        ' grdLeaveApprove and the notice table. isFiller False shows the leave
                        ' balance.
                        MailMessenger(gSubject, gOfficer2Email, True, False, False)
                    End If
                End If

            End If

            If grdLeaveApprove3.Rows.Count <> 0 Then
                ' Endorsements of 0 marks the final approval, which goes to HR and, when there is
                ' a second officer, also to the first officer.
                If Session("endorsements") = 0 And Not ViewState("ShiftMode") Then
                    If Not Session("HRStaff") = "" Then
                        lblAddress.Text = "Dear " & Session("HRStaffName") & ","
                        lblReminder.Text = "The leave application of " & gEmployee & " has been" _
                                            & IIf(Session("endorsements") = 0, " APPROVED ", " ENDORSED ") _
                                            & " by " & IIf(Session("endorsements") = 0, IIf(Session("WithSupervisor"), gOfficer2, gOfficer), gOfficer) & ". Details are as follows:"

                        ' The HR copy is rendered like the officer copy but keeps the
                        ' leave-balance style unchanged, because isFiller is True.
                        MailMessenger(gSubject, CStr(Session("HRStaff")), True, True, True)
                    End If

                    If Not gOfficer2 = "" And Not gOfficer2Email = "" Then
                        lblAddress.Text = "Dear " & gOfficer & ","
                        ' The first officer is told that the second officer gave the final
                        ' approval.
                        lblReminder.Text = "The leave application of " & gEmployee & " has been APPROVED by " & gOfficer2 & ". Details are as follows:"

                        MailMessenger(gSubject, gOfficerEmail, True, False, False)
                    End If
                End If
            End If

            btnMsgOk.Visible = True
            btnMsgClose.Visible = True
            lblBalanceMsg.Visible = True
            lblBalanceMsg.Text = "For current leave credits, please refer to our HR Portal. Thank you."
            lblBalanceMsg.Font.Bold = False

            SendAlert("Success", "Leave has been processed and sent.", "success")
            GetNotifications()
            ' TempRowID is cleared only after every mail call has returned, and a send failure
            ' inside MailMessenger is caught there, so it does not stop this reset.
            ViewState("TempRowID") = ""
            qrySendPanelToEmail.Close()
            qrySendPanelToEmail = Nothing
        Catch ex As Exception
            If qrySendPanelToEmail IsNot Nothing Then qrySendPanelToEmail.Close()
            CatchErrors()
        End Try
    End Sub

    Private Sub MailMessenger(ByVal gEmailSubj As String, ByVal SendToEmail As String, Optional ByVal isOfficer2 As Boolean = False, Optional ByVal isHR As Boolean = False, Optional ByVal isFiller As Boolean = False)
        Dim builder As New System.Text.StringBuilder
        Dim writer As System.IO.StringWriter
        Dim htmlWriter As System.Web.UI.HtmlTextWriter
        Dim str As String

        writer = New System.IO.StringWriter(builder)
        htmlWriter = New System.Web.UI.HtmlTextWriter(writer)

        With panEmailMsg
            ' Removing the display style lets a panel that was hidden by inline style still render
            ' its markup.
            .Style.Remove("display")

            lblNotice.Controls.Clear()
            If Not isOfficer2 Then grdLeaveApprove3.Controls.Clear()
            If Not isFiller Then EmailLeaveBalance.Style.Add("display", "inline")

            ' Officer and HR copies are skipped when grdLeaveApprove3 is empty. In that case
            ' nothing is rendered and nothing is sent.
            If isOfficer2 Or isHR Then
                If grdLeaveApprove3.Rows.Count = 0 Then
                    Exit Sub
                Else
                    grdLeaveApprove.Controls.Clear()
                    grdLeaveApprove.Style.Add("display", "none")
                    grdLeaveApprove3.Style.Add("display", "inline")
                    tblNotice.Style.Add("display", "none")
                    tblNotice.Controls.Clear()
                End If
            End If

            ' The whole panel is rendered into builder through the writer chain, and that text
            ' becomes the mail body.
            .RenderControl(htmlWriter)
        End With

        str = writer.ToString()

        ' A blank recipient skips sending, but the panel has still been rendered and its styles
        ' changed.
        If Trim(SendToEmail) & "" <> "" Then
            Dim mMailMessage As New System.Net.Mail.MailMessage
            With mMailMessage
                .IsBodyHtml = True
                .Subject = gEmailSubj
                .Body = str & Session("SystemSignature")
                .From = New System.Net.Mail.MailAddress(Session("MailFrom").ToString)
                .IsBodyHtml = True
                .Priority = MailPriority.High
                .To.Add(SendToEmail)
            End With
            Dim SMTPUserInfo As New System.Net.NetworkCredential
            With SMTPUserInfo
                ' The sender address also serves as the SMTP user name.
                .UserName = Session("MailFrom").ToString
                .Password = Session("MailPass").ToString
            End With

            Dim smtp As New System.Net.Mail.SmtpClient
            smtp = New System.Net.Mail.SmtpClient(Session("EmailSVR").ToString)
            smtp.Credentials = SMTPUserInfo
            smtp.DeliveryMethod = SmtpDeliveryMethod.Network
            Dim gPorts As String = Session("MailPorts").ToString
            ' MailPorts holds a semicolon-separated list of ports that are tried in order until
            ' one send succeeds. For example, "587;25" tries 587, and if Send throws, it tries 25.
            ' Blank entries are skipped, and Val reads the leading digits of each entry.
            Dim PortArray() As String = gPorts.Split(";"c)
            Dim PortStr As String = Nothing
            For i As Integer = 0 To UBound(PortArray)
                PortStr = PortArray(i).ToString

                If Trim(PortStr) = "" Then
                    Continue For
                End If
                Try
                    smtp.Port = CInt(Val(PortStr))
                    AddHandler smtp.SendCompleted, AddressOf sendMail_SendCompleted
                    smtp.Send(mMailMessage)
                    eLeaveLogs("Sending of email on Approval Form", "", "The application with details has completed sent to " + Trim(SendToEmail) & "" & ". HRowID : " & ViewState("pRowID") & "")
                    ' After a successful send the remaining ports are not tried.
                    Exit For
                Catch ex As Exception
                    Dim gMsg As String
                    gMsg = "The application with details has failed to send to " + Trim(SendToEmail) & "" & ". HRowID : " & ViewState("pRowID") & ""
                    eLeaveLogs("Sending of email on Approval Form", "", gMsg)
                    SendAlert("Error", gMsg, "warning")
                    ' Each failed port is logged and alerted separately, so a message that fails
                    ' on every port produces one alert per port.
                    Continue For
                End Try
            Next
            smtp.Dispose()
            mMailMessage.Dispose()
        End If
    End Sub

    Private Function tableRowGenerator(ByVal LabelStr As String, ByVal ContentStr As String) As String
        ' Builds one two-cell HTML table row with inline styles, a label cell and a content cell.
        ' Both strings are placed into the markup exactly as given.
        Return "<tr><td align='left' style='width: 80px; background: #2980B9; color:white; padding: 3px 3px 3px 5px; border: solid 1px #2882bd;'><span style='font-family:Calibri; font-size=11pt;'> " + LabelStr + "</span></td><td style='width: 150px; text-align:left; padding: 3px 3px 3px 5px; background: #f2f2f2; color: #595959; border: solid 1px #d9d9d9;'><span style='font-family:Calibri; font-size=11pt;'>" + ContentStr + "</span></td></tr>"
    End Function

    Private Sub TestSend()
        Dim sEmail As New System.Net.Mail.MailMessage
        With sEmail
            .From = New System.Net.Mail.MailAddress("sender@mail.example")
            .To.Add(New System.Net.Mail.MailAddress("recipient@mail.example"))
            .Subject = "testing email sending via asp.net"
            .Body = "Hey there!"
            .IsBodyHtml = True
            .Priority = System.Net.Mail.MailPriority.Normal
        End With
        ' The parameterless SmtpClient takes its host and port from the application's mail
        ' configuration.
        Dim smtp As New System.Net.Mail.SmtpClient

        smtp.Send(sEmail)
    End Sub

    Private Sub sendMail_SendCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    End Sub

#End Region

#Region "Grid Sorting"

    Public Property GridViewSortDirection() As SortDirection
        Get
            ' On the first read the direction defaults to Ascending and is stored, so it persists
            ' across postbacks through ViewState.
            If ViewState("sortDirection") Is Nothing Then
                ViewState("sortDirection") = SortDirection.Ascending
            End If
            Return DirectCast(ViewState("sortDirection"), SortDirection)
        End Get
        Set(ByVal value As SortDirection)
            ViewState("sortDirection") = value
        End Set
    End Property

#End Region


End Class

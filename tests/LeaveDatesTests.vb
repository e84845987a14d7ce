' Jobs A7, A8 and A9: a request's leave dates and attachments, date transfer, amendment mode.
<Collection("site")>
Public Class LeaveDatesTests

    ' OFF01's list, newest first: the shift request (rowid 6) is row 0, the sick leave with its attachment row 2.
    ' Clicks the plus (or minus) button of row 0.
    Private Shared Function Expand(ByVal b As Browser) As Browser
        Dim form As New Dictionary(Of String, String)(b.Fields)
        form("grdApproval$ctl02$showhide.x") = "4"
        form("grdApproval$ctl02$showhide.y") = "4"
        Return b.Post(form)
    End Function

    Private Shared Function Transfer(ByVal newDate As String) As Browser
        Dim b = Browser.LoggedIn("OFF01")
        b.PostBack("grdApproval", "Select$0")
        Expand(b)
        b.PostBack("grdApproval$ctl02$grdLeaveDetails2$ctl02$btnTransfer")
        Assert.Contains("if(true)show();else hide();", b.Html)
        b.Fields("txtTransferDate") = newDate
        Return b.Click("btnTransferDate")
    End Function

    <Fact>
    Public Sub A7_TheDatesOfARequestOpenAndCloseAndAnAttachmentOpensItsFile()
        Db.Reset()
        ' No request is opened before: the plus button alone shows the request's two dates.
        Dim b = Expand(Browser.LoggedIn("OFF01"))
        Dim dates = Regex.Match(b.Html, "<table[^>]*grdLeaveDetails2.*?</table>", RegexOptions.Singleline).Value
        Assert.Contains("Night shift", dates)
        Assert.Contains("Day shift", dates)
        Assert.Contains("src=""Icons/minus.png""", b.Html)
        Expand(b)
        Assert.DoesNotContain("grdLeaveDetails2", b.Html)
        ' With the pending request opened, the shift date is marked and its transfer enabled, the other not.
        b.PostBack("grdApproval", "Select$0")
        dates = Regex.Match(Expand(b).Html, "<table[^>]*grdLeaveDetails2.*?</table>", RegexOptions.Singleline).Value
        Assert.Equal(2, Regex.Matches(dates, "id=""[^""]*btnTransfer").Count)
        Assert.Contains("background-color:Cornsilk", dates)
        Assert.Single(Regex.Matches(dates, "<a [^>]*class=""aspNetDisabled"""))

        b.PostBack("grdApproval", "Select$2")
        Assert.Contains("SaveToDisk(&#39;js/UploadFiles/EMP03/12-14-2026/medcert.pdf&#39;)", b.Html)
        Using client As New Net.Http.HttpClient()
            Assert.StartsWith("%PDF", client.GetStringAsync(Browser.BaseUrl & "js/UploadFiles/EMP03/12-14-2026/medcert.pdf").Result)
        End Using
        b.Click("grdLeaveDetails3$ctl02$btnView")
        Assert.Matches("if\(true\)show\(\);else hide\(\);\}\)\(\);$", Regex.Match(b.Html, "document.getElementById\('panViewPDF'\).*?\}\)\(\);", RegexOptions.Singleline).Value)
        ' View downloads the file too: its call stands in a script, as a statement of its own.
        Assert.Matches("(?s)<script[^>]*>((?!</script>).)*SaveToDisk\('js/UploadFiles/EMP03/12-14-2026/medcert\.pdf'\);(?!return)", b.Html)
    End Sub

    <Fact>
    Public Sub A8_TransferRefusalsShowTheirLabelOrTheExistingLeave()
        Db.Reset()
        ' With 12/15 a holiday, only 12/14 and 12/16 count towards the three days' notice.
        Db.Scalar("INSERT INTO holidays (holiday_date, description) VALUES ('2026-12-15', 'Town fiesta')")
        Dim refusals = New Dictionary(Of String, String) From {
            {"", "lblReqTransferToDate"}, {"01/23/2027", "lblErrTransferSat"}, {"12/15/2026", "lblerrTransferDateVL"},
            {"12/17/2026", "lblerrTransferDateVL"}}
        For Each r In refusals
            Dim b = Transfer(r.Key)
            Assert.True(b.Has(r.Value), r.Value & " is not shown for '" & r.Key & "'")
            Assert.Empty(b.Alerts())
            Assert.True(b.ShowsModal("modEditLeave"))
        Next
        Dim dup = Transfer("01/19/2027")
        Assert.True(dup.ShowsModal("modDuplicateLeave"))
        Assert.Contains("01/19/2027", Regex.Match(dup.Html, "<table[^>]*grdDupLeave.*?</table>", RegexOptions.Singleline).Value)
        Assert.Empty(Db.Mails())
    End Sub

    <Fact>
    Public Sub A8_AGoodDateShowsTheModificationAndItsOkMailsTheNoticeWithoutChangingTheStatus()
        Db.Reset()
        Dim b = Transfer("01/20/2027")
        Assert.Contains("id=""panEmailMsg"" style=""display:block;""", b.Html)
        Assert.Equal("LEAVE MODIFICATION OF Carla Go", b.Text("lblBody"))
        Assert.Contains("01/18/2027", b.Text("grdLeaveApprove"))
        Assert.Contains("01/20/2027", b.Text("grdLeaveApprove2"))
        b.Click("btnMsgOk")
        Assert.Contains("Your filed date will be transferred on other dates", Db.Mails().Single())
        Assert.Equal("Pending", CStr(Db.Scalar("SELECT status FROM leave_headers WHERE rowid = 6")))
        Assert.Equal(0L, Db.Scalar("SELECT count(*) FROM leave_details WHERE hrowid = 6 AND (approve OR authorize <> '')"))
    End Sub

    <Fact>
    Public Sub A9_AmendmentModeListsAmendmentsAndShowsOneReadOnly()
        Db.Reset()
        Dim b = Browser.LoggedIn("OFF01")
        b.PostBack("btnApproveAmendment")
        Assert.Equal({"Carla Go", "12/04/2026", "1", "Non-Emergency Leave", "Pending"}, b.ListRows().Single())
        b.PostBack("grdApproval", "Sort$Employee")
        Assert.Single(b.ListRows())
        Assert.Empty(b.Alerts())
        b.PostBack("grdApproval", "Select$0")
        Assert.True(b.ShowsModal("modEditLeave"))
        Assert.Equal("12/07/2026", b.Fields("txtFiledDateFrom"))
        Assert.Equal("Status", b.Text("lblFiledLabeling"))
        Assert.False(b.Has("btnEditUpdate"))
        ' An amendment in another state only gets the warning, not the request opened before.
        Db.Scalar("UPDATE amendments SET status = 'Cancelled'")
        b.PostBack("grdApproval", "Sort$Employee")
        b.PostBack("grdApproval", "Select$0")
        Assert.Equal("SendAlertJS('Error','Selected leave is already APPROVED','warning');", b.Alerts().Single())
        Assert.False(b.ShowsModal("modEditLeave"))

        Dim sup = Browser.LoggedIn("SUP01")
        sup.PostBack("btnApproveEndorsedAmend")
        Assert.Equal("Ella Lim", sup.ListRows().Single()(0))
    End Sub

End Class

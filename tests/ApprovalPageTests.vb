' Jobs A1, A2, A3, A10 and A11 of the approval page.
<Collection("site")>
Public Class ApprovalPageTests

    <Fact>
    Public Sub A1_ApproverSeesTheRequestsWaitingForHimTheBadgesAndTheFilters()
        Db.Reset()
        Dim b = Browser.LoggedIn("OFF01")
        Assert.Equal(4, b.ListRows().Count)
        ' Column 0 of a listed row is the employee name, and all four rows must name the same
        ' employee.
        Assert.All(b.ListRows(), Sub(r) Assert.Equal("Carla Go", r(0)))
        Assert.Equal("4", b.Text("lblOfficer1Notif"))
        Assert.Equal("4", b.Text("lblOfficerMainNotif"))
        Assert.Contains(">Dan Yu</option>", b.Html)
        Assert.Contains(">Endorsed - Authorized</option>", b.Html)
        ' Role visibility: an approver sees the approval items only.
        Assert.True(b.Has("btnApproveLeave"))
        Assert.False(b.Has("btnApproveEndorsed"))
        Assert.False(b.Has("li_check"))
        Assert.False(b.Has("li_Maintenance"))
        ' A depot without work days still lists the requests.
        Db.Scalar("DELETE FROM workdays")
        Assert.Equal(4, b.Get("eLeaveApproval.aspx").ListRows().Count)
        ' Once nothing waits any more, the next postback hides the badge that showed 4.
        Db.Scalar("UPDATE leave_headers SET status = 'Approved'")
        ' After the direct database update, this sort postback serves only to get a fresh render.
        ' The assertion needs the badge element to be absent, not merely showing 0.
        b.PostBack("grdApproval", "Sort$Employee")
        Assert.False(b.Has("lblOfficerMainNotif"))
    End Sub

    <Fact>
    Public Sub A1_EndorsementModeListsTheSupervisorsStaffAndTheBadgesAddUp()
        Db.Reset()
        Dim b = Browser.LoggedIn("SUP01")
        ' SUP01 approves one request of EMP05 and has three pending endorsements: the main badge adds both.
        Assert.Equal("1", b.Text("lblOfficer1Notif"))
        Assert.Equal("3", b.Text("lblOfficer2Notif"))
        Assert.Equal("4", b.Text("lblOfficerMainNotif"))
        ' Comparing against a one-element array checks both that exactly one row is listed and
        ' whose row it is.
        Assert.Equal({"Fe Ramos"}, b.ListRows().Select(Function(r) r(0)))
        b.PostBack("btnApproveEndorsed")
        ' The endorsement button must leave the browser on the approval page before the list is
        ' read there.
        Assert.Contains("eLeaveApproval.aspx", b.Url)
        ' Six requests on two pages of five.
        Assert.Equal(5, b.ListRows().Count)
        b.PostBack("grdApproval", "Page$2")
        Assert.Single(b.ListRows())
    End Sub

    <Fact>
    Public Sub A1_HRSeesTheCheckingBadgeAndMaintenanceButNoApprovals()
        Db.Reset()
        Dim b = Browser.LoggedIn("HR01")
        Assert.Equal("2", b.Text("lblHRNotif"))
        Assert.Equal("2", b.Text("lblHRMainNotif"))
        Assert.True(b.Has("li_check"))
        Assert.True(b.Has("li_Maintenance"))
        Assert.False(b.Has("btnForApproval"))
    End Sub

    <Fact>
    Public Sub A2_SortingFlipsTheOrderOnEveryClickAndTheFilterNarrowsTheList()
        Db.Reset()
        Dim b = Browser.LoggedIn("MGR01")
        ' The first click must already put Ella before Ben and the second must reverse that. This
        ' pins the direction of each click, not just that the order changes.
        b.PostBack("grdApproval", "Sort$Employee")
        Dim first = b.ListRows().Select(Function(r) r(0)).ToList()
        Assert.Equal({"Ella Lim", "Ben Tan"}, first)
        b.PostBack("grdApproval", "Sort$Employee")
        Assert.Equal({"Ben Tan", "Ella Lim"}, b.ListRows().Select(Function(r) r(0)))

        ' SUP01's six endorsements: Ella Lim's four and Ben Tan's two, three of them pending.
        Dim s = Browser.LoggedIn("SUP01")
        s.PostBack("btnApproveEndorsed")
        ' The employee filter takes an employee code. E-0102 must leave only Ben Tan's two rows
        ' out of the six.
        s.Fields("cmbEmployees") = "E-0102"
        s.PostBack("cmdFilters")
        Assert.Equal({"Ben Tan", "Ben Tan"}, s.ListRows().Select(Function(r) r(0)))
        s.Fields("cmbEmployees") = "ALL"
        s.Fields("cmbStatus") = "Pending"
        s.PostBack("cmdFilters")
        ' Column 4 is the status. The status filter alone leaves three of the six endorsements.
        Assert.Equal({"Pending", "Pending", "Pending"}, s.ListRows().Select(Function(r) r(4)))
        ' Sorting keeps the filter; both filters together narrow to what meets both.
        s.PostBack("grdApproval", "Sort$Employee")
        Assert.Equal({"Ella Lim", "Ella Lim", "Ben Tan"}, s.ListRows().Select(Function(r) r(0)))
        s.Fields("cmbEmployees") = "E-0102"
        s.PostBack("cmdFilters")
        ' Ben Tan combined with Pending leaves one row, so only one of his two requests is
        ' pending.
        Assert.Equal({"Ben Tan"}, s.ListRows().Select(Function(r) r(0)))
        s.Fields("cmbEmployees") = "ALL"
        s.Fields("cmbStatus") = "ALL"
        s.PostBack("cmdFilters")
        ' With both filters back to ALL, the six rows return: five on page 1 and one on page 2.
        Assert.Equal(5, s.ListRows().Count)
        s.PostBack("grdApproval", "Page$2")
        Assert.Single(s.ListRows())
        ' Only the page reached after the last postback is checked for alerts.
        Assert.Empty(s.Alerts())
    End Sub

    <Fact>
    Public Sub A3_SelectingARequestOpensItsModalWithDetailsBalancesSignaturesAndAttachments()
        Db.Reset()
        Dim filler = Path.Combine(Db.RootPath, "src", "images", "Signature", "Filling", "2.png")
        ' A small file is written at this path so the modal has a filler signature to show.
        ' Finally removes it even when an assertion fails.
        File.WriteAllBytes(filler, New Byte() {137, 80, 78, 71})
        Try
            Dim b = Browser.LoggedIn("OFF01")
            ' The Select$ argument is built from the index of the Sick Leave row (column 3 is the
            ' leave type), so the test does not rely on row order.
            Dim row = b.ListRows().FindIndex(Function(r) r(3) = "Sick Leave")
            b.PostBack("grdApproval", "Select$" & row)
            Assert.True(b.ShowsModal("modEditLeave"))
            Assert.Equal("Carla Go", b.Text("lblviewEmpName"))
            Assert.Equal("12/14/2026", b.Fields("txtFiledDateFrom"))
            Assert.Equal("1", b.Fields("txtFiledDays"))
            Assert.Equal("08:00 AM - 05:00 PM", b.Fields("txtFiledTime"))
            Assert.Equal("Flu", b.Fields("txtFiledReason"))
            Assert.Equal("With medical certificate", b.Fields("txtFiledEmployee"))
            Assert.Equal("10", b.Text("lblVL"))
            Assert.Equal("105", b.Text("lblML"))
            Assert.True(b.Has("dvLegendML"))
            Assert.False(b.Has("dvLegendPL"))
            Assert.Contains("images/Signature/Filling/2.png", b.Html)
            Assert.False(b.Has("dvApprovedSignatures"))
            ' &#39; is the HTML-encoded single quote, so this checks the exact download call with
            ' the attachment's relative path.
            Assert.Contains("SaveToDisk(&#39;js/UploadFiles/EMP03/12-14-2026/medcert.pdf&#39;)", b.Html)
        Finally
            File.Delete(filler)
        End Try
    End Sub

    <Fact>
    Public Sub A10_TheMessagePanelAndThePopupClose()
        Db.Reset()
        Dim b = Browser.LoggedIn("OFF01")
        b.PostBack("grdApproval", "Select$0")
        b.Click("btnModalMsgPopupOk")
        Assert.Contains("id=""panEmailMsg"" style=""display:block;""", b.Html)
        ' This rendered script text is compared verbatim, so any change to its spelling breaks the
        ' assertion.
        Assert.Contains("if(false)show();else hide();", b.Html)
        b.Click("btnMsgClose")
        Assert.Contains("id=""panEmailMsg"" style=""display:none;""", b.Html)
        ' Closing the message panel must leave the leave modal open.
        Assert.True(b.ShowsModal("modEditLeave"))
    End Sub

    <Fact>
    Public Sub A11_TheMenuSwitchesModesRedirectsAndLogsOff()
        Db.Reset()
        Dim b = Browser.LoggedIn("SUP01")
        ' Every redirect must carry the logged-in user's display name in the User query value,
        ' with the space as written here.
        Dim user = "?User=Sam Cruz"
        Assert.Equal("/eLeaveFiling.aspx" & user, b.RedirectOf("btnLeave"))
        Assert.Equal("/eLeaveFiling.aspx" & user, b.RedirectOf("btnamend"))
        Assert.Equal("/eLeaveMaintenance.aspx" & user, b.RedirectOf("btnEMLL"))
        Assert.Equal("/eLeaveMaintenance.aspx" & user, b.RedirectOf("btnLeaveSetting"))
        Assert.Equal("/eLeaveApproval.aspx" & user, b.RedirectOf("btnApproveEndorsed"))
        ' The endorsement mode stays in the session: a fresh request lists the endorsements.
        b.Get("eLeaveApproval.aspx")
        ' Five rows is the first page of the six endorsements; switching back with btnApproveLeave
        ' leaves SUP01's single approval.
        Assert.Equal(5, b.ListRows().Count)
        b.PostBack("btnApproveLeave")
        Assert.Single(b.ListRows())

        Dim hr = Browser.LoggedIn("HR01")
        Assert.Equal("/eLeaveChecking.aspx?User=Hannah Reyes", hr.RedirectOf("btnChecking"))
        Assert.Equal("/eLeaveChecking.aspx?User=Hannah Reyes", hr.RedirectOf("btnCheckamend"))
        Assert.Equal("/eLeaveOpenCancellation.aspx?User=Hannah Reyes", hr.RedirectOf("btnOpenCancellation"))

        b.PostBack("btnLogoff")
        Assert.EndsWith("/Login.aspx", b.Url)
        ' count(*) comes back as a 64-bit integer, so the expected value is written 1L. Exactly
        ' one Logout row must exist for SUP01.
        Assert.Equal(1L, Db.Scalar("SELECT count(*) FROM logs WHERE activity = 'Logout' AND biocode = 'SUP01'"))
        b.Get("eLeaveApproval.aspx")
        ' After logoff, a fresh request for the approval page must land on the login page again.
        Assert.EndsWith("/Login.aspx", b.Url)
    End Sub

End Class

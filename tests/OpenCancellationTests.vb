' Jobs O1 to O6 of the open-cancellation page.
<Collection("site")>
Public Class OpenCancellationTests

    ''' <summary>
    ''' Each call logs HR01 in afresh and goes to the page through the menu button. The postback
    ''' answer is followed to the page, and the assertion checks that it arrived there.
    ''' </summary>
    Private Shared Function Page() As Browser
        Dim b = Browser.LoggedIn("HR01")
        b.PostBack("btnOpenCancellation")
        Assert.Contains("eLeaveOpenCancellation.aspx", b.Url)
        Return b
    End Function

    ' The visible texts of a grid's data rows, cell 1 onwards.
    Private Shared Function Rows(ByVal b As Browser, ByVal grid As String) As List(Of String())
        ' The match stops at the first </table> after the grid's opening tag. Only rows whose <tr>
        ' has no attributes and starts with a <td> count, which leaves out header rows. Tags
        ' inside each cell are removed, the text is decoded and trimmed, and Skip(1) drops the
        ' first cell. Rows left with two cells or fewer are dropped: a row of one cell becomes an
        ' empty array and is not returned.
        Dim table = Regex.Match(b.Html, "<table[^>]*id=""" & grid & """.*?</table>", RegexOptions.Singleline).Value
        Return Regex.Matches(table, "<tr>\s*<td>.*?</tr>", RegexOptions.Singleline).Cast(Of Match) _
            .Select(Function(r) Regex.Matches(r.Value, "<td>(.*?)</td>", RegexOptions.Singleline).Cast(Of Match) _
            .Select(Function(c) WebUtility.HtmlDecode(Regex.Replace(c.Groups(1).Value, "<[^>]+>", "")).Trim()).Skip(1).ToArray()) _
            .Where(Function(r) r.Length > 2).ToList()
    End Function

    ' The add dialog searched for every approved leave, two to a page.
    Private Shared Function Searched() As Browser
        ' A page size of 2 is set before the search. The search results then split across pages,
        ' as ProceedWithBothPagesTicked needs.
        Dim b = Page()
        b.PostBack("btnAddFiledLeave")
        Assert.True(b.ShowsModal("modAddRecord"))
        b.Fields("drpPageSize") = "2"
        Return b.PostBack("cmdModalFilter")
    End Function

    ' Ticks Carla's NEL on page 1 and Dan's SL on page 2 (the select-all boxes left alone), then proceeds.
    Private Shared Function ProceedWithBothPagesTicked(ByVal b As Browser) As Browser
        ' ctl02 is the first data row of the page shown, so the same name ticks page 1's first row
        ' and, after paging, page 2's first row. This only works if the page remembers the page-1
        ' tick across the Page$2 postback.
        b.Fields("grdOpenCancellation$ctl02$cbSelect") = "on"
        b.PostBack("grdOpenCancellation", "Page$2")
        ' Index 2 is the third cell after the first one is skipped. It confirms that page 2 starts
        ' with Dan's SL before that row is ticked.
        Assert.Equal("SL", Rows(b, "grdOpenCancellation")(0)(2))
        b.Fields("grdOpenCancellation$ctl02$cbSelect") = "on"
        Return b.Click("btnProceed")
    End Function

    ''' <summary>
    ''' The count covers every opening, the seeded one included, so a test starting from Reset
    ''' begins at 1.
    ''' </summary>
    Private Shared Function Opened() As Long
        Return CLng(Db.Scalar("SELECT count(*) FROM opened_cancellations"))
    End Function

    <Fact>
    Public Sub O1_ThePageShowsHRsMenuBadgesListsAndTheOpenedCancellations()
        Db.Reset()
        Dim b = Page()
        ' HR's badge, the Maintenance menu item and the absence of the approve button show the
        ' page is built for the HR role.
        Assert.Equal("2", b.Text("lblHRNotif"))
        Assert.True(b.Has("li_Maintenance"))
        Assert.False(b.Has("btnApproveLeave"))
        Assert.Contains(">Dan Yu</option>", Regex.Match(b.Html, "<select[^>]*drpOpenedCancellationEmployees.*?</select>", RegexOptions.Singleline).Value)
        Assert.Contains(">Beta Logistics</option>", b.Html)
        ' The seed holds a single opening, Dan's VL.
        Assert.Equal({"Dan Yu", "VL", "11/23/2026", "11/23/2026", "Hannah Reyes", "Trip postponed"}, Rows(b, "grdOpenedCancellation").Single())
    End Sub

    <Fact>
    Public Sub O2_TheOpenedListFiltersByEmployeeAndStatusAndPagesWithTicksRemembered()
        Db.Reset()
        ' Two more openings are added, for header 4 of EMP03 and header 8 of EMP04. Header 8 is
        ' marked cancelled so that the status filter can tell it apart.
        Db.Scalar("INSERT INTO opened_cancellations (hrowid, biocode, remarks, processed_by) VALUES (4, 'EMP03', 'a', 'HR01'), (8, 'EMP04', 'b', 'HR01')")
        Db.Scalar("UPDATE leave_headers SET cancelled = true WHERE rowid = 8")
        Dim b = Page()
        b.Fields("drpOpenedCancellationEmployees") = "EMP04"
        b.PostBack("cmdFilters")
        ' EMP04 now has the seeded VL and the added SL. They are sorted before comparing, so the
        ' grid's order does not matter.
        Assert.Equal({"SL", "VL"}, Rows(b, "grdOpenedCancellation").Select(Function(r) r(1)).OrderBy(Function(x) x))
        b.Fields("drpStatus") = "Cancelled"
        b.PostBack("cmdFilters")
        Assert.Equal("SL", Rows(b, "grdOpenedCancellation").Single()(1))
        b.Fields("drpOpenedCancellationEmployees") = "ALL"
        b.Fields("drpStatus") = "ALL"
        ' Three openings in total at two a page leave two rows on page 1 and one on page 2.
        b.Fields("drpPageSize") = "2"
        b.PostBack("cmdFilters")
        Assert.Equal(2, Rows(b, "grdOpenedCancellation").Count)
        b.Fields("grdOpenedCancellation$ctl02$cbSelect") = "on"
        b.PostBack("grdOpenedCancellation", "Page$2")
        Assert.Single(Rows(b, "grdOpenedCancellation"))
        b.PostBack("grdOpenedCancellation", "Page$1")
        ' The tick made on page 1 must survive the trip to page 2 and back, while the second row
        ' stays unticked.
        Assert.Matches("name=""grdOpenedCancellation\$ctl02\$cbSelect""[^>]*checked", b.Html)
        Assert.DoesNotMatch("name=""grdOpenedCancellation\$ctl03\$cbSelect""[^>]*checked", b.Html)
    End Sub

    <Fact>
    Public Sub O3_TheAddDialogCascadesSearchesAndLocksWhatIsAlreadyOpened()
        Db.Reset()
        Dim b = Page()
        b.PostBack("btnAddFiledLeave")
        b.Fields("cmbCompanies") = "C02"
        ' Changing the company posts back and refills the employees with that company's staff
        ' only. The add modal stays open.
        b.PostBack("cmbCompanies")
        Dim employees = Regex.Match(b.Html, "<select[^>]*cmbFiledEmployees.*?</select>", RegexOptions.Singleline).Value
        Assert.Contains(">Dan Yu</option>", employees)
        Assert.DoesNotContain(">Ella Lim</option>", employees)
        Assert.True(b.ShowsModal("modAddRecord"))
        b.Fields("cmbFiledEmployees") = "EMP04"
        b.PostBack("cmbFiledEmployees")
        ' Choosing an employee fills the leave types, with an ALL entry first, and keeps the
        ' chosen company.
        Assert.Contains(">--ALL--</option>", Regex.Match(b.Html, "<select[^>]*cmbFiledLeaveType.*?</select>", RegexOptions.Singleline).Value)
        Assert.Equal("C02", b.Fields("cmbCompanies"))
        b.Fields("cmbFiledLeaveType") = "ALL"
        b.PostBack("cmdModalFilter")
        Assert.Equal({"Dan Yu", "Dan Yu"}, Rows(b, "grdOpenCancellation").Select(Function(r) r(1)))
        ' The VL of Dan Yu is opened already: its box is ticked and locked.
        Assert.Matches("<input[^>]*grdOpenCancellation\$ctl02\$cbSelect""[^>]*disabled=""disabled"" checked=""checked""", b.Html)
        ' The second result's box ends right after its name, so it carries neither disabled nor
        ' checked.
        Assert.True(b.Html.Contains("name=""grdOpenCancellation$ctl03$cbSelect"" />"))
        ' Choosing a company the employee does not belong to refills the employees of that company.
        b.Fields("cmbCompanies") = "C01"
        b.PostBack("cmbCompanies")
        Assert.Contains(">Ella Lim</option>", Regex.Match(b.Html, "<select[^>]*cmbFiledEmployees.*?</select>", RegexOptions.Singleline).Value)
    End Sub

    <Fact>
    Public Sub O4_OpeningTheTickedLeavesAcrossPages()
        Db.Reset()
        Dim b = Searched()
        ' Proceeding with nothing ticked gives the warning and no confirmation.
        b.PostBack("btnProceed")
        Assert.Contains("SendAlertJS('Error','Open cancellation unsuccessful. Please select atleast one saved record to proceed.','warning');", b.Alerts())
        ProceedWithBothPagesTicked(b)
        Assert.True(b.ShowsModal("modConfirmation"))
        ' An empty remark shows its label and opens nothing, so only the seeded opening remains.
        b.Fields("txtCancelRemarks") = ""
        b.PostBack("lnkOpenCancellation")
        Assert.True(b.Has("lblCancelRemarks"))
        Assert.Equal(1L, Opened())
        b.Fields("txtCancelRemarks") = "Employee asked"
        b.PostBack("lnkOpenCancellation")
        Assert.Contains("SendAlertJS('Success','Your selected application has been opened for cancellation.','success');", b.Alerts())
        ' Both ticked leaves, headers 4 and 8, are opened with the remarks and HR01 as the
        ' processor.
        Assert.Equal(2L, Db.Scalar("SELECT count(*) FROM opened_cancellations WHERE hrowid IN (4, 8) AND remarks = 'Employee asked' AND processed_by = 'HR01'"))
        ' Carla's new opening comes first in the opened list.
        Assert.Equal("Carla Go", Rows(b, "grdOpenedCancellation")(0)(0))
    End Sub

    <Fact>
    Public Sub O4_AProcedureErrorRollsEveryOpeningBack()
        Db.Reset()
        Dim b = ProceedWithBothPagesTicked(Searched())
        ' Meanwhile Dan's SL was cancelled: its opening is refused, and Carla's is undone.
        Db.Scalar("UPDATE leave_headers SET cancelled = true WHERE rowid = 8")
        b.Fields("txtCancelRemarks") = "Employee asked"
        b.PostBack("lnkOpenCancellation")
        Assert.Contains("SendAlertJS('Error','Only approved leaves can be opened for cancellation (8 is Approved).','warning');", b.Alerts())
        ' The count stays at the seed's 1: Carla's opening of header 4, made in the same
        ' transaction, was undone too.
        Assert.Equal(1L, Opened())
        ' A database error undoes them too, and the dialog keeps the remarks.
        Db.Scalar("UPDATE leave_headers SET cancelled = false WHERE rowid = 8")
        ' This check rejects only an opening of header 8, so the insert fails as a database error
        ' rather than as a refusal. A new search is run because the earlier page has already been
        ' answered.
        Db.Scalar("ALTER TABLE opened_cancellations ADD CHECK (hrowid <> 8)")
        b = ProceedWithBothPagesTicked(Searched())
        b.Fields("txtCancelRemarks") = "Employee asked"
        b.PostBack("lnkOpenCancellation")
        ' The remarks come back in the dialog's field, and no session stays in a transaction.
        Assert.Equal("Employee asked", b.Fields("txtCancelRemarks"))
        Assert.Equal(0L, Db.OpenTransactions())
        Assert.Equal(1L, Opened())
    End Sub

    <Fact>
    Public Sub O5_DeletingTickedOpenings()
        Db.Reset()
        Dim b = Page()
        ' Deleting with nothing ticked gives the warning and opens no confirmation.
        b.PostBack("cmdDelete")
        Assert.Contains("SendAlertJS('Error','Deletion Unsuccessful. Please select atleast one saved record to continue.','warning');", b.Alerts())
        ' The select-all box ticks the page: the browser ticks each row, as its script does.
        b.Fields("grdOpenedCancellation$ctl01$cbSellectAll") = "on"
        b.Fields("grdOpenedCancellation$ctl02$cbSelect") = "on"
        b.PostBack("cmdDelete")
        Assert.True(b.ShowsModal("modConfirmation"))
        Assert.True(b.Has("lblConfirmation"))
        ' A database error keeps the opening, and ends the transaction.
        Db.Scalar("CREATE FUNCTION keep() RETURNS trigger LANGUAGE plpgsql AS 'BEGIN RAISE EXCEPTION ''kept''; END'; " &
                  "CREATE TRIGGER keep BEFORE DELETE ON opened_cancellations FOR EACH ROW EXECUTE FUNCTION keep()")
        ' The failed deletion keeps the opening and ends its transaction.
        b.PostBack("lnkOpenedContinue")
        Assert.Equal(0L, Db.OpenTransactions())
        Assert.Equal(1L, Opened())
        ' Only the trigger is dropped; the next Reset reloads the database.
        Db.Scalar("DROP TRIGGER keep ON opened_cancellations")
        b.PostBack("lnkOpenedContinue")
        Assert.Contains("SendAlertJS('Success','Your selected application has been deleted.','success');", b.Alerts())
        Assert.Equal(0L, Opened())
        ' With the last opening deleted, Rows finds no data row in the opened grid.
        Assert.Empty(Rows(b, "grdOpenedCancellation"))
    End Sub

    <Fact>
    Public Sub O6_TheMenuRedirectsAndLogOffEndsTheSession()
        Db.Reset()
        Dim b = Page()
        ' RedirectOf URL-decodes the Location header, so the space in the user name compares as a
        ' space.
        Dim user = "?User=Hannah Reyes"
        Assert.Equal("/eLeaveChecking.aspx" & user, b.RedirectOf("btnChecking"))
        Assert.Equal("/eLeaveFiling.aspx" & user, b.RedirectOf("btnLeave"))
        Assert.Equal("/eLeaveMaintenance.aspx" & user, b.RedirectOf("btnEMLL"))
        Assert.Equal("/eLeaveMaintenance.aspx" & user, b.RedirectOf("btnLeaveSetting"))
        Assert.Equal("/eLeaveOpenCancellation.aspx" & user, b.RedirectOf("btnOpenCancellation"))
        ' After log off, asking for the page again lands on the login page, so the session is
        ' gone.
        b.PostBack("btnLogoff")
        Assert.EndsWith("/Login.aspx", b.Url)
        b.Get("eLeaveOpenCancellation.aspx")
        Assert.EndsWith("/Login.aspx", b.Url)
    End Sub

End Class

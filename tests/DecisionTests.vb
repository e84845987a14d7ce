' Jobs A4, A5 and A6: deciding on a request, with signature and mail.
<Collection("site")>
Public Class DecisionTests

    ' A drawn signature as the pad sends it (more than the 2483 bytes of an empty pad).
    Private Shared ReadOnly Drawn As String = Convert.ToBase64String(Enumerable.Range(0, 4000).Select(Function(i) CByte(i * 7 Mod 251)).ToArray())
    ''' <summary>
    ''' New Byte(2000) takes an upper bound, so this pad is 2001 bytes, fewer than the 4000 of
    ''' Drawn. A save with it and no file is expected to show lblReqSignFileUpload, and so is the
    ''' signature test in A6.
    ''' </summary>
    Private Shared ReadOnly EmptyPad As String = Convert.ToBase64String(New Byte(2000) {})

    ' Opens the request of the list whose cell (column, value) matches, choosing the approval and
    ' authorization as a user does (each list posts back).
    Private Shared Function Open(ByVal b As Browser, ByVal filed As String) As Browser
        ' ListRows only reads the page now in Html, so only rows on the grid's current page can
        ' match. Cell 1 is the second visible cell. If the third row shown matches, row is 2 and
        ' the postback argument is "Select$2". A miss gives -1, which the next assertion stops.
        Dim row = b.ListRows().FindIndex(Function(r) r(1) = filed)
        Assert.True(row >= 0, "no request filed on " & filed)
        Return b.PostBack("grdApproval", "Select$" & row)
    End Function

    ''' <summary>
    ''' The approval is posted back before the authorization is set, because that postback can
    ''' change or lock the authorization. A4's disapproval finds it set to "No". Each PostBack
    ''' rebuilds Fields from the answer, so the second choice is made on the refreshed form. Passing
    ''' Nothing leaves the authorization as the page set it.
    ''' </summary>
    Private Shared Function Decide(ByVal b As Browser, ByVal approved As String, ByVal authorized As String) As Browser
        b.Fields("drpFiledApproved") = approved
        b.PostBack("drpFiledApproved")
        If authorized IsNot Nothing Then
            b.Fields("drpfiledAuthorize") = authorized
            b.PostBack("drpfiledAuthorize")
        End If
        Return b
    End Function

    ''' <summary>
    ''' With no pad given, the signature field gets Drawn. With no file given, an empty array goes
    ''' with an empty file name, which ClickWithFile posts as "no file". Each test can then choose a
    ''' drawn pad, an empty pad or an uploaded file.
    ''' </summary>
    Private Shared Function Save(ByVal b As Browser, ByVal remarksBox As String, ByVal remarks As String, Optional ByVal pad As String = Nothing,
                                 Optional ByVal fileName As String = "", Optional ByVal file As Byte() = Nothing) As Browser
        b.Fields(remarksBox) = remarks
        b.Fields("byteImgSignature") = If(pad, Drawn)
        Return b.ClickWithFile("btnEditUpdate", "SignatureUploader", fileName, If(file, New Byte() {}))
    End Function

    ''' <summary>
    ''' The id goes as positional parameter $1. The status comes from the header row, not from its
    ''' details.
    ''' </summary>
    Private Shared Function Status(ByVal id As Integer) As String
        Return CStr(Db.Scalar("SELECT status FROM leave_headers WHERE rowid = $1", id))
    End Function

    ''' <summary>
    ''' This is the first mailbox message whose text contains "To: " and the address, or Nothing
    ''' when none does. Assert.Null relies on that Nothing to show that no mail went to an address.
    ''' </summary>
    Private Shared Function MailTo(ByVal address As String) As String
        Return Db.Mails().FirstOrDefault(Function(m) m.Contains("To: " & address))
    End Function

    <Fact>
    Public Sub A4_TheOfficerApprovesARequestOfStaffWithoutASupervisor()
        ' Every test starts from the seed, because tests share one database, its signature files
        ' and the mailbox.
        Db.Reset()
        ' The stored signature is named after the header's rowid, 1 here, the request whose status
        ' is checked below.
        Dim signature = Path.Combine(Db.RootPath, "src", "images", "Signature", "Approval", "1.png")
        Dim b = Decide(Open(Browser.LoggedIn("OFF01"), "12/10/2026"), "Approved", "Yes")
        Save(b, "txtFiledManager", "Enjoy")
        Assert.Contains("SendAlertJS('Success','Leave has been processed and sent.','success');", b.Alerts())
        Assert.Equal("Approved", Status(1))
        ' The request's detail rows each carry the decision and the remarks. This one is expected
        ' to have two.
        Assert.Equal(2L, Db.Scalar("SELECT count(*) FROM leave_details WHERE hrowid = 1 AND approve AND authorize = 'Yes' AND mgr_remarks = 'Enjoy'"))
        Assert.Equal(1L, Db.Scalar("SELECT count(*) FROM logs WHERE activity = 'Approval of IO' AND description LIKE '%HRowID: 1'"))
        ' The file must hold exactly the bytes the pad sent; they are compared as base64.
        Assert.Equal(Drawn, Convert.ToBase64String(File.ReadAllBytes(signature)))
        Assert.Contains("has been APPROVED by Oscar Diaz", MailTo("carla@localhost"))
        Assert.NotNull(MailTo("hr.staff@localhost"))
        Assert.Equal(3, b.ListRows().Count)
        Assert.Equal("3", b.Text("lblOfficer1Notif"))
        ' Reloading the seed makes the request pending again and takes its stored signature away.
        Db.Reset()
        Assert.False(File.Exists(signature))
    End Sub

    <Fact>
    Public Sub A4_AnEndorsementMailsTheManagerAndTheFinalApprovalMailsHRAndTheSupervisor()
        Db.Reset()
        Dim sup = Browser.LoggedIn("SUP01")
        ' The supervisor moves to the endorsed list and then to its second page before Open, since
        ' Open only finds rows on the page that is shown.
        sup.PostBack("btnApproveEndorsed")
        sup.PostBack("grdApproval", "Page$2")
        Save(Decide(Open(sup, "12/11/2026"), "Approved", "No"), "txtFiledSupervisor", "Go ahead")
        Assert.Equal("Endorsed - Unauthorized", Status(9))
        Assert.Contains("has been ENDORSED by Sam Cruz", MailTo("ella@localhost"))
        Assert.Contains("ENDORSED to you by Sam Cruz", MailTo("maria@localhost"))
        Assert.Null(MailTo("hr.staff@localhost"))
        ' The endorsement sends exactly two mails, to the employee and to the manager.
        Assert.Equal(2, Db.Mails().Count)

        Dim mgr = Open(Browser.LoggedIn("MGR01"), "12/11/2026")
        ' The remarks are read from the markup rather than from Fields. That gets the text even
        ' when the textarea is disabled, a case Load leaves out of Fields.
        Assert.Equal("Go ahead", WebUtility.HtmlDecode(Regex.Match(mgr.Html, "id=""txtFiledSupervisor""[^>]*>\s*(.*?)</textarea>", RegexOptions.Singleline).Groups(1).Value))
        Save(Decide(mgr, "Approved", "Yes"), "txtFiledManager", "Approved too")
        Assert.Equal("Approved", Status(9))
        Assert.Equal(2L, Db.Scalar("SELECT count(*) FROM leave_details WHERE hrowid = 9 AND authorize = 'No' AND authorize2 = 'Yes' AND sup_remarks = 'Go ahead' AND mgr_remarks = 'Approved too'"))
        ' \s+ lets the HR mail break the line between "APPROVED" and "by".
        Assert.Matches("has been APPROVED\s+by Maria Santos", MailTo("hr.staff@localhost"))
        Assert.Contains("has been APPROVED by Maria Santos", MailTo("sam@localhost"))
        ' The final approval adds three mails to the two of the endorsement.
        Assert.Equal(5, Db.Mails().Count)
    End Sub

    <Fact>
    Public Sub A4_ADisapprovalWithRemarksDisapprovesAndTellsTheEmployee()
        Db.Reset()
        Dim b = Decide(Open(Browser.LoggedIn("OFF01"), "12/15/2026"), "Disapproved", Nothing)
        ' The page itself sets the authorization to "No" after a disapproval, since Decide was
        ' given Nothing for it.
        Assert.Equal("No", b.Fields("drpfiledAuthorize"))
        Save(b, "txtFiledManager", "Need certificate")
        Assert.Equal("Disapproved", Status(2))
        Assert.Contains("has been DISAPPROVED by Oscar Diaz", MailTo("carla@localhost"))
        Assert.Null(MailTo("hr.staff@localhost"))
    End Sub

    <Fact>
    Public Sub A4_RefusalsLeaveTheRequestAsItWasAndTheModalOpenWithTheirMessage()
        Db.Reset()
        ' Each entry pairs the label expected to appear with the steps that should produce it.
        ' Every entry runs on a fresh login, so one refusal's page state does not carry into the
        ' next.
        Dim refusals As New List(Of Tuple(Of String, Func(Of Browser, Browser)))
        ' No approval choice.
        refusals.Add(Tuple.Create(Of String, Func(Of Browser, Browser))("lblerrApprove", Function(b As Browser) Save(Open(b, "12/10/2026"), "txtFiledManager", "x")))
        ' A disapproval without remarks.
        refusals.Add(Tuple.Create(Of String, Func(Of Browser, Browser))("lblMgrRemarks", Function(b As Browser) Save(Decide(Open(b, "12/10/2026"), "Disapproved", Nothing), "txtFiledManager", "")))
        ' ML with the first option.
        refusals.Add(Tuple.Create(Of String, Func(Of Browser, Browser))("lblerrApprove", Function(b As Browser) Save(Decide(Open(b, "12/01/2026"), "Disapproved", Nothing), "txtFiledManager", "No")))
        ' A file that is not a PNG, one over 2 MB, and an empty pad without a file.
        refusals.Add(Tuple.Create(Of String, Func(Of Browser, Browser))("lblInvalidSignExtension", Function(b As Browser) Save(Decide(Open(b, "12/10/2026"), "Approved", "Yes"), "txtFiledManager", "x", Nothing, "sign.jpg", New Byte(100) {})))
        ' New Byte(2200000) is 2,200,001 bytes, over 2 MB (2,097,152 bytes). The .jpg case above
        ' posts 101 bytes, so only its extension can refuse it.
        refusals.Add(Tuple.Create(Of String, Func(Of Browser, Browser))("lblLimitSignFileUpload", Function(b As Browser) Save(Decide(Open(b, "12/10/2026"), "Approved", "Yes"), "txtFiledManager", "x", Nothing, "sign.png", New Byte(2200000) {})))
        refusals.Add(Tuple.Create(Of String, Func(Of Browser, Browser))("lblReqSignFileUpload", Function(b As Browser) Save(Decide(Open(b, "12/10/2026"), "Approved", "Yes"), "txtFiledManager", "x", EmptyPad)))
        ' After every refusal, headers 1 and 3 must still be Pending. The loop also checks that
        ' the edit modal is reopened so the message can be seen.
        For Each r In refusals
            Dim b = r.Item2(Browser.LoggedIn("OFF01"))
            Assert.True(b.Has(r.Item1), r.Item1 & " is not shown")
            Assert.True(b.ShowsModal("modEditLeave"))
            Assert.Equal("Pending", Status(1))
            Assert.Equal("Pending", Status(3))
        Next
        Assert.Empty(Db.Mails())
        ' No refusal may have written an approval into a detail row of either request, even one
        ' later rolled back by the page.
        Assert.Equal(0L, Db.Scalar("SELECT count(*) FROM leave_details WHERE approve AND hrowid IN (1, 3)"))
    End Sub

    <Fact>
    Public Sub A4_AnUploadedPngSignsAndAStatusProcedureErrorRollsBack()
        Db.Reset()
        Dim b = Decide(Open(Browser.LoggedIn("OFF01"), "12/10/2026"), "Approved", "Yes")
        ' Meanwhile the request was approved elsewhere: the status procedure refuses.
        Db.Scalar("UPDATE leave_headers SET status = 'Approved' WHERE rowid = 1")
        Save(b, "txtFiledManager", "Late", Nothing, "mine.png", New Byte(5000) {})
        Assert.Contains("SendAlertJS('Error','Leave application is already Approved.','warning');", b.Alerts())
        Assert.Equal(0L, Db.Scalar("SELECT count(*) FROM leave_details WHERE hrowid = 1 AND (approve OR mgr_remarks <> '')"))
        ' Nothing is logged on a refusal, and the uploaded file must not count as an approval
        ' either.
        Assert.Equal(0L, Db.Scalar("SELECT count(*) FROM logs"))
        Assert.Empty(Db.Mails())
        ' A database error in the detail procedure undoes the status change too, and mails no one.
        Db.Scalar("UPDATE leave_headers SET status = 'Pending' WHERE rowid = 1")
        ' This check makes the detail update fail only for the remarks "Late", so the status
        ' change made before it in the same transaction has to be undone.
        Db.Scalar("ALTER TABLE leave_details ADD CHECK (mgr_remarks <> 'Late')")
        Save(Decide(Open(Browser.LoggedIn("OFF01"), "12/10/2026"), "Approved", "Yes"), "txtFiledManager", "Late")
        Assert.Equal("Pending", Status(1))
        Assert.Equal(0L, Db.Scalar("SELECT count(*) FROM logs"))
        Assert.Empty(Db.Mails())
        ' One in the status procedure ends the transaction too, so it holds no lock.
        Db.Scalar("ALTER TABLE leave_headers ADD CONSTRAINT no_approval CHECK (rowid <> 1 OR status <> 'Approved')")
        Save(Decide(Open(Browser.LoggedIn("OFF01"), "12/10/2026"), "Approved", "Yes"), "txtFiledManager", "On time")
        ' OpenTransactions counts sessions left "idle in transaction" on the server. Zero shows
        ' the failed save ended its transaction.
        Assert.Equal(0L, Db.OpenTransactions())
        ' The constraint is dropped so the next save can approve.
        Db.Scalar("ALTER TABLE leave_headers DROP CONSTRAINT no_approval")
        ' An upper-case extension is a PNG too, and is stored.
        Save(Decide(Open(Browser.LoggedIn("OFF01"), "12/10/2026"), "Approved", "Yes"), "txtFiledManager", "On time", Nothing, "MINE.PNG", New Byte(5000) {})
        Assert.Equal("Approved", Status(1))
        ' New Byte(5000) is 5001 bytes. The stored 1.png must be that size, showing that the
        ' uploaded file, not the pad, was saved.
        Assert.Equal(5001L, New FileInfo(Path.Combine(Db.RootPath, "src", "images", "Signature", "Approval", "1.png")).Length)
    End Sub

    <Fact>
    Public Sub A5_TheApprovalListLocksTheAuthorizationByLeaveTypeAndTheDaysFollowIt()
        Db.Reset()
        ' ML: the authorization is locked at "No" whatever the choice, and the days are the deduction.
        Dim b = Open(Browser.LoggedIn("OFF01"), "12/01/2026")
        Assert.Equal("Approved", b.Fields("drpFiledApproved"))
        Decide(b, "Disapproved", Nothing)
        Assert.Equal("No", b.Fields("drpfiledAuthorize"))
        ' The lock shows as the aspNetDisabled class on the select's tag, which is checked in the
        ' markup.
        Assert.Contains("class=""aspNetDisabled form-control""", Regex.Match(b.Html, "<select[^>]*id=""drpfiledAuthorize""[^>]*>").Value)
        Assert.Equal("3", b.Fields("txtFiledDays"))
        ' VL: approving opens it at none; "No" deducts a whole day a date, "Yes" consumes the leave days.
        Dim hr = Open(Browser.LoggedIn("SUP01"), "12/14/2026")
        ' Before any choice, this VL request shows 1 day.
        Assert.Equal("1", hr.Fields("txtFiledDays"))
        Decide(hr, "Approved", Nothing)
        ' After approval the authorization is left at the empty choice and the days stay at 1.
        Assert.Equal("", hr.Fields("drpfiledAuthorize"))
        Assert.Equal("1", hr.Fields("txtFiledDays"))
        Dim mgr = Open(Browser.LoggedIn("MGR01"), "12/10/2026")
        ' This request starts at half a day. Choosing "No" posts back and shows a whole day, and
        ' "Yes" returns it to 0.5.
        Assert.Equal("0.5", mgr.Fields("txtFiledDays"))
        mgr.Fields("drpfiledAuthorize") = "No"
        mgr.PostBack("drpfiledAuthorize")
        Assert.Equal("1", mgr.Fields("txtFiledDays"))
        mgr.Fields("drpfiledAuthorize") = "Yes"
        mgr.PostBack("drpfiledAuthorize")
        Assert.Equal("0.5", mgr.Fields("txtFiledDays"))
        ' The authorization postbacks keep the edit modal open.
        Assert.True(mgr.ShowsModal("modEditLeave"))
    End Sub

    <Fact>
    Public Sub A6_TheSignatureTestAcceptsADrawingAndFlagsAnEmptyPad()
        Db.Reset()
        Dim b = Open(Browser.LoggedIn("OFF01"), "12/10/2026")
        b.Fields("byteImgSignature") = EmptyPad
        ' The test button is posted with an empty file input, so only the pad is judged.
        b.ClickWithFile("btnTESTSignature", "SignatureUploader", "", New Byte() {})
        Assert.True(b.Has("lblReqSignFileUpload"))
        b.Fields("byteImgSignature") = Drawn
        b.ClickWithFile("btnTESTSignature", "SignatureUploader", "", New Byte() {})
        Assert.False(b.Has("lblReqSignFileUpload"))
        Assert.True(b.ShowsModal("modEditLeave"))
        ' Testing a signature stores nothing, so no file named after the employee appears in the
        ' approval folder.
        Assert.False(File.Exists(Path.Combine(Db.RootPath, "src", "images", "Signature", "Approval", "EMP03.png")))
    End Sub

End Class

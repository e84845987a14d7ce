' Code-behind for the leave approval page that shows leave balances, builds the email-style status
' panel for a selected application, counts leave days and routes the menu buttons between the
' filing, checking and approval pages. SendPanelToEmail reads the application row, stores the
' employee name in Session("lNick") and hides the signature area. LoadGridViews then reads that
' name for the heading, fills the status grids and shows the signature area again. The menu
' buttons set Session("amend") and Session("endorsements") before redirecting. Those two values
' then choose the amendment branch, the reminder wording and the remark columns here.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.Services
Imports System.IO
Imports System.Web.Services.Protocols
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class eLeaveApproval
    Inherits System.Web.UI.Page

#Region "GLOBAL FUNCTIONS"

    ''' <summary>
    ''' Calls sp_BalanceStatus with the staff code from ViewState, with single quotes doubled so the
    ''' value stays inside its SQL string literal. The first row's seven balance columns go to both
    ''' the page labels and the email panel labels.
    ''' </summary>
    Protected Sub LoadLeaveBalance()
        Try
            Dim elb As String = "EXEC [sp_BalanceStatus] '" & Replace(CStr(ViewState("StaffBiocode")), "'", "''") & "'"
            Dim rs As ADODB.Recordset = dbConn.Execute(elb)
            ' When no row comes back, the labels keep their previous text. An error is reported
            ' by CatchErrors.
            If rs.EOF <> True Then
                lblVL.Text = rs.Fields("VL").Value
                lblSL.Text = rs.Fields("SL").Value
                lblML.Text = rs.Fields("ML").Value
                lblPL.Text = rs.Fields("PL").Value
                lblSPL.Text = rs.Fields("SPL").Value
                lblEMLL.Text = rs.Fields("EMLL").Value
                lblMCW.Text = rs.Fields("MCW").Value
                'FROM EMAIL
                lblEmailVL.Text = rs.Fields("VL").Value
                lblEmailSL.Text = rs.Fields("SL").Value
                lblEmailML.Text = rs.Fields("ML").Value
                lblEmailPL.Text = rs.Fields("PL").Value
                lblEmailSPL.Text = rs.Fields("SPL").Value
                lblEmailEMLL.Text = rs.Fields("EMLL").Value
                lblEmailMCW.Text = rs.Fields("MCW").Value

            End If
            ' Closes the recordset even when it is empty; an exception before this point goes to
            ' the Catch instead.
            rs.Close()
        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub
    ''' <summary>
    ''' File.Exists gives False rather than throwing for a missing file, a null or empty path, or a
    ''' path the process cannot check.
    ''' </summary>
    Protected Function CheckExistSignature(ByVal Path As String) As Boolean
        Dim Exist As Boolean
        If System.IO.File.Exists(Path) Then
            Exist = True
        Else
            Exist = False
        End If
        Return Exist
    End Function

#End Region

#Region "ORIGINAL SUBROUTINES FOR EDITING LEAVE APPLICATION"


    ''' <summary>
    ''' Wraps the sort column in square brackets and stores it under both ViewState keys. Each click
    ''' flips GridViewSortDirection whichever column was clicked, so a new column may start in
    ''' either direction. LoadGrid then rebinds with these values.
    ''' </summary>
    Protected Sub grdLeave_Sorting(sender As Object, e As GridViewSortEventArgs) Handles grdApproval.Sorting
        Try
            Dim SortExpression1 As String = "[" & e.SortExpression & "]"
            ViewState("SortExpr") = "[" & e.SortExpression & "]"
            ViewState("SortExpression") = SortExpression1
            If GridViewSortDirection = SortDirection.Ascending Then
                GridViewSortDirection = SortDirection.Descending
            Else
                GridViewSortDirection = SortDirection.Ascending
            End If
            LoadGrid()
        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub



#End Region

#Region "ORIGINAL SUBROUTINES FOR SENDING EMAIL OF LEAVE STATUS"

    ''' <summary>
    ''' DateTransfer=True sets the reminder to say the staff member gets the changed dates; False
    ''' names HRD when Session("endorsements") is 0 and IMMEDIATE SUPERIOR otherwise. The flag is
    ''' kept in Session("DateTransfer").
    ''' </summary>
    Private Sub SendPanelToEmail(Optional ByVal DateTransfer As Boolean = False)
        Try
            lblBody.Font.Bold = True
            lblBody.Visible = True
            Dim dr As DataRow = Nothing
            Dim dt As New DataTable
            optAuth.Enabled = True
            optDedn.Enabled = True
            spanRemarksCheck.Visible = False
            Dim ln As String
            ' Only the ML, PL, SPL, EMLL and MCW rows change anything, and they only turn labels
            ' on. VL and SL, and codes missing from the result, keep whatever visibility they
            ' already had.
            Dim rs As ADODB.Recordset = dbConn.Execute("EXEC sp_GetLeaveCodes '" & Replace(Trim(Session("SelectedEmpCode")), "'", "''") & "'")
            For i As Integer = 0 To rs.RecordCount - 1
                Select Case Trim(rs.Fields("LeaveCode").Value) & ""
                    Case "ML"
                        spanEmailML.Visible = True
                        lblEmailML.Visible = True
                    Case "PL"
                        spanEmailPL.Visible = True
                        lblEmailPL.Visible = True
                    Case "SPL"
                        spanEmailSPL.Visible = True
                        lblEmailSPL.Visible = True
                    Case "EMLL"
                        spanEmailEMLL.Visible = True
                        lblEmailEMLL.Visible = True
                    Case "MCW"
                        spanEmailMCW.Visible = True
                        lblEmailMCW.Visible = True
                End Select
                rs.MoveNext()
            Next
            rs.Close()

            Dim recStaff As ADODB.Recordset
            ' CInt makes a non-numeric pRowID throw, which CatchErrors handles before any query
            ' runs.
            Dim SQL1 As String = "EXEC sp_SendPanelToEmail " & CInt(ViewState("pRowID").ToString) & ""
            recStaff = dbConn.Execute(SQL1)

            dvSignature.Style.Add("display", "none")
            Session("DateTransfer") = DateTransfer
            If recStaff.EOF <> True Then

                ln = recStaff.Fields("EmpFName").Value & " " & recStaff.Fields("EmpLName").Value
                ' LoadGridViews reads this value for its heading, so it must be set before that
                ' method runs.
                Session("lNick") = ln
                lblAddress.Text = "Dear " & Trim(ln) & ","

                If DateTransfer = True Then
                    lblReminder.Text = "This modification of the following dates will be forwarded to your <strong style='color: steelblue;'>staff</strong>."
                Else
                    lblReminder.Text = "This data will be forwarded to <strong style='color: steelblue;'>" & IIf(Session("endorsements") = 0, "HRD", "IMMEDIATE SUPERIOR") & "</strong> and requesting <strong style='color: steelblue;'>employee</strong>."
                End If

                panLeaveStatus.Visible = True
                ' In an amendment the second assignment replaces the first. With pApprove "YES"
                ' the heading reads "LEAVE AMENDMENT APPROVAL OF " and the name. The view fields
                ' come from the amended columns (LeaveDateFromNew, Amended, AmendRemarks and the
                ' others).
                If Session("amend") = 1 Then
                    lblBody.Text = "The Leave Application AMENDMENT of " & ln & " will be " & IIf(ViewState("pApprove") = "YES", "APPROVED", "DISAPPROVED")

                    lblBody.Text = "LEAVE AMENDMENT " & IIf(ViewState("pApprove") = "YES", "APPROVAL", "DISAPPROVAL") & " OF " & ln

                    lblviewEmpName.Text = ln
                    txtviewDateFrom.Text = recStaff.Fields("LeaveDateFromNew").Value
                    txtviewDateTo.Text = recStaff.Fields("LeaveDateToNew").Value
                    txtviewLeaveType.Text = recStaff.Fields("LeaveDesc").Value
                    txtviewNoOfDays.Text = recStaff.Fields("Amended").Value
                    txtviewReason.Text = recStaff.Fields("AmendRemarks").Value
                    txtviewDateFiled.Text = recStaff.Fields("AmendLogs").Value
                    txtviewEmpRemarks.Text = Trim(recStaff.Fields("EmpRemarks").Value)
                Else
                    lblviewEmpName.Text = ln
                    txtviewDateFiled.Text = recStaff.Fields("DateFiled").Value
                    divImmOfficer.Visible = False
                End If
                lblBalanceMsg.Visible = True
                lblBalanceMsg.Text = ""
                lblBalanceMsg.Font.Bold = False

                btnMsgOk.Visible = True
                btnMsgClose.Visible = True
                lblAddress.Visible = False
                ' A disapproval leaves optAuth and optDedn disabled. For any other pApprove value
                ' they stay enabled from the start of the method.
                If ViewState("pApprove") = "NO" Then
                    optAuth.Enabled = False
                    optDedn.Enabled = False
                End If
                ' Repeats the current optAuth choice, upper-cased, in the client-side setAuth
                ' script when the panel renders.
                If optAuth.SelectedValue.ToUpper <> "" Then ClientScript.RegisterStartupScript(Me.GetType(), "setAuth", "<script> setAuth('" & optAuth.SelectedValue.ToUpper & "');</script>")

            Else
                SendAlert("Error", "Error occured! No records found.", "warning")
            End If
            recStaff.Close()
            ' Runs whether or not a row was found, so the message panel opens and panAddNew is
            ' marked Disabled even after the no-records alert.
            panEmailMsg.Style.Add("display", "block")
            panAddNew.Attributes.Add("class", "Disabled")
            recStaff = Nothing
        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub
    ''' <summary>
    ''' True builds two one-row date/leave-type grids: the original ViewState("LeaveDate") and the
    ''' new txtTransferDate, both formatted with Session("dtFormat2"). False builds one status row
    ''' from the filed-leave controls.
    ''' </summary>
    Protected Sub LoadGridViews(DateTransfer As Boolean)
        Try
            If DateTransfer = True Then
                lblBody.Text = "LEAVE MODIFICATION OF " & Session("lNick")
                With dt
                    .Columns.Add(New DataColumn("Date", GetType(String)))
                    .Columns.Add(New DataColumn("Leave Type", GetType(String)))
                End With

                lblTransferFrom.Visible = True
                lblTransferTo.Visible = True
                dr = dt.NewRow
                dr("Date") = CDate(ViewState("LeaveDate")).ToString(Session("dtFormat2").ToString)
                dr("Leave Type") = Trim(ViewState("LeaveCode").ToString) & ""
                dt.Rows.Add(dr)

                With grdLeaveApprove
                    .DataSource = Nothing
                    .DataSource = dt
                    .DataBind()
                End With

                ' grdLeaveApprove created its rows during DataBind, so clearing here only changes
                ' what grdLeaveApprove2 receives.
                dt.Rows.Clear()
                dr = dt.NewRow
                dr("Date") = CDate(txtTransferDate.Text).ToString(Session("dtFormat2").ToString)
                dr("Leave Type") = Trim(ViewState("LeaveCode").ToString) & ""
                dt.Rows.Add(dr)


                With grdLeaveApprove2
                    .DataSource = Nothing
                    .DataSource = dt
                    .DataBind()
                End With

            Else
                lblBody.Text = "LEAVE APPLICATION STATUS OF " & Session("lNick")
                lblTransferFrom.Visible = False
                lblTransferTo.Visible = False

                dt = New DataTable
                dr = dt.NewRow

                ' Column sets: WithSupervisor True with endorsements 1 gives Supervisor Remarks
                ' only, and WithSupervisor True with any other endorsements gives Supervisor and
                ' Manager Remarks. WithSupervisor not True gives Manager Remarks only. The row
                ' fill below follows the same three cases.
                With dt
                    .Columns.Add(New DataColumn("Stage", GetType(String)))
                    .Columns.Add(New DataColumn("Authorization", GetType(String)))
                    .Columns.Add(New DataColumn("Date", GetType(String)))
                    .Columns.Add(New DataColumn("Leave Type", GetType(String)))
                    .Columns.Add(New DataColumn("From", GetType(String)))
                    .Columns.Add(New DataColumn("To", GetType(String)))
                    .Columns.Add(New DataColumn("No. of Days", GetType(String)))
                    .Columns.Add(New DataColumn("Reason", GetType(String)))
                    .Columns.Add(New DataColumn("Emp. Remarks", GetType(String)))
                    If Session("WithSupervisor") = True Then
                        If Session("endorsements") = 1 Then
                            .Columns.Add(New DataColumn("Supervisor Remarks", GetType(String)))
                        Else
                            .Columns.Add(New DataColumn("Supervisor Remarks", GetType(String)))
                            .Columns.Add(New DataColumn("Manager Remarks", GetType(String)))
                        End If
                    Else
                        .Columns.Add(New DataColumn("Manager Remarks", GetType(String)))
                    End If
                End With
                Dim strsql As String = ""
                Dim rs As New ADODB.Recordset
                ' The function's second argument is 2 when endorsements is 1 or WithSupervisor is
                ' set, and 1 otherwise. An empty result leaves Stage blank.
                strsql = "SELECT [Status] FROM dbo.fn_LoadLeaveStatus (" & CInt(ViewState("pRowID")) & " , " & IIf(Session("endorsements") = 1 Or Session("WithSupervisor"), 2, 1) & ")"
                rs = dbConn.Execute(strsql)
                If Not rs.EOF Then
                    dr("Stage") = Trim(rs.Fields("Status").Value) & ""
                Else
                    dr("Stage") = ""
                End If
                rs.Close()

                dr("Authorization") = drpfiledAuthorize.SelectedItem.Text
                dr("Date") = DateFiled()
                dr("Leave Type") = IIf(drpFiledLeaveType.Visible = True, Trim(drpFiledLeaveType.SelectedItem.Text) & "", Trim(txtFiledLeaveType.Text) & "")
                ' txtFiledTime is split on "-". For example, "08:00 AM - 05:00 PM" gives From
                ' "08:00 AM" and To "05:00 PM". Text with no "-" makes index 1 throw, which ends
                ' in CatchErrors.
                dr("From") = Trim(txtFiledTime.Text.Split("-").ToList()(0)) & ""
                dr("To") = Trim(txtFiledTime.Text.Split("-").ToList()(1)) & ""
                dr("No. of Days") = Trim(txtFiledDays.Text) & ""
                dr("Reason") = Trim(txtFiledReason.Text) & ""
                dr("Emp. Remarks") = Trim(txtFiledEmployee.Text) & ""
                If Session("WithSupervisor") = True Then
                    If Session("endorsements") = 1 Then
                        dr("Supervisor Remarks") = Trim(txtFiledSupervisor.Text) & ""
                    Else
                        dr("Supervisor Remarks") = Trim(txtFiledSupervisor.Text) & ""
                        dr("Manager Remarks") = Trim(txtFiledManager.Text) & ""
                    End If
                Else
                    dr("Manager Remarks") = Trim(txtFiledManager.Text)

                End If
                dt.Rows.Add(dr)
                With grdLeaveApprove
                    .Style.Remove("display")
                    .DataSource = Nothing
                    .DataSource = dt
                    .DataBind()
                End With
                grdLeaveApprove2.Style.Add("display", "none")
                With grdLeaveApprove3
                    .Style.Add("display", "none")
                    Dim dv As DataView = dt.DefaultView
                    dv.RowFilter = "Stage NOT = 'DISAPPROVED'"
                    .DataSource = dv
                    .DataBind()
                End With
                ' Shows the signature area that SendPanelToEmail hid, but only on the status path;
                ' the date-transfer path leaves it hidden.
                dvSignature.Style.Add("display", "inline")
            End If
        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub

    ''' <summary>
    ''' Counts days from the from-date up to, but not including, the to-date whose weekday name
    ''' (such as "Monday") is in WorkDays. A count of zero gives the from-date alone. For example,
    ''' Jan 5 to Jan 5 gives "Jan 05, ..." by itself. Any counted day gives "from to to".
    ''' </summary>
    Protected Function DateFiled(Optional ByVal Mode As String = "") As String
        Dim lText As String = ""
        Dim dFrom As Date
        Dim dTo As Date
        Dim wDays As Integer = 0
        ' Both dates are parsed, formatted with Session("dtFormat"), then parsed back, so the
        ' comparison uses whatever that format keeps.
        dFrom = Convert.ToDateTime(CDate(txtFiledDateFrom.Text).ToString(Session("dtFormat")))
        dTo = Convert.ToDateTime(CDate(txtFiledDateTo.Text).ToString(Session("dtFormat")))
        While dFrom < dTo
            If WorkDays.Contains(dFrom.DayOfWeek.ToString) = True Then
                wDays += 1
            End If
            dFrom = dFrom.AddDays(1)
        End While
        If wDays = 0 Then
            lText = CDate(txtFiledDateFrom.Text).ToString("MMM dd, yyyy")
        Else
            lText = CDate(txtFiledDateFrom.Text).ToString("MMM dd, yyyy") & " to " & CDate(txtFiledDateTo.Text).ToString("MMM dd, yyyy")
        End If

        Return lText

    End Function

    ''' <summary>
    ''' Adds TotalDeduct once for each non-holiday day in the inclusive range that is a WorkDays
    ''' weekday, or for any weekday when LeaveType is "ML". For example, 0.5 over Monday to Friday,
    ''' with those days in WorkDays and no holidays, returns 2.5 and stores 5 in
    ''' Session("NumberOfDays"). A from-date after the to-date returns 0 and stores 0.
    ''' </summary>
    Protected Function ComputeTotalOfDays(ByVal TotalDeduct As Double, ByVal DFrom As String, ByVal DTo As String, Optional ByVal LeaveType As String = "") As Double
        Dim tmpDFrom As Date = Convert.ToDateTime(DFrom)
        Dim tmpDTo As Date = Convert.ToDateTime(DTo)
        Dim tmpCount As Integer = 0
        Dim ComputedTotal As Double = Nothing

        While tmpDFrom <= tmpDTo
            If WorkDays.Contains(tmpDFrom.DayOfWeek.ToString) = True Or Trim(LeaveType) & "" = "ML" Then
                If CheckHoliday(tmpDFrom) = False Then
                    ComputedTotal += TotalDeduct
                    tmpCount += 1
                End If
            End If
            tmpDFrom = tmpDFrom.AddDays(1)
        End While
        Session("NumberOfDays") = tmpCount
        Return ComputedTotal
    End Function

    ''' <summary>
    ''' Compares only month and day against a fixed list, so a listed date counts as a holiday in
    ''' every year. If formatting throws, CatchErrors runs and the function returns the Boolean
    ''' default, False.
    ''' </summary>
    Protected Function CheckHoliday(ByVal dtFrom As DateTime) As Boolean
        Try
            If dtFrom.ToString("MM/dd") <> "12/25" And dtFrom.ToString("MM/dd") <> "01/01" And dtFrom.ToString("MM/dd") <> "11/01" And dtFrom.ToString("MM/dd") <> "11/30" And dtFrom.ToString("MM/dd") <> "12/30" And dtFrom.ToString("MM/dd") <> "06/12" And dtFrom.ToString("MM/dd") <> "05/01" And dtFrom.ToString("MM/dd") <> "12/24" And dtFrom.ToString("MM/dd") <> "12/31" And dtFrom.ToString("MM/dd") <> "04/09" Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            CatchErrors()
        End Try
    End Function

#End Region

#Region "COMMAND BUTTONS"
    Protected Sub cmdFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFilters.Click
        Try
            ' Holds the request thread for 1.5 seconds before LoadData reloads the page data.
            System.Threading.Thread.Sleep(1500)
            LoadData()
        Catch ex As Exception
            CatchErrors()
        End Try

    End Sub
    Protected Sub btnLogoff_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLogoff.Click
        ' Logging has to come before Session.RemoveAll because it reads Session("Biocode").
        eLeaveLogs("Logout", Session("Biocode"), Session("Biocode") & " successfully logged out.")
        Session.RemoveAll()
        Response.Redirect("~/Login.aspx")
    End Sub
    ''' <summary>
    ''' Sets only the amend flag; Session("endorsements") keeps its earlier value for the next page.
    ''' </summary>
    Protected Sub btnamend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnamend.Click
        Session("amend") = 1
        Response.Redirect("~/eLeaveFiling.aspx?User=" & Session("EmpName"))
    End Sub
    Protected Sub btnCheckamend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheckamend.Click
        Session("amend") = 1
        Response.Redirect("~/eLeaveChecking.aspx?User=" & Session("EmpName"))
    End Sub
    ''' <summary>
    ''' This and the next three handlers reopen this page with one of the four amend/endorsements
    ''' pairs. The pair decides the amendment branch and the HRD or superior wording in
    ''' SendPanelToEmail, and the remark columns in LoadGridViews.
    ''' </summary>
    Protected Sub btnApproveEndorsed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApproveEndorsed.Click
        Session("amend") = 0
        Session("endorsements") = 1
        Response.Redirect("~/eLeaveApproval.aspx?User=" & Session("EmpName"))
    End Sub

    Public Sub btnApproveEndorsedAmend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApproveEndorsedAmend.Click
        Session("amend") = 1
        Session("endorsements") = 1
        Response.Redirect("~/eLeaveApproval.aspx?User=" & Session("EmpName"))
    End Sub
    Public Sub btnApproveAmendment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApproveAmendment.Click
        Session("amend") = 1
        Session("endorsements") = 0
        Response.Redirect("~/eLeaveApproval.aspx?User=" & Session("EmpName"))
    End Sub
    Protected Sub btnApproveLeave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApproveLeave.Click
        Session("amend") = 0
        Session("endorsements") = 0
        Response.Redirect("~/eLeaveApproval.aspx?User=" & Session("EmpName"))
    End Sub
    ''' <summary>
    ''' Like the two amend buttons, these set amend only and leave endorsements unchanged.
    ''' </summary>
    Protected Sub btnLeave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLeave.Click
        Session("amend") = 0
        Response.Redirect("~/eLeaveFiling.aspx?User=" & Session("EmpName"))
    End Sub
    Protected Sub btnChecking_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChecking.Click
        Session("amend") = 0
        Response.Redirect("~/eLeaveChecking.aspx?User=" & Session("EmpName"))
    End Sub
#End Region


End Class

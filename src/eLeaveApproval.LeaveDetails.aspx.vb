' Drives the leave-edit modal of the approval page. Navigation buttons set Session("EMLL") and
' redirect. Dropdown handlers lock or preset the authorize choice by leave type, then recompute
' the filed days, sometimes through sp_ComputeUnauthorizedLeave. GridView handlers fill and format
' the nested detail and attachment grids. Because a postback closes the #modEditLeave Bootstrap
' modal, several handlers register a startup script that opens it again. The handlers read
' ViewState keys pRowID, SuperiorLevel, StaffBiocode and pStatus and several Session values, so
' these must be filled before the modal is used.
Imports ADODB
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Math
Imports System.Data.SqlClient

Partial Class eLeaveApproval
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sets Session("EMLL") to 1; btnLeaveSetting_Click sends the user to the same maintenance page
    ''' with 0. That flag is the only difference between the two redirects.
    ''' </summary>
    Protected Sub btnEMLL_Click(sender As Object, e As EventArgs) Handles btnEMLL.Click
        Session("EMLL") = 1
        Response.Redirect("~/eLeaveMaintenance.aspx?User=" & Session("EmpName"))
    End Sub

    Protected Sub btnLeaveSetting_Click(sender As Object, e As EventArgs) Handles btnLeaveSetting.Click
        Session("EMLL") = 0
        Response.Redirect("~/eLeaveMaintenance.aspx?User=" & Session("EmpName"))
    End Sub

    Protected Sub btnOpenCancellation_Click(sender As Object, e As EventArgs)
        Session("EMLL") = 0
        Response.Redirect("~/eLeaveOpenCancellation.aspx?User=" & Session("EmpName"))
    End Sub
    ''' <summary>
    ''' Hides the email message panel, clears panAddNew's class and re-enables the OK button. It
    ''' then reopens the edit modal, which the postback had closed.
    ''' </summary>
    Protected Sub btnMsgClose_Click(sender As Object, e As EventArgs) Handles btnMsgClose.Click
        panEmailMsg.Style.Add("display", "none")
        panAddNew.Attributes.Add("class", "")
        btnMsgOk.Enabled = True
        ClientScript.RegisterStartupScript(Me.GetType(), "Show", "<script> $('#modEditLeave').modal('show');</script>")
    End Sub
    ''' <summary>
    ''' Classifies Session("RecordCount") against the inclusive range 60..105. For example, 59 gives
    ''' "MinDays", 60 and 105 give "", and 106 gives "MaxDays". A missing session value becomes 0
    ''' through CInt, so it yields "MinDays".
    ''' </summary>
    Protected Function CheckMLOnGridview() As String
        Dim msg As String = ""
        Dim RowCntGridfullPermit As Integer
        Dim MaxSelect As Integer = 105
        Dim MinSelect As Integer = 60
        RowCntGridfullPermit = CInt(Session("RecordCount"))
        Dim drpDown As DropDownList = Nothing
        If RowCntGridfullPermit < MinSelect Then

            msg = "MinDays"
        ElseIf RowCntGridfullPermit > MaxSelect Then

            msg = "MaxDays"
        Else
            msg = ""
        End If
        Return msg
    End Function

    ''' <summary>
    ''' For ML, PL, EMLL and MCW the authorize dropdown is locked at index 1. For other types it is
    ''' locked at 1 when the approval index is 0; otherwise it is unlocked and reset to 0. Balances
    ''' are then recomputed and the fields checked before the days box is refilled.
    ''' </summary>
    Protected Sub drpFiledApproved_OnSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim drpFiledApproved As DropDownList = CType(sender, DropDownList)
            Dim drpfiledAuthorize As DropDownList = Me.drpfiledAuthorize
            Dim txtFiledLeaveType As TextBox = Me.txtFiledLeaveType
            If "" & Trim(txtFiledLeaveType.Text) = "ML" _
                Or "" & Trim(txtFiledLeaveType.Text) = "PL" _
                Or "" & Trim(txtFiledLeaveType.Text) = "EMLL" _
                Or "" & Trim(txtFiledLeaveType.Text) = "MCW" Then
                drpfiledAuthorize.Enabled = False
                drpfiledAuthorize.SelectedIndex = 1 '0-none 1-no 2-yes
            Else
                If drpFiledApproved.SelectedIndex = 0 Then
                    drpfiledAuthorize.Enabled = False
                    drpfiledAuthorize.SelectedIndex = 1 '0-none 1-no 2-yes
                Else
                    drpfiledAuthorize.Enabled = True
                    drpfiledAuthorize.SelectedIndex = 0 '0-none 1-no 2-yes
                End If

            End If
            ComputeDays()
            CheckFields()
            ' Both locked branches set index 1, so the four special types and unapproved entries
            ' always take the stored-procedure path. Other cases restore the days saved earlier in
            ' Session("tmpFiledDays").
            If drpfiledAuthorize.SelectedIndex = 1 Then
                Dim rsLeave As New ADODB.Recordset
                Dim strSQL As String
                ' ViewState("pRowID") must be present. If it is missing, ToString throws and the
                ' Catch hands the error to CatchErrors.
                strSQL = "EXEC sp_ComputeUnauthorizedLeave " & CInt(ViewState("pRowID").ToString)
                rsLeave = dbConn.Execute(strSQL)
                Me.txtFiledDays.Text = rsLeave.Fields("TotalConsumedOrDeduct").Value
                rsLeave.Close()
            Else
                Me.txtFiledDays.Text = Session("tmpFiledDays")
            End If
            ClientScript.RegisterStartupScript(Me.GetType(), "Show", "<script> $('#modEditLeave').modal('show');</script>")
        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub

    ''' <summary>
    ''' Finds a column index by header text, trimmed and case-insensitive. Without a sender it scans
    ''' e.Row, but only when e.Row is the header row. With a sender it scans that GridView's
    ''' HeaderRow. Example: headers "", "ID", "Shift" with "shift" give 2. A miss, a non-header row
    ''' or an exception all return 0, which is indistinguishable from a match in the first column.
    ''' </summary>
    Protected Function GetConstant(ByVal HeaderName As String, ByVal e As GridViewRowEventArgs, Optional sender As Object = Nothing) As Integer
        Dim r As Integer
        Try
            If sender Is Nothing Then
                With e.Row
                    If .RowType = DataControlRowType.Header Then
                        For r = 0 To e.Row.Cells.Count - 1
                            If Trim(HeaderName.ToUpper) = Trim(.Cells(r).Text.ToUpper) Then
                                Return r
                            End If
                        Next
                    End If
                End With
            Else
                Dim cellIndex As Integer = 0
                For Each cell As TableCell In CType(sender, GridView).HeaderRow.Cells
                    If Trim(HeaderName.ToUpper) = Trim(cell.Text.ToUpper) Then
                        Return cellIndex
                    End If
                    cellIndex += 1
                Next
            End If
            Return 0
        Catch ex As Exception
            CatchErrors()
        End Try
    End Function

    ''' <summary>
    ''' Differs from drpFiledApproved_OnSelectedIndexChanged in three ways. The special leave types
    ''' reset authorize to index 0, not 1. The unlocked branch keeps the user's current choice.
    ''' CheckFields is not called.
    ''' </summary>
    Protected Sub DropDown_OnSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If "" & Trim(txtFiledLeaveType.Text) = "ML" Or "" & Trim(txtFiledLeaveType.Text) = "PL" Or "" & Trim(txtFiledLeaveType.Text) = "EMLL" Or "" & Trim(txtFiledLeaveType.Text) = "MCW" Then
                drpfiledAuthorize.Enabled = False
                drpfiledAuthorize.SelectedIndex = 0 '0-none 1-no 2-yes
            Else
                If drpFiledApproved.SelectedIndex = 0 Then
                    drpfiledAuthorize.Enabled = False
                    drpfiledAuthorize.SelectedIndex = 1 '0-none 1-no 2-yes
                Else
                    drpfiledAuthorize.Enabled = True
                End If
            End If
            ComputeDays()
            ' The procedure gets the row id, 1 only when the authorize value is exactly "Yes"
            ' (else 0), and ViewState("SuperiorLevel"). An empty value skips the call, leaving the
            ' days box as ComputeDays left it.
            If drpfiledAuthorize.SelectedValue <> "" Then
                Dim rsLeave As New ADODB.Recordset
                Dim strSQL As String
                strSQL = "EXEC sp_ComputeUnauthorizedLeave " & CInt(ViewState("pRowID").ToString) & ", " _
                             & IIf(drpfiledAuthorize.SelectedValue = "Yes", 1, 0) & ", " _
                             & ViewState("SuperiorLevel") & ""
                rsLeave = dbConn.Execute(strSQL)
                ' When the procedure returns no row, the days box keeps its previous text.
                If Not (rsLeave.EOF) Then
                    Me.txtFiledDays.Text = rsLeave.Fields("TotalConsumedOrDeduct").Value
                End If
                rsLeave.Close()

            End If
            ClientScript.RegisterStartupScript(Me.GetType(), "Show", "<script> $('#modEditLeave').modal('show');</script>")


        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the balances first, so each call subtracts from fresh figures rather than from a
    ''' previously reduced label. The deduction happens only when the leave-type dropdown is
    ''' visible, the approval index is 1 and an authorize item with text is selected.
    ''' </summary>
    Protected Function ComputeDays() As Boolean
        Try
            Dim drpUnauthorized As DropDownList = Nothing
            Dim drpLeaveType As DropDownList = Nothing
            Dim txtDays As TextBox = Nothing
            Dim lblError As HtmlGenericControl = Nothing

            LoadLeaveBalance()

            drpUnauthorized = drpfiledAuthorize
            drpLeaveType = drpFiledLeaveType
            txtDays = txtFiledDays
            lblError = lblNoRemainingBalance
            lblNoRemainingBalance.Visible = False
            If drpLeaveType.Visible Then
                If drpFiledApproved.SelectedIndex = 1 And Not (Trim(drpUnauthorized.SelectedItem.Text) & "" = "") Then
                    Select Case "" & Trim(drpLeaveType.SelectedItem.Text)
                        Case "VL"
                            ' The balance must be strictly greater than the days. For example, VL
                            ' 5 with 3 days leaves 2 in the label, but 5 with 5 days shows the
                            ' no-remaining-balance error. Leave types other than VL and EMLL are
                            ' not checked.
                            If CDbl(lblVL.Text) > CDbl(txtDays.Text) Then
                                ' Subtracts two label strings, relying on Visual Basic's implicit
                                ' string-to-number conversion. The result is written back as text.
                                lblVL.Text = lblVL.Text - txtDays.Text
                            Else
                                lblError.Visible = True
                            End If
                        Case "EMLL"
                            If CDbl(lblEMLL.Text) > CDbl(txtDays.Text) Then
                                lblEMLL.Text = lblEMLL.Text - txtDays.Text
                            Else
                                lblError.Visible = True
                            End If
                    End Select

                End If
            End If

        Catch ex As Exception
            CatchErrors()
        End Try
    End Function

    ''' <summary>
    ''' Loads the attachment list for ViewState("StaffBiocode") and the given date, formatted with
    ''' Session("dtFormat"), through sp_UploadFiles using parameters. SqlDataAdapter.Fill opens and
    ''' closes the connection on its own.
    ''' </summary>
    Protected Sub LoadgrdLeaveDetails3(ByVal sender As Object, ByVal LeaveDate As String, Optional ByVal RowIndex As Integer = 0)
        Try
            Dim grdLeaveDetails3 As GridView = CType(sender, GridView)
            Dim grdParentRow As GridViewRow = grdLeaveDetails3.NamingContainer
            Dim rsDtl As ADODB.Recordset = Nothing
            Dim strSQL As String

            Dim Connection As New SqlConnection("Data Source=" & gServerName & ";Integrated Security=False;User ID=" & _
                                      gDatabaseName & ";pwd=" & Session("eLeave") & ";database=" & gDatabaseName)


            strSQL = "EXEC sp_UploadFiles @StaffBiocode, @LeaveDate"

            Dim Command As New SqlCommand()
            Dim Adapter As New SqlDataAdapter
            Dim Table As New DataTable

            With Command
                .CommandText = strSQL
                .CommandType = CommandType.Text
                .Connection = Connection
                .Parameters.AddWithValue("@StaffBiocode", ViewState("StaffBiocode") & "")
                .Parameters.AddWithValue("@LeaveDate", CDate(LeaveDate).ToString(Session("dtFormat")))
            End With

            With Adapter
                .SelectCommand = Command
                .Fill(Table)
            End With


            ' An expression column whose expression is the constant RowIndex. For example,
            ' RowIndex 3 gives the expression "3", so every attachment row reports 3 as its parent
            ' row.
            Table.Columns.Add(New DataColumn("RowIndex", GetType(System.Int32), CStr(RowIndex)))

            With grdLeaveDetails3
                .DataSource = Nothing
                .DataSource = Table
                .DataBind()
            End With


        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub


    ''' <summary>
    ''' Only the "Viewing" command builds a file path, but the modal is reopened for any command.
    ''' There is no Try here, so a txtFiledDateFrom that CDate cannot parse raises out of the
    ''' handler.
    ''' </summary>
    Protected Sub grdLeaveDetails3_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs)

        If e.CommandName = "Viewing" Then


            Dim GridView As GridView = CType(sender, GridView)
            Dim btnDetails As GridViewRow = CType(DirectCast(e.CommandSource, Control).NamingContainer, GridViewRow)

            Dim LeaveDate As String
            Dim FileName As String
            Dim Emp As String

            ' The date in the file path comes from txtFiledDateFrom, not from the clicked row.
            LeaveDate = Format(CDate(Me.txtFiledDateFrom.Text), Session("dtFormat"))
            FileName = "" & Trim(btnDetails.Cells(AtchFileName).Text)
            Emp = "" & Trim(btnDetails.Cells(AtchBiocode).Text)

            ' JavaScriptStringEncode keeps quotes or backslashes in the employee, date or file
            ' name from breaking the single-quoted script literal.
            Me.Page.ClientScript.RegisterStartupScript(Me.GetType(), "OnClick", "SaveToDisk('js/UploadFiles/" + HttpUtility.JavaScriptStringEncode(Emp) + "/" + HttpUtility.JavaScriptStringEncode(LeaveDate) + "/" + HttpUtility.JavaScriptStringEncode(FileName) + "');", True)
            ViewPDFPopUp.Show()

        End If

        ClientScript.RegisterStartupScript(Me.GetType(), "Show", "<script> $('#modEditLeave').modal('show');</script>")

    End Sub

    ''' <summary>
    ''' Toggles the nested detail grid under the row whose expand button was clicked. The query runs
    ''' on every click, including a collapse whose result is discarded.
    ''' </summary>
    Protected Sub grdLeaveDetails2(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim imgBtn As Object = CType(sender, ImageButton)
            Dim row As GridViewRow = TryCast(imgBtn.NamingContainer, GridViewRow)

            Dim grdDetail2 As GridView
            Dim imageSwitch As ImageButton
            Dim strSQL As String
            Dim Connection As New SqlConnection("Data Source=" & gServerName & ";Integrated Security=False;User ID=" & _
                                     gDatabaseName & ";pwd=" & Session("eLeave") & ";database=" & gDatabaseName)


            strSQL = "EXEC [sp_LeaveD_Display] @EmpCode, 1, @RowID, 2"


            Dim Command As New SqlCommand()
            Dim Adapter As New SqlDataAdapter
            Dim Table As New DataTable

            With Command
                .CommandText = strSQL
                .CommandType = CommandType.Text
                .Connection = Connection
                .Parameters.AddWithValue("@EmpCode", Trim(Session("SelectedEmpCode")))
                ' Cell gID of the parent row must hold the leave row id.
                .Parameters.AddWithValue("@RowID", row.Cells(gID).Text)
            End With

            With Adapter
                .SelectCommand = Command
                .Fill(Table)
            End With

            grdDetail2 = CType(row.FindControl("grdLeaveDetails2"), GridView)
            imageSwitch = CType(row.FindControl("showhide"), ImageButton)

            ' The button's CommandArgument carries the toggle state. Only "Show" expands and
            ' binds, and any other value collapses. So the button must start with "Show" for the
            ' first click to open the panel.
            With imageSwitch
                If .CommandArgument = "Show" Then
                    .CommandArgument = "Hide"
                    .ImageUrl = "~/Icons/minus.png"
                    With grdDetail2
                        .DataSource = Nothing
                        .DataSource = Table
                        .DataBind()
                    End With
                    row.FindControl("pnlgrdViewDetails2").Visible = True
                Else
                    .CommandArgument = "Show"
                    .ImageUrl = "~/Icons/plus.png"
                    row.FindControl("pnlgrdViewDetails2").Visible = False
                End If
            End With

            ClientScript.RegisterStartupScript(Me.GetType(), "Show", "<script> $('#modEditLeave').modal('show');</script>")


        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub


    ''' <summary>
    ''' GridView raises RowDataBound for the header before the data rows. The column indexes found
    ''' here in the header are therefore set before the data rows use them. If a header text is
    ''' renamed, GetConstant returns 0 and the wrong column is hidden.
    ''' </summary>
    Protected Sub grdLeaveDetails2_RowDataBound(sender As Object, e As GridViewRowEventArgs)


        Try
            With e.Row
                If .RowType = DataControlRowType.Header Then

                    MgrRemarks = GetConstant("Manager Remarks", e)
                    SupvisorRemarks = GetConstant("Supervisor Remarks", e)
                    ShiftD = GetConstant("Shift", e)

                End If

                If .RowType = DataControlRowType.DataRow Or .RowType = DataControlRowType.Header Then

                    .Cells(1).Visible = False
                    .Cells(2).Visible = False
                    ' Columns 1, 2 and the Shift column are hidden, but their text is still bound
                    ' and read below.
                    .Cells(ShiftD).Visible = False

                    Select Case Me.ViewState("pStatus")
                        Case "PENDING"
                            ' A pending leave hides one remarks column: manager remarks when
                            ' endorsements is 0, otherwise supervisor remarks.
                            .Cells(IIf(Session("endorsements") = 0, MgrRemarks, SupvisorRemarks)).Visible = False

                            If .RowType = DataControlRowType.DataRow Then
                                ' For pending shift employees, the first cell (the edit control)
                                ' is usable only on rows whose hidden Shift cell reads "True".
                                If Session("isShift") Then
                                    If .Cells(ShiftD).Text = "True" Then
                                        .Cells(0).Enabled = True

                                    Else
                                        .Cells(0).Enabled = False
                                    End If
                                End If
                            End If

                        Case Else
                            .Cells(0).Visible = False
                            ' CBool(x) = 0 is true only when x is 0, so this branch shows the same
                            ' remarks column that the PENDING branch hides. Non-pending rows also
                            ' lose the first column entirely.
                            .Cells(IIf(CBool(Session("endorsements")) = 0, MgrRemarks, SupvisorRemarks)).Visible = True
                    End Select


                    If Session("isShift") Then
                        ' On the header row this cell holds the header text rather than "True", so
                        ' only data rows are tinted and given the tooltip.
                        If .Cells(ShiftD).Text = "True" Then
                            .BackColor = Color.Cornsilk
                            .ToolTip = "This leave was already modifed."
                        End If
                    End If

                End If
            End With

        Catch ex As Exception
            CatchErrors()
        End Try

    End Sub

    Protected Sub Attachments_RowDataBound(sender As Object, e As GridViewRowEventArgs)


        Try
            With e.Row
                If .RowType = DataControlRowType.DataRow Or .RowType = DataControlRowType.Header Then
                    ' These bookkeeping columns are hidden but keep their text, which the path
                    ' built below and grdLeaveDetails3_RowCommand read.
                    .Cells(AtchBiocode).Visible = False
                    .Cells(AtchUploaddate).Visible = False
                    .Cells(AtchRowID).Visible = False
                    .Cells(AtchFrom).Visible = False
                    .Cells(AtchTo).Visible = False
                    .Cells(AtchRowIndex).Visible = False
                End If

                If .RowType = DataControlRowType.DataRow Then
                    ' The path is employee/date/file, built from the biocode, To and file name
                    ' cells; the first two are hidden but still hold their text. A To cell that
                    ' does not parse as a date throws and ends in CatchErrors.
                    .Cells(AtchView).Attributes.Add("onClick", "SaveToDisk('js/UploadFiles/" + HttpUtility.JavaScriptStringEncode(Trim(.Cells(AtchBiocode).Text) & "") + "/" & _
                                             HttpUtility.JavaScriptStringEncode(CDate(e.Row.Cells(AtchTo).Text).ToString(Session("dtFormat")) & "") + "/" & HttpUtility.JavaScriptStringEncode(Trim(.Cells(AtchFileName).Text) & "") + "');return false")
                End If
            End With

        Catch ex As Exception
            CatchErrors()
        End Try


    End Sub

    ''' <summary>
    ''' Switches the shared panel between two modes. True gives add-date mode, showing the from/to
    ''' date fields and the OK button. False gives transfer mode, showing the transfer date, its
    ''' note and the transfer button. Each mode clears its own inputs and hides its own validation
    ''' labels, so stale errors from an earlier attempt do not reappear.
    ''' </summary>
    Protected Sub PanelSettings(ByVal AddDate As Boolean)

        Try

            If AddDate = True Then

                dAddFromDate.Visible = True
                dAddToDate.Visible = True
                dtrasferDate.Visible = False
                dtransferNote.Visible = False
                btnTransferDate.Visible = False
                btnAddDateOK.Visible = True

                txtAddDTFrom.Text = ""
                txtAddDTTo.Text = ""

                lblReqAddFromDate.Visible = False
                lblErrAddFromDate.Visible = False
                lblReqAddToDate.Visible = False
                lblErrAddToDate.Visible = False
                lblErrSat.Visible = False

            Else

                dAddFromDate.Visible = False
                dAddToDate.Visible = False
                dtrasferDate.Visible = True
                dtransferNote.Visible = True
                btnTransferDate.Visible = True
                btnAddDateOK.Visible = False

                txtTransferDate.Text = ""

                lblInvalidTransferToDate.Visible = False
                lblReqTransferToDate.Visible = False
                lblErrTransferSat.Visible = False
                lblerrTransferDateNEL.Visible = False
                lblerrTransferDateVL.Visible = False

            End If

        Catch ex As Exception

        End Try

    End Sub

End Class

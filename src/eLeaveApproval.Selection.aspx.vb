' Handles a row being picked in the approval grid. It copies the leave's identifiers from grid
' cells into Session and ViewState and decides whether one or two authorize levels apply. It loads
' the leave detail rows twice, once through the shared ADODB connection for field values and once
' through a SqlDataAdapter for row counts and the shift flag. It then fills the edit form and
' either unlocks it or locks it, depending on status and endorsement mode. Last, it shows the
' legend and signature areas, binds the attachments grid and opens the client-side modal. The one
' recordset variable is reassigned to several queries in turn, so each field read depends on which
' query ran last.
Imports System.Data.SqlClient
Imports System.Web.UI

Partial Public Class eLeaveApproval
    Inherits System.Web.UI.Page

    Protected Sub grdApproval_SelectedIndexChanged(sender As Object, e As EventArgs) Handles grdApproval.SelectedIndexChanged
        Try
            Dim rs As ADODB.Recordset
            ' The index goes into the page-level RowIndex so that the attachments table at the end
            ' can stamp it on every row.
            RowIndex = grdApproval.SelectedRow.RowIndex()
            Dim Row = grdApproval.Rows(RowIndex)

            ' Trimming and appending "" always yields a string; the later stored-procedure calls
            ' read this Session value back.
            Session("SelectedEmpCode") = Trim(Row.Cells(gEmpCode).Text) & ""
            lblviewEmpName.Text = Trim(Row.Cells(gEmpFull).Text) & ""
            ' gBiocode is assigned here, from GetConstant, before it is used as the cell index of
            ' the staff biocode below.
            gBiocode = GetConstant("Biocode", Nothing, sender)

            'Check if Main or Second Authorize will be shown
            If Session("amend") = 0 Then
                ' Non-amend mode: the row id, status and both officer names come straight from
                ' their grid columns and persist in ViewState across postbacks of this page.
                ViewState("pRowID") = CInt(Row.Cells(gID).Text())
                ViewState("pStatus") = Row.Cells(gStatus).Text.ToUpper
                ViewState("pOfficer") = Trim(Row.Cells(gOfficer).Text) & ""
                ViewState("pOfficer2") = Trim(Row.Cells(gOfficer2).Text) & ""
                ViewState("StaffBiocode") = Trim(Row.Cells(gBiocode).Text) & ""
                ' Single quotes are doubled so that the biocode stays one T-SQL string literal.
                Dim strsql As String = "SELECT * FROM [fn_CheckEmpWithSupervisor] ('" & Replace(CStr(ViewState("StaffBiocode")), "'", "''") & "')"
                rs = dbConn.Execute(strsql)
                If Not rs.EOF Then
                    ' SuperiorLevel is 1 when endorsement mode is on or the employee has no
                    ' supervisor, and 2 otherwise. For example, endorsements 0 with WithSupervisor
                    ' True gives 2. If the function returns no row, SuperiorLevel keeps its
                    ' earlier ViewState value.
                    Session("WithSupervisor") = CBool(rs("WithSupervisor").Value)

                    If Session("endorsements") = 1 Or Not Session("WithSupervisor") Then
                        ViewState("SuperiorLevel") = 1
                    Else
                        ViewState("SuperiorLevel") = 2
                    End If
                End If

            ElseIf (UCase(Row.Cells(gStatus + 2).Text) = "PENDING" Or UCase(Row.Cells(gStatus + 2).Text) = "APPROVED" Or UCase(Row.Cells(gStatus + 2).Text) = "DISAPPROVED") And Session("amend") = 1 Then
                ' Amend mode reads the status two columns right of gStatus and takes the row id
                ' from the mintRemark1_C column. pProcessed is set to 0 and tested at once, so
                ' this block always runs and leaves it at 1.
                ViewState("pProcessed") = 0
                If ViewState("pProcessed") = 0 Then
                    ViewState("pApprove") = "YES"
                    ViewState("pRowID") = CInt(Row.Cells(mintRemark1_C).Text)
                    ViewState("pProcessed") = 1
                End If
            Else
                ' Any other combination warns and returns before the detail queries, so no form
                ' field is touched.
                SendAlert("Error", "Selected leave is already " & UCase(Row.Cells(gStatus).Text), "warning")
                Exit Sub
            End If

            Dim strselect As String
            ' Endorsement mode calls sp_LeaveD_Display with fixed flags, and normal mode calls
            ' sp_LeaveDetails_ForApproval. The row id goes through Integer so it is emitted as a
            ' bare number.
            If Session("endorsements") = 1 Then
                strselect = "EXEC sp_LeaveD_Display '" & Replace(Trim(Session("SelectedEmpCode")), "'", "''") & "', 1, " & CType(ViewState("pRowID").ToString, Integer) & ", 1"
            Else
                strselect = "EXEC sp_LeaveDetails_ForApproval '" & Replace(Trim(Session("SelectedEmpCode")), "'", "''") & "', " & CType(ViewState("pRowID").ToString, Integer) & ""
            End If

            ' The adapter opens and closes this connection itself during each Fill, so it is never
            ' opened explicitly.
            Dim sqlconn As New System.Data.SqlClient.SqlConnection("Data Source=" & gServerName & ";Integrated Security=False;" & _
                "User ID=" & gDatabaseName & _
            ";pwd=" & Session("eLeave") & ";database=" & gDatabaseName)
            Dim sqlcom As New System.Data.SqlClient.SqlCommand
            Dim da As New System.Data.SqlClient.SqlDataAdapter
            ' The same detail query runs on the ADODB connection; that recordset supplies every
            ' form value read below.
            rs = dbConn.Execute(strselect)
            Dim dt As New Data.DataTable
            With sqlcom
                .CommandText = strselect
                .CommandType = CommandType.Text
                .Connection = sqlconn
            End With

            With da
                .SelectCommand = sqlcom
                .Fill(dt)
            End With
            ' Session RecordCount holds the number of detail rows returned for this leave.
            Session("RecordCount") = dt.Rows.Count
            Dim dt2 As New Data.DataTable
            With da
                .SelectCommand = sqlcom
                .Fill(dt2)
            End With

            Dim dvDetails As Data.DataView = dt2.DefaultView
            ' isShift is True when at least one detail row has Shift = 1.
            dvDetails.RowFilter = "Shift = 1"
            If dvDetails.Count > 0 Then
                Session("isShift") = True
            Else
                Session("isShift") = False
            End If

            ' The first detail row gives the approval flag, start date and day count. Approve True
            ' selects index 1, otherwise index 0.
            drpFiledApproved.SelectedIndex = IIf(CBool(rs("Approve").Value), 1, 0)
            txtFiledDateFrom.Text = rs("Date").Value
            ' A LeaveConsumed of 0 falls back to Deduct. For example, LeaveConsumed 0 with Deduct
            ' 0.5 shows 0.5.
            txtFiledDays.Text = IIf(rs("LeaveConsumed").Value = 0, rs("Deduct").Value, rs("LeaveConsumed").Value)
            Session("tmpFiledDays") = txtFiledDays.Text
            ' After moving to the last detail row, the end date, time, reason and all remarks come
            ' from that final row.
            rs.MoveLast()
            txtFiledDateTo.Text = rs("Date").Value
            txtFiledTime.Text = Trim(rs("Time").Value) & ""
            txtFiledReason.Text = Trim(rs("Reason").Value) & ""
            txtFiledEmployee.Text = Trim(rs("Employee Remarks").Value) & ""

            txtChargeToVL.Text = IIf(CBool(rs("ChargeToVL").Value), "Yes", "No")
            ' If the recordset lacks a Supervisor Remarks field, the read throws and only the
            ' supervisor panel is hidden; the handler carries on.
            Try
                txtFiledSupervisor.Text = Trim(rs("Supervisor Remarks").Value) & ""
                dvFiledAuthorized.Attributes.Add("class", "col-md-12")
                dvfileSupervisor.Visible = True

            Catch ex As Exception
                dvfileSupervisor.Visible = False
            End Try

            ' Level 1 shows one dropdown bound to Authorize. Level 2 swaps the fields, so the
            ' second dropdown gets Authorize and the first gets Authorize2, and it narrows the
            ' container to col-sm-6 so the two sit side by side.
            If ViewState("SuperiorLevel") = 1 Then
                drpfiledAuthorize.SelectedValue = Trim(rs("Authorize").Value) & ""
                drpfiledAuthorize2.Visible = False
                lblFiledAuthorize2.Visible = False
                dvFiledAuthorized.Attributes.Add("class", "col-md-12")
            ElseIf ViewState("SuperiorLevel") = 2 Then
                drpfiledAuthorize2.Visible = True
                lblFiledAuthorize2.Visible = True
                dvFiledAuthorized.Attributes.Add("class", "col-sm-6")
                txtFiledSupervisor.Text = Trim(rs("Supervisor Remarks").Value) & ""
                drpfiledAuthorize2.SelectedValue = Trim(rs("Authorize").Value) & ""
                drpfiledAuthorize.SelectedValue = Trim(rs("Authorize2").Value) & ""
            End If

            txtFiledManager.Text = Trim(rs("Manager Remarks").Value) & ""

            txtFiledLeaveType.Visible = True
            spanAuthCheck.Visible = False
            lblerrApprove.Visible = False

            ' Appending "" guards against a missing status. The form is editable for PENDING or
            ' ENDORSED - AUTHORIZED, and for ENDORSED - UNAUTHORIZED only when the employee has a
            ' supervisor.
            If (CStr(ViewState("pStatus") & "").ToUpper = "PENDING" Or CStr(ViewState("pStatus") & "").ToUpper = "ENDORSED - AUTHORIZED") Or (CStr(ViewState("pStatus") & "").ToUpper = "ENDORSED - UNAUTHORIZED" And Session("WithSupervisor") = True) Then
                drpFiledApproved.Visible = True
                lblFiledStatus.Visible = False

                ' Without endorsements the approver edits manager remarks; in endorsement mode the
                ' supervisor remarks are editable instead and the second authorize dropdown is
                ' hidden.
                If Session("endorsements") = 0 Then
                    txtFiledSupervisor.Enabled = False
                    lblFiledAuthorize2.Visible = True
                    drpfiledAuthorize2.Visible = True
                    txtFiledManager.Enabled = True
                    txtFiledManager.Focus()
                Else
                    txtFiledSupervisor.Enabled = True
                    lblFiledAuthorize2.Visible = False
                    drpfiledAuthorize2.Visible = False
                    dvFiledAuthorized.Attributes.Add("class", "col-md-12")
                    txtFiledManager.Enabled = False
                    txtFiledSupervisor.Focus()
                End If
                drpFiledLeaveType.Visible = True
                drpfiledAuthorize.Visible = True
                txtFiledLeaveType.Text = Trim(rs("Leave").Value) & ""
                dvSignature.Style.Add("display", "inline")
                ' ML and MCW force approved index 1 and leave the authorize choice open at index
                ' 0. For other types, unless the leave is already approved, both dropdowns move to
                ' index 2 and authorize is locked. For example, VL with Approve False ends at
                ' index 2.
                If Trim(txtFiledLeaveType.Text.ToUpper) & "" = "ML" Or Trim(txtFiledLeaveType.Text.ToUpper) & "" = "MCW" Then
                    drpFiledApproved.SelectedIndex = 1
                    drpfiledAuthorize.SelectedIndex = 0
                    drpfiledAuthorize.Enabled = True

                Else
                    If Not drpFiledApproved.SelectedIndex = 1 Then
                        drpfiledAuthorize.SelectedIndex = 2
                        drpfiledAuthorize.Enabled = False
                        drpFiledApproved.SelectedIndex = 2
                    End If

                End If
                btnEditUpdate.Visible = True
                lblFiledLabeling.Text = "Approved/Disapproved"
            Else
                ' The locked view shows the status as plain text, disables every input, hides the
                ' signature pad and the update button.
                drpFiledApproved.Visible = False
                lblFiledStatus.Visible = True
                lblFiledStatus.Text = ViewState("pStatus")
                drpFiledLeaveType.Enabled = False
                drpfiledAuthorize.Enabled = False
                txtFiledLeaveType.Text = Trim(rs("Leave").Value) & ""
                txtFiledSupervisor.Enabled = False
                txtFiledManager.Enabled = False
                dvSignature.Style.Add("display", "none")
                btnEditUpdate.Visible = False
                lblFiledLabeling.Text = "Status"
                lblerrApprove.Visible = False
                spanAuthCheck.Visible = False
            End If

            ' The recordset now holds the employee's leave codes. The loop steps through
            ' RecordCount rows, and codes not listed are ignored. Legends are only switched on
            ' here, never off.
            rs = dbConn.Execute("EXEC sp_GetLeaveCodes '" & Replace(Trim(Session("SelectedEmpCode")), "'", "''") & "'")
            For i As Integer = 0 To rs.RecordCount - 1
                Dim leaveCode As String = Trim(rs("LeaveCode").Value) & ""
                If leaveCode = "VL" Then
                    dvLegendVL.Visible = True
                ElseIf leaveCode = "SL" Then
                    dvLegendSL.Visible = True
                ElseIf leaveCode = "ML" Then
                    dvLegendML.Visible = True
                    spanML.Visible = True
                    lblML.Visible = True
                ElseIf leaveCode = "SPL" Then
                    dvLegendSPL.Visible = True
                    spanSPL.Visible = True
                    lblSPL.Visible = True
                ElseIf leaveCode = "EL" Then
                    dvLegendEL.Visible = True
                ElseIf leaveCode = "NEL" Then
                    dvLegendNEL.Visible = True
                ElseIf leaveCode = "PL" Then
                    dvLegendPL.Visible = True
                    spanPL.Visible = True
                    lblPL.Visible = True
                ElseIf leaveCode = "UT" Then
                    dvLegendUT.Visible = True
                ElseIf leaveCode = "EMLL" Then
                    dvLegendEMLL.Visible = True
                    spanEMLL.Visible = True
                    lblEMLL.Visible = True
                ElseIf leaveCode = "MCW" Then
                    dvLegendMCW.Visible = True
                    spanMCW.Visible = True
                    lblMCW.Visible = True
                End If

                rs.MoveNext()
            Next
            rs.Close()


            LoadLeaveBalance()

            btnApprove.Visible = False
            btnDisapprove.Visible = False

            txtFiledLeaveType.Enabled = False
            Dim getLeave As String = ""
            ' The charge-to-VL panel appears only for EL and UT leave.
            Select Case Trim(txtFiledLeaveType.Text).ToUpper
                Case "EL", "UT"
                    dvChargeToVL.Visible = True

                Case Else
                    dvChargeToVL.Visible = False

            End Select

            ' This runs only when the editable branch left both controls visible. Any type text
            ' containing VL shows the leave-type dropdown; every other type shows the read-only
            ' text box.
            If drpFiledLeaveType.Visible And drpfiledAuthorize.Visible = True Then
                If txtFiledLeaveType.Text.ToString.Contains("VL") Then
                    getLeave = "VL"
                Else
                    getLeave = txtFiledLeaveType.Text
                End If
                Select Case Trim(getLeave).ToUpper
                    Case "VL"
                        drpFiledLeaveType.Visible = True
                        txtFiledLeaveType.Visible = False

                    Case "EL", "UT"
                        drpFiledLeaveType.Visible = False
                        txtFiledLeaveType.Visible = True

                    Case Else
                        drpFiledLeaveType.Visible = False
                        txtFiledLeaveType.Visible = True
                End Select


            Else
                drpFiledLeaveType.Visible = False
                txtFiledLeaveType.Visible = True
            End If

            'Load Signature
            ImgSignatureFiller.ImageUrl = Nothing
            ' Every signature image, label and panel is cleared and hidden first, so nothing from
            ' a previously selected row remains when a file is absent.
            ImgSignatureEndorsed.ImageUrl = Nothing
            ImgSignatureApproved.ImageUrl = Nothing

            ImgSignatureFiller.Visible = False
            ImgSignatureEndorsed.Visible = False
            ImgSignatureApproved.Visible = False

            lblFillerSignatures.Visible = False
            lblEndorserSignatures.Visible = False
            lblApproverSignatures.Visible = False

            dvFillerSignatures.Visible = False
            dvEndorserSignatures.Visible = False
            dvApprovedSignatures.Visible = False


            ' The supervisor check is repeated here, and its local result alone decides whether
            ' the endorser signature may appear.
            strselect = "SELECT * FROM [fn_CheckEmpWithSupervisor] ('" & Replace(Trim(ViewState("StaffBiocode")), "'", "''") & "')"
            rs = dbConn.Execute(strselect)
            If Not rs.EOF Then
                Dim withSupervisor As Boolean = CBool(rs("WithSupervisor").Value)
                strselect = "EXEC sp_SignaturesName_Display '" & Replace(Trim(ViewState("StaffBiocode")), "'", "''") & "'"
                rs = dbConn.Execute(strselect)
                If Not rs.EOF Then

                    ' Each signature is a PNG named by the leave row id, read from disk folders
                    ' Filling, Endorsement or Approval under SystemDirectory and served from the
                    ' matching ~/images/Signature path. The name labels come from the single
                    ' sp_SignaturesName_Display row.
                    If CheckExistSignature(SystemDirectory & "\Filling\" & ViewState("pRowID") & ".png") Then
                        dvFillerSignatures.Visible = True
                        lblFillerSignatures.Visible = True
                        ImgSignatureFiller.Visible = True
                        lblFillerSignatures.Text = rs("Filler").Value
                        ImgSignatureFiller.ImageUrl = "~/images/Signature/Filling/" & ViewState("pRowID") & ".png"
                    End If

                    If withSupervisor Then
                        If CheckExistSignature(SystemDirectory & "\Endorsement\" & ViewState("pRowID") & ".png") Then
                            dvEndorserSignatures.Visible = True
                            lblEndorserSignatures.Visible = True
                            ImgSignatureEndorsed.Visible = True
                            lblEndorserSignatures.Text = rs("Endorser").Value
                            ImgSignatureEndorsed.ImageUrl = "~/images/Signature/Endorsement/" & ViewState("pRowID") & ".png"
                        End If
                    End If

                    If CheckExistSignature(SystemDirectory & "\Approval\" & ViewState("pRowID") & ".png") Then
                        dvApprovedSignatures.Visible = True
                        lblApproverSignatures.Visible = True
                        ImgSignatureApproved.Visible = True
                        lblApproverSignatures.Text = rs("Approver").Value
                        ImgSignatureApproved.ImageUrl = "~/images/Signature/Approval/" & ViewState("pRowID") & ".png"
                    End If


                End If


            End If

            ' Attachments are queried by staff biocode and the filed date range shown on the form,
            ' reusing the same command, adapter and connection with a fresh table.
            strselect = "EXEC [sp_UploadFiles] '" & Replace(CStr(ViewState("StaffBiocode")), "'", "''") & "', '', 0, '" & Replace(txtFiledDateFrom.Text, "'", "''") & "', '" & Replace(txtFiledDateTo.Text, "'", "''") & "'"
            dt = New Data.DataTable
            With sqlcom
                .CommandText = strselect
                .CommandType = CommandType.Text
                .Connection = sqlconn
            End With

            With da
                .SelectCommand = sqlcom
                .Fill(dt)
            End With

            ' This expression column has the selected grid index as its constant expression, so
            ' every attachment row carries it; for example, 4 for the fifth grid row.
            dt.Columns.Add(New DataColumn("RowIndex", GetType(Integer), CStr(RowIndex)))
            If dt.Rows.Count > 0 Then
                dvattachments.Style.Add("display", "inline")
            Else
                dvattachments.Style.Add("display", "none")
            End If

            With grdLeaveDetails3
                .DataSource = Nothing
                .DataSource = dt
                .DataBind()
            End With

            ' Both remarks boxes are capped at 300 characters in the browser.
            txtFiledManager.Attributes.Add("maxlength", "300")
            txtFiledSupervisor.Attributes.Add("maxlength", "300")
            ' The modal is opened by a startup script only after every control above has been set,
            ' so it renders with the selected leave.
            ClientScript.RegisterStartupScript([GetType](), "Show", "<script> $('#modEditLeave').modal('show');</script>")
        Catch ex As Exception
            ' Any failure in the steps above goes to CatchErrors, and the modal script is then
            ' never registered.
            CatchErrors()
        End Try

    End Sub

End Class

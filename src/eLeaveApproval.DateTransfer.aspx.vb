' Transfers a filed leave day to a new date. A row command in the nested leave-details grid stores
' the leave code, leave date and date filed in ViewState and opens the transfer popup. The
' transfer button then checks the chosen date against the work-day list, the filing-window rule in
' checkLateFiling and existing leaves found by CheckExistingLeave before switching to shift mode.
' Queries go through ExecuteQuery, which binds each value to a positional ? placeholder on dbConn.
Imports System.Web.UI

Partial Public Class eLeaveApproval
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Values are bound in order to the ? placeholders, so their count and order must match the SQL
    ''' text.
    ''' </summary>
    Private Function ExecuteQuery(ByVal sql As String, ByVal ParamArray values() As String) As ADODB.Recordset
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = dbConn
        cmd.CommandText = sql
        For Each value As String In values
            Dim paramValue As String = If(value, "")
            ' A Nothing value becomes an empty string, and the declared size never drops below 1,
            ' so an empty value still gets a positive length.
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(paramValue)), paramValue))
        Next
        Return cmd.Execute()
    End Function

    ''' <summary>
    ''' Returns 1 when allowed and 0 otherwise. Unknown leave types give 0, and errors 1.
    ''' </summary>
    Private Function checkLateFiling(ByVal LeaveType As String, ByVal DateTo As String, Optional ByVal TransferDate As String = "") As Double
        Try
            ' With no TransferDate the start date is today, so the window is measured from now.
            Dim xDate = Format(CDate(IIf(TransferDate <> "", TransferDate, Now())), Session("dtFormat"))

            Dim result = 0.0

            If (LeaveType.ToUpper = "VL") Then
                ' VL counts working non-holiday days from xDate up to, but not including, DateTo.
                ' For example, with Monday to Friday as work days, a start on Monday and DateTo on
                ' Thursday counts Monday, Tuesday and Wednesday, giving 3.
                xDays = 0

                Dim i As Date = CDate(xDate)

                While i <> CDate(DateTo)
                    If WorkDays.Contains(i.DayOfWeek.ToString) Then
                        ' Style 101 renders HolidayDate as mm/dd/yyyy, which matches the
                        ' MM/dd/yyyy format of the bound value, so the comparison is text against
                        ' text.
                        Dim rsHoliday = ExecuteQuery("SELECT RowID From fn_Holidays () WHERE CONVERT(VARCHAR(10), HolidayDate, 101) = ?", Format(i, "MM/dd/yyyy"))

                        ' A holiday is not counted.
                        If Not rsHoliday.EOF Then
                        Else
                            xDays += 1
                        End If
                    End If

                    ' When xDate is already after DateTo, this stops the loop after the first day,
                    ' so at most one day is counted.
                    If i > CDate(DateTo) Then Exit While

                    i = DateAdd(DateInterval.Day, 1, i)
                End While

                ' With AllowCancelAfterDays set to 5, the count of 3 above gives 1.
                If xDays < CInt(Session("AllowCancelAfterDays")) Then
                    result = 1 'ALLOW
                Else
                    result = 0
                End If

            ElseIf (LeaveType.ToUpper = "SL") Then

                xDays = 0

                ' SL counts working non-holiday days from DateTo up to, but not including, xDate,
                ' and only when xDate is later. A DateTo on Monday with xDate on Wednesday counts
                ' 2.
                Dim i As Date = CDate(DateTo)
                If CDate(xDate) > i Then
                    While i <> CDate(xDate)
                        If WorkDays.Contains(i.DayOfWeek.ToString) Then
                            Dim rsHoliday = ExecuteQuery("SELECT RowID From fn_Holidays () WHERE CONVERT(VARCHAR(10), HolidayDate, 101) = ?", Format(i, "MM/dd/yyyy"))
                            If Not rsHoliday.EOF Then
                                i = DateAdd(DateInterval.Day, 1, i)
                            Else
                                i = DateAdd(DateInterval.Day, 1, i)
                                xDays += 1
                            End If
                        Else
                            i = DateAdd(DateInterval.Day, 1, i)
                        End If
                    End While
                End If

                ' Fewer than two counted days allow the request, so the count of 2 above gives 0.
                If xDays < 2 Then
                    result = 1 'ALLOW
                Else
                    result = 0
                End If
            ElseIf (LeaveType.ToUpper = "NEL") Then
                ' DateDiff gives DateTo minus xDate in calendar days, with no work-day or holiday
                ' check. A start on the 1st and DateTo on the 4th give 3.
                If DateDiff(DateInterval.Day, CDate(xDate), CDate(DateTo)) < CInt(Session("AllowCancelAfterDays")) Then
                    result = 1
                Else
                    result = 0
                End If
            End If

            checkLateFiling = result
        Catch ex As Exception
            ' A failed date conversion or query comes out as 1, and the caller treats that as not
            ' allowed.
            checkLateFiling = 1
            CatchErrors()
        End Try
    End Function
    Protected Sub btnTransferDate_Click(sender As Object, e As EventArgs) Handles btnTransferDate.Click
        Dim lblerrTransferDate As Web.UI.HtmlControls.HtmlGenericControl = Nothing
        Try
            ' The popup is shown again first so it stays open after this postback unless a later
            ' step hides it.
            AddDatePopup.Show()
            Select Case CStr(ViewState("LeaveCode"))
                Case "NEL"
                    lblerrTransferDate = lblerrTransferDateNEL
                Case "VL"
                    lblerrTransferDate = lblerrTransferDateVL
            End Select

            lblReqTransferToDate.Visible = False
            lblErrTransferSat.Visible = False
            ' For leave codes other than NEL and VL this is Nothing, so execution drops to the
            ' Catch, which reports it, and only the grid refresh at the end runs.
            lblerrTransferDate.Visible = False

            ' In VB a string compared with Nothing also matches an empty string, so a blank box
            ' counts as missing.
            If txtTransferDate.Text = Nothing Then
                lblReqTransferToDate.Visible = True
            Else
                ' The date is stored as a Date, and the later CStr calls turn it back into text in
                ' the current culture.
                ViewState("TransferDate") = CDate(txtTransferDate.Text)

                If WorkDays.Contains(ViewState("TransferDate").DayOfWeek.ToString) Then
                    ' This branch runs when checkLateFiling returns 0. Any nonzero result, an error's
                    ' included, shows the leave-type error instead. TransferDate is passed as DateTo
                    ' and DateFiled as the start date.
                    If checkLateFiling(CStr(ViewState("LeaveCode")), CStr(ViewState("TransferDate")), CStr(ViewState("DateFiled"))) = False Then
                        'if transfer date available proceed here
                        If CheckExistingLeave(CStr(ViewState("TransferDate"))) = False Then
                            ' On success the method exits here, which skips the grid refresh at
                            ' the end.
                            ViewState("ShiftMode") = True
                            SendPanelToEmail(True)
                            LoadGridViews(True)
                            AddDatePopup.Hide()
                            Exit Sub
                        Else
                            ' A clash hides the popup, and CheckExistingLeave has already queued
                            ' the duplicate-leave modal.
                            AddDatePopup.Hide()
                        End If

                    Else
                        lblerrTransferDate.Visible = True
                    End If
                Else
                    lblErrTransferSat.Visible = True
                End If

            End If
        Catch ex As Exception
            CatchErrors()
        End Try
        ' Every path except a successful transfer refreshes the approval details.
        grdApproval_SelectedIndexChanged(grdApproval, e)
    End Sub
    ''' <summary>
    ''' The action cell of a grdLeaveDetails2 row opens the transfer popup for that leave date, with
    ''' the leave code and date of the row and the date filed of its request.
    ''' </summary>
    Protected Sub grdLeaveDetails2_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs)
        If e.CommandName <> "TransferDate" Then Exit Sub
        Dim grdDetail2 As GridView = CType(sender, GridView)
        ' The row comes from the naming container of the control that raised the command.
        Dim row As GridViewRow = CType(DirectCast(e.CommandSource, Control).NamingContainer, GridViewRow)
        ViewState("LeaveCode") = Trim(row.Cells(GetConstant("Leave", Nothing, grdDetail2)).Text)
        ViewState("LeaveDate") = Trim(row.Cells(GetConstant("Date", Nothing, grdDetail2)).Text)
        ' The date filed is read from the outer grid row that holds this nested grid.
        ViewState("DateFiled") = Trim(CType(grdDetail2.NamingContainer, GridViewRow).Cells(gDateFiled).Text)
        PanelSettings(False)
        AddDatePopup.Show()
    End Sub
    ''' <summary>
    ''' Returns True when the stored procedure reports leaves already filed for this staff member on
    ''' NewDate. It also binds them to grdDupLeave and queues the modal that shows them.
    ''' </summary>
    Private Function CheckExistingLeave(Optional ByVal NewDate As String = "") As Boolean
        CheckExistingLeave = False
        Dim dtr As DataRow = Nothing
        Dim dTable As New DataTable()
        Dim LeaveDate As String = Nothing

        With dTable.Columns
            .Add(New DataColumn("Date", GetType(String)))
            .Add(New DataColumn("Leave", GetType(String)))
        End With

        LeaveDate = NewDate

        Dim xSQL = "EXEC sp_CheckExistingLeave ?, ?, ?"
        Dim rs As ADODB.Recordset = ExecuteQuery(xSQL, ViewState("StaffBiocode").ToString, LeaveDate, CStr(ViewState("LeaveCode")))
        ' In delete mode nothing is checked, and the result stays False.
        If ViewState("Mode") = "delete" Then rs.Close() : Exit Function
        While rs.EOF = False
            dtr = dTable.NewRow
            dtr("Date") = CDate(rs.Fields("Date").Value).ToString(Session("dtFormat2"))
            dtr("Leave") = rs.Fields("Leave").Value
            dTable.Rows.Add(dtr)
            CheckExistingLeave = True
            rs.MoveNext()
        End While
        rs.Close()

        If CheckExistingLeave Then
            Dim dtView As DataView = dTable.DefaultView
            ' ToTable with distinct set collapses repeated Date and Leave pairs, so each clash is
            ' listed once.
            Dim newTable = dtView.ToTable(True, "Date", "Leave")

            With grdDupLeave
                .DataSource = newTable
                .DataBind()
            End With
            lblDupMsg.Text = lblviewEmpName.Text + " have an existing filed leave on the following date: <br />"
            ' The message and grid are bound on the server, and this script opens the modal on the
            ' client after the page loads.
            ClientScript.RegisterStartupScript(Me.GetType(), "ShowErrMsg", "<script> $('#modDuplicateLeave').modal('show');</script>")
        End If

    End Function

    Private Sub btnTESTSignature_Click(sender As Object, e As EventArgs) Handles btnTESTSignature.Click
        Try
            Dim mStatus As String = Nothing
            ' An endorsements value of 1 selects the Endorsement folder; any other value selects
            ' Approval.
            mStatus = IIf(Session("endorsements") = 1, "Endorsement", "Approval")
            Dim tmpPicture As String = SystemDirectory
            ' The signature file is saved as SystemDirectory\folder\StaffBiocode.png.
            tmpPicture += "\" + mStatus + "\" & ViewState("StaffBiocode") & ".png"
            If SignaturePADConvertPNG(tmpPicture, True) Then
                lblReqSignFileUpload.Visible = False
            Else
                lblReqSignFileUpload.Visible = True
            End If

            ' The edit-leave modal is reopened so the user stays in it after the postback.
            ClientScript.RegisterStartupScript(Me.GetType(), "Show", "<script> $('#modEditLeave').modal('show');</script>")
        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub
    Protected Sub SendAlert(ByVal Title As String, ByVal Msg As String, Optional ByVal ICN As String = "warning")
        ' The fixed key "alert" means only the first call in a request is registered; later calls
        ' with the same key and type are ignored.
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "alert", "SendAlertJS('" & Title & "','" & Msg & "','" & ICN & "');", True)
    End Sub

End Class

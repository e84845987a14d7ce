' Lets approvers and endorsers decide on filed leave applications: Page_Load shows or hides
' controls from the session role flags, loads depot work days, binds the grid on the first
' request, and on every request rebuilds four stored-procedure commands on the shared dbConn.
' Clicking a grid row posts back a row selection, and the decision is edited in the modEditLeave
' dialog. btnEditUpdate_Click validates that dialog with CheckFields, then hands off to
' btnMsgOk_Click, which checks and stores the signature image. UpdateRecords then writes the
' decision inside one dbConn transaction, and on success the page emails and rebinds. A failed
' check jumps to Reload_Leave_Bal, which rebinds and reopens the dialog so the user can correct
' it.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.IO
Imports System.Text

Partial Class eLeaveApproval
    Inherits System.Web.UI.Page
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Every step runs on postbacks too, so a missing session key such as IsHR throws and
        ' leaves the rest of the page setup to CatchErrors.
        Try
            li_approve.Attributes.Add("class", "dropdown active")
            btnForChecking.Enabled = IIf(Session("IsHR").ToString = "1", True, False)
            btnForCheckingMobi.Visible = IIf(Session("IsHR").ToString = "1", True, False)

            ' The server and database names are copied before SQLServerConnect, which the later
            ' dbConn.Execute calls rely on.
            gServerName = Session("Server").ToString
            gDatabaseName = Session("Database").ToString

            lblEmpName.Text = Session("EmpName")

            Call SQLServerConnect()
            Call GetNotifications()
            Call LoadDropDowns()

            ' Each of these If lines is a single logical line joined with colons and
            ' continuations, so every colon-separated statement up to Else belongs to the Then
            ' branch; a statement added after the last continuation would land in the Else branch.
            If Session("IsHR").ToString() = "1" Then btnReports.Visible = True : btnReportsMobi.Visible = True : li_check.Visible = True : btnForCheckingMobi.Visible = True _
                 : li_Maintenance.Visible = True : btnForMaintenance.Visible = True _
             Else btnReports.Visible = False : btnReportsMobi.Visible = False : li_check.Visible = False : btnForCheckingMobi.Visible = False _
             : li_Maintenance.Visible = False : btnForMaintenance.Visible = False

            If Session("IsOfficer").ToString() = "1" Or Session("IsOfficer2").ToString() = "1" Then btnForApproval.Visible = True : btnForApprovalMobi.Visible = True _
            Else btnForApproval.Visible = False : btnForApprovalMobi.Visible = False

            If Session("IsOfficer").ToString() = "1" Then leaveapps.Visible = True : leaveappsdivider.Visible = True _
             : btnApproveLeave.Visible = True : btnApproveLeaveMobi.Visible = True _
             : btnApproveAmendment.Visible = True _
             Else leaveapps.Visible = False : leaveappsdivider.Visible = False _
             : btnApproveLeave.Visible = False : btnApproveLeaveMobi.Visible = False _
             : btnApproveAmendment.Visible = False

            If Session("IsOfficer2").ToString() = "1" Then leaveendorse.Visible = True : leaveendorsedivider.Visible = True _
             : btnApproveEndorsed.Visible = True : btnApproveEndorsedMobi.Visible = True _
             : btnApproveEndorsedAmend.Visible = True _
             Else leaveendorse.Visible = False : leaveendorsedivider.Visible = False _
             : btnApproveEndorsed.Visible = False : btnApproveEndorsedMobi.Visible = False _
             : btnApproveEndorsedAmend.Visible = False

            Dim strEXECQuery As String
            Dim mrecTmp As ADODB.Recordset
            Dim FlgActive As String
            ' Both keys are cleared on every load, postbacks included, so a value set in one
            ' request does not survive to the next.
            ViewState("TempRowID") = ""
            ViewState("SortExpr") = ""

            ' Each session value has single quotes doubled before it is put inside the quoted
            ' arguments; & "" turns a missing value into an empty string.
            strEXECQuery = "EXEC sp_Display_WorkDays '" & Replace(Session("DepotCode") & "", "'", "''") & "' , '" & Replace(Session("Biocode") & "", "'", "''") & "'"


            mrecTmp = dbConn.Execute(strEXECQuery)
            ' GetRows returns a two-dimensional array, and For Each visits every element. Every
            ' column of every returned row is added. GetRows fails on an empty result, so a depot
            ' without work days is skipped.
            If Not mrecTmp.EOF Then
                For Each FlgActive In mrecTmp.GetRows
                    WorkDays.Add(Trim(FlgActive))
                Next
            End If
            mrecTmp.Close()

            If Not IsPostBack Then
                panEmailMsg.Style.Add("display", "none")

                ' The grid is bound only on the first request; on postbacks, paging, the save path
                ' and Reload_Leave_Bal rebind it themselves.
                If dbConn.State = ADODB.ObjectStateEnum.adStateOpen Then LoadGrid()
            End If

            ' ASP.NET raises control events after Load, so these commands are ready when the click
            ' handlers and UpdateRecords set their parameters by name and execute them.
            mcommChangeStat = New ADODB.Command
            mcommUpdateDetailsChangeStat = New ADODB.Command
            mcommLeaveChange = New ADODB.Command
            mcommLogsInsert = New ADODB.Command

            With mcommChangeStat
                .ActiveConnection = dbConn
                .CommandText = "sp_LeaveH_ChangeStatus"
                .CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
                .Parameters.Append(.CreateParameter("@pSuperiorLevel", ADODB.DataTypeEnum.adChar, ADODB.ParameterDirectionEnum.adParamInput, 1))
                .Parameters.Append(.CreateParameter("@pProcessed", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput))
                .Parameters.Append(.CreateParameter("@pID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput))
                .Parameters.Append(.CreateParameter("@pisAuthorized", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput))
                ' UpdateRecords reads this 80-character output after execution, and any non-blank
                ' text makes it roll back the whole decision.
                .Parameters.Append(.CreateParameter("@pErrMsg", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamOutput, 80))
            End With

            With mcommUpdateDetailsChangeStat
                .ActiveConnection = dbConn
                .CommandText = "sp_LeaveD_ChangeStatus"
                .CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
                .Parameters.Append(.CreateParameter("@pAuthorize", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput))
                .Parameters.Append(.CreateParameter("@pApprove", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput))
                .Parameters.Append(.CreateParameter("@pRemarks", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 300))
                .Parameters.Append(.CreateParameter("@pHRowID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput))
                .Parameters.Append(.CreateParameter("@pSuperiorLevel", ADODB.DataTypeEnum.adChar, ADODB.ParameterDirectionEnum.adParamInput, 1))
                .Parameters.Append(.CreateParameter("@pErrMsg", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamOutput, 300))
            End With

            With mcommLeaveChange
                .ActiveConnection = dbConn
                .CommandText = "sp_LeaveD_LeaveChange"
                .CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
                .Parameters.Append(.CreateParameter("@pHRowID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput))
                .Parameters.Append(.CreateParameter("@pLeaveType", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 3))
            End With

            With mcommLogsInsert
                .ActiveConnection = dbConn
                .CommandText = "sp_eLeave_Logs_Insert"
                .CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
                .Parameters.Append(.CreateParameter("@pLogActivity", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50))
                .Parameters.Append(.CreateParameter("@pBioCode", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 5))
                .Parameters.Append(.CreateParameter("@pLogDesc", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 300))
                .Parameters.Append(.CreateParameter("@pErrMsg", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamOutput, 100))
            End With


        Catch ex As Exception
            Call CatchErrors()
        End Try
    End Sub

    ''' <summary>
    ''' Handles paging for grdApproval; the new index has no visible effect until LoadData rebinds
    ''' the grid.
    ''' </summary>
    Protected Sub grdLeave_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles grdApproval.PageIndexChanging
        Try
            grdApproval.PageIndex = e.NewPageIndex
            Call LoadData()
        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub
    Protected Sub grdApproval_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles grdApproval.RowDataBound
        Dim mobjGridRow As GridViewRow

        mobjGridRow = e.Row
        With mobjGridRow
            If .RowType = DataControlRowType.DataRow Then
                ' The script posts back the argument Select$ plus the row index, which the
                ' GridView treats as a row-select command, so a click anywhere on the row selects
                ' it.
                .Attributes("onclick") = Page.ClientScript.GetPostBackClientHyperlink(grdApproval, "Select$" & e.Row.RowIndex)
                .Attributes("style") = "cursor:pointer"
                .ToolTip = "Click to show other details."
            End If

            ' The same cells are hidden on both header and data rows so the header columns stay
            ' aligned with the data; footer and pager rows are left unchanged.
            If (.RowType = DataControlRowType.DataRow) Or (.RowType = DataControlRowType.Header) Then
                With .Cells(gLblEmpFull)
                    .CssClass = "tcell-center"
                    .Font.Size() = 9
                End With

                With .Cells(gLblDateFiled)
                    .CssClass = "tcell-center"
                    .Font.Size() = 9
                End With

                With .Cells(gLblDays)
                    .CssClass = "tcell-center"
                    .Font.Size() = 9
                End With

                With .Cells(gLblLeaveType)
                    .CssClass = "tcell-center"
                    .Font.Size() = 9
                End With

                With .Cells(gLblStatus)
                    .CssClass = "tcell-center"
                    .Font.Size() = 9
                End With

                .Cells(gEmpFull).Visible = False
                .Cells(gDateFiled).Visible = False
                .Cells(gCode).Visible = False
                .Cells(gFrom).Visible = False
                .Cells(gTo).Visible = False
                .Cells(gDays).Visible = False
                .Cells(gLeaveType).Visible = False
                .Cells(gReason).Visible = False
                .Cells(gStatus).Visible = False
                .Cells(gAu).Visible = False
                .Cells(gDn).Visible = False
                .Cells(gID).Visible = False
                .Cells(gEmpCode).Visible = False
                .Cells(gApproved).Visible = False
                .Cells(gDisapproved).Visible = False
                .Cells(gCancelled).Visible = False
                .Cells(gAttachment).Visible = False
                .Cells(gOfficer).Visible = False
                .Cells(gOfficer2).Visible = False
                .Cells(gBiocode).Visible = False
                ' Any exception from hiding the gEndorsed cell is swallowed, for example when the
                ' row has no cell at that index; the other cells have already been hidden by then.
                Try
                    .Cells(gEndorsed).Visible = False
                Catch

                End Try
            End If
        End With

        mobjGridRow = Nothing

    End Sub
    ''' <summary>
    ''' Runs sp_GetEmployeeInfo with the code's quotes doubled and returns EmpName from the first
    ''' row, or an empty string when there are no rows; the recordset is closed on both paths.
    ''' </summary>
    Protected Function GetSecondaryOfficerIfAny(ByVal Officer2 As String) As String
        Dim mrecOfficer As New ADODB.Recordset
        Dim strRec As String = Nothing
        Dim mstrSQLQuery As String
        mstrSQLQuery = "EXEC [sp_GetEmployeeInfo] '" & Replace(Officer2, "'", "''") & "'"
        mrecOfficer = dbConn.Execute(mstrSQLQuery)

        If mrecOfficer.EOF = True Then
            mrecOfficer.Close()
            GetSecondaryOfficerIfAny = ""
        Else
            strRec = mrecOfficer.Fields("EmpName").Value
            mrecOfficer.Close()
            GetSecondaryOfficerIfAny = strRec
        End If

    End Function
    ''' <summary>
    ''' Does the same lookup as GetSecondaryOfficerIfAny for the primary officer code: EmpName of
    ''' the first row, or an empty string when nothing is found.
    ''' </summary>
    Protected Function GetPrimaryOfficer(ByVal Officer As String) As String
        Dim mrecOfficer As New ADODB.Recordset
        Dim strRec As String = Nothing
        Dim mstrSQLQuery As String
        mstrSQLQuery = "EXEC [sp_GetEmployeeInfo] '" & Replace(Officer, "'", "''") & "'"
        mrecOfficer = dbConn.Execute(mstrSQLQuery)

        If mrecOfficer.EOF = True Then
            mrecOfficer.Close()
            GetPrimaryOfficer = ""
        Else
            strRec = mrecOfficer.Fields("EmpName").Value
            mrecOfficer.Close()
            GetPrimaryOfficer = strRec
        End If

    End Function
    Protected Sub btnEditUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEditUpdate.Click
        Try

            ' When the check fails, CheckFields has already set the error label and registered the
            ' script that reopens the dialog; only the grid still has to be rebound.
            If CheckFields() = False Then LoadGrid() : Exit Sub

            ' With ShiftMode set to False, the shared save path below runs the status-change
            ' branch of UpdateRecords rather than committing an empty transaction.
            ViewState("ShiftMode") = False

            btnMsgOk_Click(sender, e)


        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub
    Protected Sub btnMsgOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMsgOk.Click
        Try

            Dim byteImage() As Byte = Nothing
            Dim FileNameExt As String = Nothing
            Dim SizeImage As Double
            Dim SignatureDirectoryName As String = Nothing

            ' The signature checks and file save run only when DateTransfer is not set; otherwise
            ' control goes straight to UpdateRecords.
            If Not Session("DateTransfer") Then

                ' Converts the uploaded file's byte count into units of dOneMB, rounded to two
                ' decimals, for the size check below.
                SizeImage = Math.Round(SignatureUploader.PostedFile.ContentLength / dOneMB, 2)

                ' The pad data is decoded even when a file was uploaded; text that is not valid
                ' Base64 throws here, and the Catch sends the user back to the dialog.
                byteImage = Convert.FromBase64String(byteImgSignature.Value)
                FileNameExt = System.IO.Path.GetExtension(SignatureUploader.FileName)

                SignatureDirectoryName = IIf(Session("endorsements") = 1, "Endorsement", "Approval")
                ' The extension and size checks apply only to an uploaded file; each failure shows
                ' its own label and jumps to Reload_Leave_Bal without saving anything.
                If FileNameExt.ToLower <> ".png" And SignatureUploader.HasFile Then lblInvalidSignExtension.Visible = True : lblLimitSignFileUpload.Visible = False : GoTo Reload_Leave_Bal
                lblInvalidSignExtension.Visible = False
                lblLimitSignFileUpload.Visible = False

                If dTwoMB < SizeImage And SignatureUploader.HasFile Then lblInvalidSignExtension.Visible = False : lblLimitSignFileUpload.Visible = True : GoTo Reload_Leave_Bal
                lblInvalidSignExtension.Visible = False
                lblLimitSignFileUpload.Visible = False


                Dim SignatureCheckPath As String = SystemDirectory
                SignatureCheckPath = SignatureCheckPath & "\" & SignatureDirectoryName & "\" & ViewState("StaffBiocode") & ".png"
                ' With validating set to True the pad image is written under the staff code and
                ' then deleted, so only the check remains. The call returns True at once when a
                ' file was uploaded, so the empty-pad label can appear only for pad signatures.
                If SignaturePADConvertPNG(SignatureCheckPath, True) = False Then lblReqSignFileUpload.Visible = True : GoTo Reload_Leave_Bal
                lblReqSignFileUpload.Visible = False


                ' The stored signature is named after the header row ID, not the staff code, and
                ' the resulting path is written back into SystemDirectory itself.
                SystemDirectory = SystemDirectory & "\" & SignatureDirectoryName & "\" & ViewState("pRowID") & ".png"

                ' Without an upload, the decoded pad bytes are written to the path and replace any
                ' existing file; otherwise the uploaded PNG is saved to that same path.
                If Not SignatureUploader.HasFile Then

                    Using fstream As FileStream = New FileStream(SystemDirectory, FileMode.Create)
                        Using bw As BinaryWriter = New BinaryWriter(fstream)
                            bw.Write(byteImage)
                            bw.Close()
                        End Using
                    End Using
                Else
                    Dim strFileName As String = ""
                    Dim strFilePath As String = ""
                    Dim strFolder As String = ""

                    strFileName = ""
                    strFolder = ""
                    strFilePath = ""


                    If FileNameExt.ToLower = ".png" Then
                        strFileName = SignatureUploader.FileName
                        SignatureUploader.SaveAs(SystemDirectory)

                    End If

                End If
            End If

            ' Processed is passed as True on this path. Notification emails go out only when
            ' UpdateRecords returns True, meaning its transaction was committed.
            If UpdateRecords(True, ViewState("ShiftMode")) = True Then
                Call SendPanelToEmail(False)
                Call SendEmail()

            End If

            Call LoadGrid()
            Call GetNotifications()

            panEmailMsg.Style.Add("display", "none")
            panAddNew.Attributes.Add("class", "")
            ' Exit Sub keeps the success path out of Reload_Leave_Bal, which would reopen the
            ' dialog.
            Exit Sub

        Catch ex As Exception
            CatchErrors()
            GoTo Reload_Leave_Bal
        End Try


' Reached from the validation failures and from the Catch; it rebinds the grid and notifications
' and registers a startup script that reopens modEditLeave.
Reload_Leave_Bal:
        Call LoadGrid()
        Call GetNotifications()
        ClientScript.RegisterStartupScript(Me.GetType, "Show", "<script> $('#modEditLeave').modal('show');</script>")


    End Sub
    ''' <summary>
    ''' Returns True unless a pad signature is found empty or writing it fails; with
    ''' SignatureValidating set, the written file is deleted after the check, so nothing is kept.
    ''' </summary>
    Private Function SignaturePADConvertPNG(SignatureDirectory As String, Optional SignatureValidating As Boolean = False) As Boolean
        Try

            SignaturePADConvertPNG = True
            ' When a file was uploaded, nothing is written and the default True stands, leaving
            ' validation of the upload to the caller.
            If SignatureUploader.HasFile = False Then

                Dim byteImage() As Byte = Nothing
                Dim fAgreementPNG As FileInfo
                Dim utf8 As UTF8Encoding = New System.Text.UTF8Encoding(True) 'signature byte 
                byteImage = Convert.FromBase64String(byteImgSignature.Value)
                Using fs As FileStream = New FileStream(SignatureDirectory, FileMode.Create)
                    Using bw As BinaryWriter = New BinaryWriter(fs)
                        bw.Write(byteImage)
                        bw.Close()
                        If File.Exists(SignatureDirectory) = True Then fAgreementPNG = New FileInfo(SignatureDirectory)
                        ' The size test runs on the decoded byte array, not on the file on disk,
                        ' so a pad signature of that length or shorter is treated as empty.
                        If byteImage.Length <= 2483 Then SignaturePADConvertPNG = False ' it return 2483 byte even empty byImage content
                    End Using
                End Using

                If SignatureValidating = True AndAlso File.Exists(SignatureDirectory) = True Then File.Delete(SignatureDirectory) ''delete file if just validating

            End If

        Catch ex As Exception
            ' Any exception, including a Base64 decode failure, is reported as an invalid
            ' signature and also goes through CatchErrors.
            SignaturePADConvertPNG = False
            CatchErrors()
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when every check passes. Each failure shows its own label, refreshes
    ''' UpdatePanel1 and re-registers the reopen-dialog script before returning False.
    ''' </summary>
    Private Function CheckFields() As Boolean

        Try
            CheckFields = True
            Dim gLeaveType As String = ""
            Dim gNumChars As Integer = 120
            Dim gNumLinesVIsible As Integer = 60
            Dim Remarks As String = ""

            Dim controlname As New HtmlGenericControl

            ' An endorsements value of 1 checks the supervisor remarks and its label; any other
            ' value uses the manager remarks.
            If Session("endorsements") = 1 Then Remarks = txtFiledSupervisor.Text : controlname = lblSupRemarks Else Remarks = txtFiledManager.Text : controlname = lblMgrRemarks

            ' When both the leave type and the authorize dropdowns are hidden, the check fails
            ' without any message.
            If drpFiledLeaveType.Visible = False And drpfiledAuthorize.Visible = False Then CheckFields = False : Exit Function

            ' Fails when the Approved dropdown's selected text is empty, which means no decision
            ' has been picked.
            If Not (drpFiledApproved.SelectedItem.Text <> String.Empty) Then lblerrApprove.Visible = True : UpdatePanel1.Update() : ClientScript.RegisterStartupScript(Me.GetType, "Show", "<script> $('#modEditLeave').modal('show');</script>") : CheckFields = False : Exit Function
            lblerrApprove.Visible = False
            UpdatePanel1.Update()

            If Not (drpfiledAuthorize.SelectedItem.Text <> String.Empty) Then spanAuthCheck.Visible = True : UpdatePanel1.Update() : ClientScript.RegisterStartupScript(Me.GetType(), "Show", "<script> $('#modEditLeave').modal('show');</script>") : CheckFields = False : Exit Function
            spanAuthCheck.Visible = False
            UpdatePanel1.Update()

            ' The leave type is read from the dropdown when it is shown, otherwise from the
            ' read-only text box, so the ML rule below works in both layouts.
            If drpFiledLeaveType.Visible = True Then
                gLeaveType = drpFiledLeaveType.SelectedItem.Text
            Else
                gLeaveType = Trim(txtFiledLeaveType.Text) & ""
            End If

            ' Index 0 of drpFiledApproved is what UpdateRecords treats as not approved, so a leave
            ' of type ML cannot be turned down here.
            If (drpFiledApproved.SelectedIndex = 0) And (gLeaveType = "ML") Then lblerrApprove.Visible = True : UpdatePanel1.Update() : ClientScript.RegisterStartupScript(Me.GetType(), "Show", "<script> $('#modEditLeave').modal('show');</script>") : CheckFields = False : Exit Function
            lblerrApprove.Visible = False
            UpdatePanel1.Update()

            ' Remarks are required only when declining: index 0 with an empty remarks box shows
            ' the label, while any other index passes even with no remarks.
            If Not (Remarks <> String.Empty) And (drpFiledApproved.SelectedIndex = 0) Then controlname.Visible = True : UpdatePanel1.Update() : ClientScript.RegisterStartupScript(Me.GetType(), "Show", "<script> $('#modEditLeave').modal('show');</script>") : CheckFields = False : Exit Function
            controlname.Visible = False
            UpdatePanel1.Update()

        Catch
            ' Exceptions are swallowed and reported as a failed check, for example when a dropdown
            ' has no selected item.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Every command runs on dbConn inside one transaction started here, so a failing step or
    ''' header error undoes the status change, leave-type change and detail update together. With
    ''' ShiftMode True, no command runs and an empty transaction is committed, returning True.
    ''' </summary>
    Private Function UpdateRecords(ByVal Processed As Boolean, Optional ByVal ShiftMode As Boolean = False) As Boolean
        Try
            Dim AuthBool As Boolean
            Dim strError As String
            Dim drpA As DropDownList
            Dim LeaveTypeCode As DropDownList
            Dim blnApproved As Boolean
            Dim NewRemarksTextBox As TextBox

            dbConn.BeginTrans()
            strError = ""


            drpA = drpfiledAuthorize


            ' Only the exact value Yes counts as authorized; any other value, including an empty
            ' one, passes False.
            AuthBool = drpA.SelectedValue = "Yes"


            UpdateRecords = True


            If ShiftMode = False Then


                With mcommChangeStat
                    .Parameters("@pSuperiorLevel").Value = ViewState("SuperiorLevel")
                    .Parameters("@pProcessed").Value = Processed
                    .Parameters("@pID").Value = CInt(ViewState("pRowID").ToString())
                    .Parameters("@pisAuthorized").Value = AuthBool
                    .Execute()
                    ' The header error is read here but checked only after the remaining steps
                    ' have run, and the rollback below undoes them as well.
                    strError = .Parameters("@pErrMsg").Value & ""
                End With



                ' Any index other than 0 counts as approved; for example, index 1 sends True to
                ' the detail update.
                blnApproved = drpFiledApproved.SelectedIndex <> 0
                LeaveTypeCode = drpFiledLeaveType

                ' The leave type is rewritten only when the dropdown is shown and its text is not
                ' EL.
                If LeaveTypeCode.Visible And Not LeaveTypeCode.SelectedItem.Text = "EL" Then

                    With mcommLeaveChange
                        .Parameters("@pHRowID").Value = CInt(ViewState("pRowID").ToString())
                        .Parameters("@pLeaveType").Value = Trim(LeaveTypeCode.SelectedItem.Text) & ""
                        .Execute()
                    End With

                    Call eLeaveLogs("Leave Changed", Session("Biocode"), "Header ID : " & CInt(ViewState("pRowID").ToString()))

                End If

                ' An endorsements value of 0 takes the manager remarks and any other value takes
                ' the supervisor remarks; CheckFields instead splits on the value 1.
                If Session("endorsements") = 0 Then NewRemarksTextBox = txtFiledManager Else NewRemarksTextBox = txtFiledSupervisor

                ' LeaveDetailsChangeStatus has already rolled back when it returns False.
                If Not LeaveDetailsChangeStatus(AuthBool, blnApproved, NewRemarksTextBox.Text, CInt(ViewState("pRowID").ToString())) Then UpdateRecords = False : Exit Function
                'LogActivity
                Call eLeaveLogs("Approval of IO", Session("Biocode"), Trim(txtFiledLeaveType.Text) & "" & " application of " & ViewState("StaffBiocode") & _
                                " was " & IIf(Session("endorsements") = 1, IIf(Session("WithSupervisor"), "Endorsed", "Approved"), "Approved") _
                                & " by " & Session("Biocode") & ". HRowID: " & ViewState("pRowID").ToString())

            End If


            ' Only the header's error output is checked here. A blank message commits every step,
            ' while any text rolls back, shows it as a warning and returns False.
            If Trim(strError & "") <> "" Then
                dbConn.RollbackTrans()
                SendAlert("Error", strError, "warning")
                UpdateRecords = False
            Else
                dbConn.CommitTrans()
            End If

            Exit Function

        Catch ex As Exception
            UpdateRecords = False
            dbConn.RollbackTrans()
            CatchErrors()
        End Try

    End Function
End Class

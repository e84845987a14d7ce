' Fills the leave approver's notification badges and the approval grid. GetNotifications reads the
' session role flags and Biocode, then counts pending items through the shared ADO connection
' dbConn. It writes each count to a desktop label and a mobile label, and adds them into main
' badges and the button text. LoadDropDowns fills the employee and status lists on the first
' request. GetFilters turns those selections into a condition, and LoadGrid combines it with the
' session's amend and endorsements flags and the ViewState sort to query a table function and bind
' grdApproval. eLeaveLogs runs mcommLogsInsert and rolls back dbConn's transaction when it reports
' an error.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Configuration
Imports System.Drawing.Color
Imports System.Web.Mail
Imports Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Partial Class eLeaveApproval
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each role section either sets its counts or, when the role is off, resets them to 0 and
    ''' hides them, so the totals at the end always add defined label text. When a role is on, its
    ''' _Amend label is not set here; it keeps whatever text it already holds and is added into the
    ''' totals as is.
    ''' </summary>
    Sub GetNotifications()

        Dim rsOfficerCount As New ADODB.Recordset
        Dim mcommand As String = ""

        If CBool(Session("isHR")) = True Then

            mcommand = "EXEC sp_CounterHRChecking"
            rsOfficerCount = dbConn.Execute(mcommand)

            ' No row means no count, so both badges are hidden and set to 0 and the Val sums below
            ' read them as none.
            If rsOfficerCount.EOF Then
                divHRNotif.Visible = False
                lblHRNotif.Text = 0

                divHRNotifMobi.Visible = False
                lblHRNotifMobi.Text = 0

            Else
                lblHRNotif.Text = rsOfficerCount("HRCount").Value

                ' The label shows the raw count while the div shows only for a positive one:
                ' HRCount 3 gives "3" with the div visible, and 0 gives "0" with the div hidden.
                divHRNotif.Visible = (Val(rsOfficerCount("HRCount").Value)) > 0

                lblHRNotifMobi.Text = rsOfficerCount("HRCount").Value
                divHRNotifMobi.Visible = (Val(rsOfficerCount("HRCount").Value)) > 0
            End If 'end EOF record
            rsOfficerCount.Close()

            ' The main HR badge adds the pending checks to the amendment label; for example 3 and
            ' 2 show 5 on both main labels, while 0 and 0 hide them and reset them to 0.
            If (Val(lblHRNotif.Text) + Val(lblHRNotif_Amend.Text)) > 0 Then
                lblHRMainNotif.Text = (Val(lblHRNotif.Text) + Val(lblHRNotif_Amend.Text))
                lblHRMainNotif.Visible = True

                lblHRMainNotifMobi.Text = (Val(lblHRNotif.Text) + Val(lblHRNotif_Amend.Text))
                lblHRMainNotifMobi.Visible = True
            Else
                lblHRMainNotif.Text = 0
                lblHRMainNotif.Visible = False

                lblHRMainNotifMobi.Text = 0
                lblHRMainNotifMobi.Visible = False
            End If

        Else


            ' For a non-HR user every HR label, the amendment one included, is forced to 0 so the
            ' totals cannot pick up stale values.
            divHRNotif.Visible = False
            lblHRNotif.Text = 0

            divHRNotifMobi.Visible = False
            lblHRNotifMobi.Text = 0

            divHRNotif_Amend.Visible = False
            lblHRNotif_Amend.Text = 0

            lblHRMainNotif.Text = 0
            lblHRMainNotif.Visible = False

            lblHRMainNotifMobi.Text = 0
            lblHRMainNotifMobi.Visible = False

        End If 'end Session(isHR)


        If Session("isOfficer") = "1" Then
            ' Appending "" turns a missing Biocode into an empty string before single quotes are
            ' doubled, which keeps the value inside the string literal. COUNT(*) without GROUP BY
            ' returns exactly one row, so the EOF branch only guards.
            rsOfficerCount = dbConn.Execute("SELECT COUNT(*) as Officer1Count FROM [fn_Leave_ForApproval]('" & Replace(Session("Biocode") & "", "'", "''") & "')")

            If rsOfficerCount.EOF Then
                lblOfficer1Notif.Text = 0
                divOfficer1Notif.Visible = False

                lblOfficer1NotifMobi.Text = 0
                divOfficer1NotifMobi.Visible = False
            Else

                lblOfficer1Notif.Text = rsOfficerCount("Officer1Count").Value

                divOfficer1Notif.Visible = (Val(rsOfficerCount("Officer1Count").Value)) > 0

                lblOfficer1NotifMobi.Text = rsOfficerCount("Officer1Count").Value
                divOfficer1NotifMobi.Visible = (Val(rsOfficerCount("Officer1Count").Value)) > 0

            End If 'end EOF record :##
            rsOfficerCount.Close()


        Else

            lblOfficer1Notif.Text = 0
            divOfficer1Notif.Visible = False

            lblOfficer1NotifMobi.Text = 0
            divOfficer1NotifMobi.Visible = False

            lblOfficer1Notif_Amend.Text = 0
            divOfficer1Notif_Amend.Visible = False

        End If 'end Session(isOfficer) ##

        If Session("isOfficer2") = "1" Then
            ' Unlike the approval count, this one keeps only endorsement rows whose Status is
            ' 'Pending' and whose Cancelled flag is 0.
            rsOfficerCount = dbConn.Execute("SELECT COUNT(*) as Officer2Count FROM [fn_Leave_ForEndorsements]('" & Replace(Session("Biocode") & "", "'", "''") & "') WHERE Status = 'Pending' and Cancelled = 0")

            If rsOfficerCount.EOF Then
                lblOfficer2Notif.Text = 0
                divOfficer2Notif.Visible = False

                lblOfficer2NotifMobi.Text = 0
                divOfficer2NotifMobi.Visible = False
            Else

                lblOfficer2Notif.Text = rsOfficerCount("Officer2Count").Value

                divOfficer2Notif.Visible = (Val(rsOfficerCount("Officer2Count").Value)) > 0

                lblOfficer2NotifMobi.Text = rsOfficerCount("Officer2Count").Value
                divOfficer2NotifMobi.Visible = (Val(rsOfficerCount("Officer2Count").Value)) > 0

            End If 'end EOF record :##
            rsOfficerCount.Close()

        Else

            lblOfficer2Notif.Text = 0
            divOfficer2Notif.Visible = False

            lblOfficer2NotifMobi.Text = 0
            divOfficer2NotifMobi.Visible = False

            lblOfficer2Notif_Amend.Text = 0
            divOfficer2Notif_Amend.Visible = False

        End If 'end Session(isOfficer2) ##

        btnForApproval.ToolTip = "Request for Leave Application"

        ' The officer total adds four labels; for example approvals 4, approval amendments 0,
        ' endorsements 1 and endorsement amendments 0 give 5. That 5 goes to both main labels and
        ' into the button text.
        If (Val(lblOfficer1Notif.Text) + Val(lblOfficer1Notif_Amend.Text)) + (Val(lblOfficer2Notif.Text) + Val(lblOfficer2Notif_Amend.Text)) > 0 Then

            lblOfficerMainNotif.Text = (Val(lblOfficer1Notif.Text) + Val(lblOfficer1Notif_Amend.Text) + Val(lblOfficer2Notif.Text) + Val(lblOfficer2Notif_Amend.Text))
            lblOfficerMainNotif.Visible = True

            ' The count is embedded as styled span markup inside the button text rather than shown
            ' in a separate control.
            btnForApproval.Text = "RFL Application <span class='label label-default' style='border-radius: 3px; background: #26B9B9;'> " & (lblOfficerMainNotif.Text) & "</span>"

            lblOfficerMainNotifMobi.Text = (Val(lblOfficer1Notif.Text) + Val(lblOfficer1Notif_Amend.Text) + Val(lblOfficer2Notif.Text) + Val(lblOfficer2Notif_Amend.Text))
            lblOfficerMainNotifMobi.Visible = True

        Else

            ' With no pending items the button falls back to its plain caption and both main
            ' officer labels are hidden.
            btnForApproval.Text = "RFL Application "

            lblOfficerMainNotif.Text = 0
            lblOfficerMainNotif.Visible = False

            lblOfficerMainNotifMobi.Text = 0
            lblOfficerMainNotifMobi.Visible = False

        End If

    End Sub

    ''' <summary>
    ''' The grid is rebuilt only while dbConn is open; otherwise it keeps what it last bound. Any
    ''' exception goes to CatchErrors.
    ''' </summary>
    Private Sub LoadData()
        Try
            If dbConn.State = ADODB.ObjectStateEnum.adStateOpen Then
                LoadGrid() '28Oct2020 catch error @ e.row.datarecorditem 
            End If
        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub


    ''' <summary>
    ''' The lists load only on the first request; on postbacks they keep their items and selections
    ''' from view state, which GetFilters then reads. The connection string uses gServerName and
    ''' gDatabaseName, with the session's eLeave value as the password.
    ''' </summary>
    Private Sub LoadDropDowns()
        Try
            If Page.IsPostBack = False Then

                Dim mconstr As New SqlConnection("Data Source=" & gServerName & ";Integrated Security=" & "False" & ";User ID=" & gDatabaseName & ";pwd=" & Session("eLeave") & ";database=" & gDatabaseName & "")
                Dim mcomguserlogs As New SqlCommand
                Dim mrecord As SqlDataReader
                Dim mcomm As String

                ' One connection serves both readers, so the first reader is closed before the
                ' second ExecuteReader; a SqlConnection allows only one open reader at a time by
                ' default.
                mconstr.Open()

                mcomm = "EXEC sp_List_Employees '" & Replace(Session("Biocode").ToString, "'", "''") & "'"
                With mcomguserlogs
                    .CommandText = mcomm
                    .CommandType = CommandType.Text

                    .Connection = mconstr
                End With
                mrecord = mcomguserlogs.ExecuteReader

                ' With no rows the list is not bound. Setting SelectedValue to "ALL" needs a row
                ' whose value is ALL; otherwise it throws, CatchErrors runs, and the status list
                ' is not loaded.
                If mrecord.HasRows = True Then

                    cmbEmployees.DataSource = mrecord
                    cmbEmployees.DataValueField = "EmpCode"
                    cmbEmployees.DataTextField = "Employee"
                    cmbEmployees.DataBind()
                    cmbEmployees.SelectedValue = "ALL"

                End If

                mrecord.Close()

                ' The status list's values are RowID, so the @pStatus that GetFilters compares
                ' with [Leave Status] carries a RowID, not the status text.
                mcomm = "EXEC sp_StatusLoadDropDown '" & Replace(Session("Biocode").ToString, "'", "''") & "'"

                With mcomguserlogs
                    .CommandText = mcomm
                    .CommandType = CommandType.Text

                    .Connection = mconstr
                End With
                mrecord = mcomguserlogs.ExecuteReader

                If mrecord.HasRows = True Then

                    cmbStatus.DataSource = mrecord
                    cmbStatus.DataValueField = "RowID"
                    cmbStatus.DataTextField = "Status"
                    cmbStatus.DataBind()
                    cmbStatus.SelectedValue = "ALL"

                End If


                mrecord.Close()
                mconstr.Close()

            End If

        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub

    ''' <summary>
    ''' The list's condition for the chosen employee and status (ALL adds none), naming the
    ''' parameters @pEmpCode and @pStatus that LoadGrid gives the command.
    ''' </summary>
    Private Function GetFilters() As String
        ' Examples: employee E01 with status ALL gives "[EmpCode] = @pEmpCode"; both chosen gives
        ' "[EmpCode] = @pEmpCode AND [Leave Status] = @pStatus"; both ALL gives "". On an
        ' exception the function returns Nothing, which LoadGrid's <> "" tests treat as no filter.
        Try
            Dim wfilter As String = ""

            If cmbEmployees.SelectedValue <> "ALL" Then
                wfilter = "[EmpCode] = @pEmpCode"
            End If
            If cmbStatus.SelectedValue <> "ALL" Then
                If wfilter <> "" Then wfilter = wfilter & " AND "
                wfilter = wfilter & "[Leave Status] = @pStatus"
            End If

            Return wfilter

        Catch ex As Exception
            CatchErrors()
        End Try
    End Function
    Public Sub eLeaveLogs(ByVal LogActivity As String, ByVal BioCode As String, ByVal LogDesc As String)
        Try
            Dim strError As String = "" '20oct2020

            With mcommLogsInsert
                .Parameters("@pLogActivity").Value = LogActivity
                .Parameters("@pBioCode").Value = BioCode
                .Parameters("@pLogDesc").Value = LogDesc
                .Execute()

                ' Appending "" turns a null output value into an empty string so the Trim test
                ' below cannot fail on it.
                strError = .Parameters("@pErrMsg").Value & ""

                If Trim(strError & "") <> "" Then '20oct2020
                    dbConn.RollbackTrans() '20oct2020
                End If
            End With


        Catch ex As Exception
            dbConn.RollbackTrans() '20oct2020
        End Try
    End Sub
    ''' <summary>
    ''' The grid text is run through SqlClient so that the filter parameters can be passed in.
    ''' </summary>
    Private Sub LoadGrid()
        Try

            Dim mCriteria As String
            Dim cmd As New SqlClient.SqlCommand
            Dim da As New SqlClient.SqlDataAdapter
            Dim dt As New DataSet
            Dim mcomm As String
            Dim wfilter As String
            Dim mSortExp As String

            Dim wDirection As String
            Dim mrecord As New ADODB.Recordset
            Dim StoredProcName As String = ""

            Dim constr As New SqlConnection("Data Source=" & gServerName & ";Integrated Security=" & "False" & ";User ID=" & gDatabaseName & ";pwd=" & Session("eLeave") & ";database=" & gDatabaseName & "")

            ' Only the first letter of the sort direction matters below. ViewState("SortExpr")
            ' must already be set, even to "", or ToString throws and CatchErrors runs without
            ' binding the grid.
            wDirection = GridViewSortDirection.ToString
            mSortExp = ViewState("SortExpr").ToString

            wfilter = GetFilters()

            StoredProcName = Nothing

            ' The source comes from two flags: amend 0 with endorsements 0 uses
            ' fn_Leave_ForApproval, and amend 0 otherwise uses fn_Leave_ForEndorsements. A nonzero
            ' amend with endorsements 0 uses fn_Amendment_ForApproval, and otherwise
            ' fn_Amendment_ForEndorsements.
            If Session("amend") = 0 Then 'leave request 

                If Session("endorsements") = 0 Then
                    StoredProcName = "fn_Leave_ForApproval"

                Else
                    StoredProcName = "fn_Leave_ForEndorsements"

                End If

            ElseIf Session("endorsements") = 0 Then 'amended leave request
                StoredProcName = "fn_Amendment_ForApproval"
            Else
                StoredProcName = "fn_Amendment_ForEndorsements"
            End If

            ' Each branch builds filtered or unfiltered text, sorted by the stored expression or a
            ' default. The defaults differ: leave requests use A.RowID descending, filtered
            ' amendments RowID descending, and unfiltered amendments A.RowID ascending.
            If Session("amend") = 0 Then
                If wfilter <> "" Then

                    If mSortExp = "" Then
                        mcomm = "Select * from " & StoredProcName & "('" & Replace(Session("Biocode").ToString, "'", "''") & "') A" & " WHERE " & wfilter & " Order By A.RowID Desc"

                    Else
                        ' A direction starting with D or d gives DESC; anything else, an empty
                        ' string included, gives ASC. The sort expression goes into ORDER BY as
                        ' is.
                        If UCase(Strings.Left(wDirection, 1)) = "D" Then
                            mCriteria = " DESC"
                        Else
                            mCriteria = " ASC"
                        End If

                        mcomm = "Select * from " & StoredProcName & "('" & Replace(Session("Biocode").ToString, "'", "''") & "') A" & " WHERE " & wfilter & " Order By " & mSortExp & mCriteria
                    End If

                Else
                    If mSortExp = "" Then
                        mcomm = "Select * from " & StoredProcName & "('" & Replace(Session("Biocode").ToString, "'", "''") & "') A" & " Order By A.RowID Desc"
                    Else
                        If UCase(Left(wDirection, 1)) = "D" Then
                            mCriteria = " DESC"
                        Else
                            mCriteria = " ASC"
                        End If

                        mcomm = "Select * from " & StoredProcName & "('" & Replace(Session("Biocode").ToString, "'", "''") & "') A" & " Order By " & mSortExp & mCriteria
                    End If
                End If
            Else 'amended leave request 
                If wfilter <> "" Then

                    If mSortExp = "" Then
                        mcomm = "Select * from " & StoredProcName & "('" & Replace(Session("Biocode").ToString, "'", "''") & "') A" & " WHERE " & wfilter & " Order By RowID Desc"

                    Else
                        If UCase(Strings.Left(wDirection, 1)) = "D" Then
                            mCriteria = " DESC"
                        Else
                            mCriteria = " ASC"
                        End If


                        mcomm = "Select * from " & StoredProcName & "('" & Replace(Session("Biocode").ToString, "'", "''") & "') A" & " WHERE " & wfilter & " Order By " & mSortExp & mCriteria
                    End If

                Else

                    If mSortExp = "" Then
                        mcomm = "Select * from " & StoredProcName & "('" & Replace(Session("Biocode").ToString, "'", "''") & "') A" & " Order By A.RowID"
                    Else
                        If UCase(Left(wDirection, 1)) = "D" Then
                            mCriteria = " DESC"
                        Else
                            mCriteria = " ASC"
                        End If


                        mcomm = "Select * from " & StoredProcName & "('" & Replace(Session("Biocode").ToString, "'", "''") & "') A" & " Order By " & mSortExp & mCriteria
                    End If
                End If

            End If

            ' ADO's Execute takes no parameters, so it runs the text only while no filter is set.
            If wfilter = "" Then mrecord = dbConn.Execute(mcomm)

            ' Both parameters are added on every run, but the text refers only to those that
            ' wfilter names; with no filter neither is used.
            With cmd
                .CommandText = mcomm
                .CommandType = CommandType.Text
                .Parameters.AddWithValue("@pEmpCode", cmbEmployees.SelectedValue)
                .Parameters.AddWithValue("@pStatus", cmbStatus.SelectedValue)

                .Connection = constr

            End With

            With da
                .SelectCommand = cmd
                ' Fill opens constr when it is closed and closes it again afterwards, so the Close
                ' below finds it already closed.
                .Fill(dt)
            End With

            ' The DataSet holds one table from Fill, and the grid binds to it.
            grdApproval.DataSource = dt
            grdApproval.DataBind()
            constr.Close()


        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub

End Class

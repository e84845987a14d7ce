Imports System.Data
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web.Mail.SmtpMail
Imports System.Web.Mail.MailMessage
Imports System.Threading
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic.Conversion
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.Interaction


Partial Public Class eLeaveOpenCancellation
    Inherits System.Web.UI.Page

#Region "Global Variables"

    ''' <summary>
    ''' Queues a client-side call to SendAlertJS, with each argument JavaScript-encoded so quotes or
    ''' line breaks in an error text cannot break the script. Every call registers under the same
    ''' key "alert", and ScriptManager ignores a second registration with the same type and key.
    ''' Only the first alert raised during a request is therefore shown.
    ''' </summary>
    Protected Sub SendAlert(ByVal Title As String, ByVal Msg As String, Optional ByVal ICN As String = "warning")
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "alert", "SendAlertJS('" + HttpUtility.JavaScriptStringEncode(Title) + "','" + HttpUtility.JavaScriptStringEncode(Msg) + "','" + HttpUtility.JavaScriptStringEncode(ICN) + "');", True)
    End Sub

    ''' <summary>
    ''' This single ADODB connection is opened by SQLServerConnect on every Page_Load.
    ''' GetNotifications, CheckEmpDetails, SaveRecords and DeleteRecords all use it. The grid and
    ''' dropdown loaders do not use it; they open their own SqlClient connections with the same
    ''' credentials.
    ''' </summary>
    Dim dbConn As New ADODB.Connection

    ''' <summary>
    ''' Page_Load fills these three from the Session values Server and Database on each request.
    ''' They are empty until then, so SQLServerConnect and every loader must run after those
    ''' assignments.
    ''' </summary>
    Dim gServer As String
    Dim gServerName As String
    Dim gDatabaseName As String
    Dim gConnectstr As String

    'Opened Cancellation Grid Variables
    Dim gOpenedSelect As Integer = 0
    ''' <summary>
    ''' These are column positions in grdOpenedCancellation. Cell 0 holds the cbSelect checkbox and
    ''' cells 1 to 6 are shown. Cells 7 to 15 are hidden by grdOpenedCancellation_RowDataBound.
    ''' GatherSelectedCheckbox reads the row id from cell 15 and the biocode from cell 7.
    ''' </summary>
    Dim gEmpName As Integer = 1
    Dim gOpenedLeaveCode As Integer = 2
    Dim gFrom As Integer = 3
    Dim gTo As Integer = 4
    Dim gProcessedBy As Integer = 5
    Dim gRemarks As Integer = 6
    Dim gSVRBiocode As Integer = 7
    Dim gSVREmpName As Integer = 8
    Dim gOpenedSVRLeaveCode As Integer = 9
    Dim gSVRFrom As Integer = 10
    Dim gSVRTo As Integer = 11
    Dim gSVRProcessBy As Integer = 12
    Dim gSVRDate As Integer = 13
    Dim gSVRRemarks As Integer = 14
    Dim gOpenedSVRRowID As Integer = 15

    'To Open Cancellation Grid Variables
    Dim gOpenSelect As Integer = 0
    ''' <summary>
    ''' These are column positions in grdOpenCancellation. Cells 6 to 13 are hidden by
    ''' grdOpenCancellation_RowDataBound. Cell 13 decides whether a row's checkbox is locked.
    ''' GatherSelectedCheckbox reads the row id from cell 12 and the biocode from cell 11.
    ''' </summary>
    Dim gDateFiled As Integer = 1
    Dim gEmployee As Integer = 2
    Dim gOpenLeaveCode As Integer = 3
    Dim gDays As Integer = 4
    Dim gStatus As Integer = 5
    Dim gSVRDateFiled As Integer = 6
    Dim gSVREmployee As Integer = 7
    Dim gOpenSVRLeaveCode As Integer = 8
    Dim gSVRDays As Integer = 9
    Dim gSVRStatus As Integer = 10
    Dim gOpenSVRBiocode As Integer = 11
    Dim gOpenSVRRowID As Integer = 12
    Dim gAlreadyOpened As Integer = 13


    Dim MainDetails As New ArrayList
    ''' <summary>
    ''' SaveRecords and DeleteRecords create a fresh command for each selected row, so no parameter
    ''' list carries over between iterations.
    ''' </summary>
    Dim mcommOpenCancellationInsert As ADODB.Command
    Dim mcommOpenCancellationDelete As ADODB.Command
    Dim WorkDays As New ArrayList

#End Region

#Region "Methods"
    ''' <summary>
    ''' Builds an OLE DB connection string that uses gDatabaseName as both the login and the
    ''' catalog, with the password taken from Session("eLeave"). It then opens dbConn. The
    ''' 300-second timeout applies to commands run through the connection. The client-side cursor
    ''' makes recordsets load fully on the web server. Any failure is reported through CatchErrors,
    ''' which sends the user to the login page when the session has no Logged value.
    ''' </summary>
    Private Sub SQLServerConnect()
        Try
            gConnectstr = "Provider=SQLOLEDB.1;Password=" & Session("eLeave") & ";Persist Security Info=True;User ID=" & gDatabaseName _
            & ";Initial Catalog=" & gDatabaseName & ";Data Source=" & gServerName

            dbConn.CommandTimeout = 300
            dbConn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            dbConn.ConnectionString = gConnectstr
            dbConn.Open()
        Catch ex As Exception
            dbConn.Close()
            CatchErrors()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the HR and officer badge counters for both the desktop and the mobile menus from
    ''' dbConn, so SQLServerConnect must already have run. Each section either queries a count or
    ''' zeroes and hides its labels, depending on the session role flags. The _Amend labels are only
    ''' ever zeroed here and never queried. Their current text, from markup or view state, is still
    ''' added into the main totals.
    ''' </summary>
    Public Sub GetNotifications()

        Dim rsOfficerCount As New ADODB.Recordset
        Dim sqlChecking As String = ""
        Dim cmdOfficerCount As ADODB.Command

        ' Session("isHR") is used directly as a condition here, while Page_Load compares it as the
        ' string "1". The value must convert to Boolean, e.g. "1" or "True".
        If Session("isHR") Then
            'For HR Checking

            sqlChecking = "EXEC sp_CounterHRChecking"
            ' sp_CounterHRChecking is expected to return one row with an HRCount column. An empty
            ' result is treated as a count of zero, and both HR badges are hidden.
            rsOfficerCount = dbConn.Execute(sqlChecking)

            If rsOfficerCount.EOF Then
                divHRNotif.Visible = False
                lblHRNotif.Text = 0
                divHRNotifMobi.Visible = False
                lblHRNotifMobi.Text = 0
            Else
                lblHRNotif.Text = rsOfficerCount.Fields("HRCount").Value
                ' The label always receives the count, but its container is shown only when the
                ' count is above zero. For example, HRCount 0 leaves the label at "0" with the div
                ' hidden.
                divHRNotif.Visible = Val(rsOfficerCount.Fields("HRCount").Value) > 0

                lblHRNotifMobi.Text = rsOfficerCount.Fields("HRCount").Value
                divHRNotifMobi.Visible = Val(rsOfficerCount.Fields("HRCount").Value) > 0
            End If

            ' The main HR badge is the sum of the checking count and the amend count. For example,
            ' 3 and 0 show "3", while 0 and 0 hide the badge and reset it to 0.
            If (Val(lblHRNotif.Text) + Val(lblHRNotif_Amend.Text)) > 0 Then
                lblHRMainNotif.Text = Val(lblHRNotif.Text) + Val(lblHRNotif_Amend.Text)
                lblHRMainNotif.Visible = True

                lblHRMainNotifMobi.Text = Val(lblHRNotif.Text) + Val(lblHRNotif_Amend.Text)
                lblHRMainNotifMobi.Visible = True
            Else
                lblHRMainNotif.Text = 0
                lblHRMainNotif.Visible = False

                lblHRMainNotifMobi.Text = 0
                lblHRMainNotifMobi.Visible = False
            End If

        Else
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
        End If

        ' This counts applications awaiting this officer through fn_Leave_ForApproval. The ?
        ' placeholder is bound positionally to the appended parameter.
        If Session("isOfficer") = "1" Then
            'For Leave Application Not Validated
            sqlChecking = "SELECT COUNT(*) as Officer1Count FROM [fn_Leave_ForApproval](?)"
            ' Appending an empty string turns a missing Session("Biocode") into "" rather than
            ' Nothing before it is passed as the 50-character varchar.
            cmdOfficerCount = New ADODB.Command
            cmdOfficerCount.ActiveConnection = dbConn
            cmdOfficerCount.CommandText = sqlChecking
            cmdOfficerCount.CommandType = ADODB.CommandTypeEnum.adCmdText
            cmdOfficerCount.Parameters.Append(cmdOfficerCount.CreateParameter("@pBiocode", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, Session("Biocode") & ""))
            rsOfficerCount = cmdOfficerCount.Execute()

            If rsOfficerCount.EOF Then
                lblOfficer1Notif.Text = 0
                divOfficer1Notif.Visible = False

                lblOfficer1NotifMobi.Text = 0
                divOfficer1NotifMobi.Visible = False
            Else
                lblOfficer1Notif.Text = rsOfficerCount.Fields("Officer1Count").Value
                divOfficer1Notif.Visible = Val(rsOfficerCount.Fields("Officer1Count").Value) > 0

                lblOfficer1NotifMobi.Text = rsOfficerCount.Fields("Officer1Count").Value
                divOfficer1NotifMobi.Visible = Val(rsOfficerCount.Fields("Officer1Count").Value) > 0
            End If
        Else
            lblOfficer1Notif.Text = 0
            divOfficer1Notif.Visible = False
            lblOfficer1NotifMobi.Text = 0
            divOfficer1NotifMobi.Visible = False

            lblOfficer1Notif_Amend.Text = 0
            divOfficer1Notif_Amend.Visible = False
        End If

        ' Only endorsements with Status 'Pending' and Cancelled = 0 are counted for second-level
        ' officers.
        If Session("isOfficer2") = "1" Then
            'For Endorsement
            sqlChecking = "SELECT COUNT(*) as Officer2Count FROM [fn_Leave_ForEndorsements](?) WHERE Status = 'Pending' and Cancelled = 0"
            ' A new Command object is created so the parameter appended for the first officer
            ' query is not reused here.
            cmdOfficerCount = New ADODB.Command
            cmdOfficerCount.ActiveConnection = dbConn
            cmdOfficerCount.CommandText = sqlChecking
            cmdOfficerCount.CommandType = ADODB.CommandTypeEnum.adCmdText
            cmdOfficerCount.Parameters.Append(cmdOfficerCount.CreateParameter("@pBiocode", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, Session("Biocode") & ""))
            rsOfficerCount = cmdOfficerCount.Execute()

            If rsOfficerCount.EOF Then
                lblOfficer2Notif.Text = 0
                divOfficer2Notif.Visible = False

                lblOfficer2NotifMobi.Text = 0
                divOfficer2NotifMobi.Visible = False
            Else
                lblOfficer2Notif.Text = rsOfficerCount.Fields("Officer2Count").Value
                divOfficer2Notif.Visible = Val(rsOfficerCount.Fields("Officer2Count").Value) > 0

                lblOfficer2NotifMobi.Text = rsOfficerCount.Fields("Officer2Count").Value
                divOfficer2NotifMobi.Visible = Val(rsOfficerCount.Fields("Officer2Count").Value) > 0
            End If

        Else
            lblOfficer2Notif.Text = 0
            divOfficer2Notif.Visible = False
            lblOfficer2NotifMobi.Text = 0
            divOfficer2NotifMobi.Visible = False

            lblOfficer2Notif_Amend.Text = 0
            divOfficer2Notif_Amend.Visible = False
        End If

        btnForApproval.ToolTip = "Request for Leave Application"
        ' The approval button's badge adds four counters. For example, Officer1 2, Officer1 amend
        ' 0, Officer2 1 and Officer2 amend 0 give 3. That number is embedded as an HTML span in
        ' btnForApproval.Text and also copied to the mobile badge. A total of 0 leaves the plain
        ' caption.
        If (Val(lblOfficer1Notif.Text) + Val(lblOfficer1Notif_Amend.Text) + Val(lblOfficer2Notif.Text) + Val(lblOfficer2Notif_Amend.Text)) > 0 Then
            lblOfficerMainNotif.Text = Val(lblOfficer1Notif.Text) + Val(lblOfficer1Notif_Amend.Text) + Val(lblOfficer2Notif.Text) + Val(lblOfficer2Notif_Amend.Text)
            lblOfficerMainNotif.Visible = True

            btnForApproval.Text = "RFL Application" & " " & "<span class='label label-default' style='border-radius: 3px; background: #26B9B9;'> " & lblOfficerMainNotif.Text & "</span>"

            lblOfficerMainNotifMobi.Text = Val(lblOfficer1Notif.Text) + Val(lblOfficer1Notif_Amend.Text) + Val(lblOfficer2Notif.Text) + Val(lblOfficer2Notif_Amend.Text)
            lblOfficerMainNotifMobi.Visible = True
        Else
            btnForApproval.Text = "RFL Application" & " "
            lblOfficerMainNotifMobi.Text = 0
            lblOfficerMainNotifMobi.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Clears every session value before redirecting. After logoff, role flags such as IsHR are
    ''' missing, so Page_Load would route any return to this page through CatchErrors to the login
    ''' page.
    ''' </summary>
    Protected Sub btnLogoff_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogoff.Click

        Session.RemoveAll()
        Response.Redirect("~/Login.aspx")

    End Sub

    Protected Sub btnamend_Click(sender As Object, e As EventArgs) Handles btnamend.Click

        ' The employee name from the session is appended unencoded as the User query value, as in
        ' the other navigation handlers.
        Response.Redirect("~/eLeaveFiling.aspx?User=" & Session("EmpName"))

    End Sub

    Protected Sub btnCheckamend_Click(sender As Object, e As EventArgs) Handles btnCheckamend.Click

        Response.Redirect("~/eLeaveChecking.aspx?User=" & Session("EmpName"))

    End Sub

    Protected Sub btnApproveEndorsed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApproveEndorsed.Click


        ' The endorsement entry points set Session("endorsements") to 1, and the approval entry
        ' points set it to 0. All of them go to the same eLeaveApproval page, which receives the
        ' choice only through this session value.
        Session("endorsements") = 1
        Response.Redirect("~/eLeaveApproval.aspx?User=" & Session("EmpName"))
    End Sub

    Public Sub btnApproveEndorsedAmend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApproveEndorsedAmend.Click

        Session("endorsements") = 1
        Response.Redirect("~/eLeaveApproval.aspx?User=" & Session("EmpName"))

    End Sub

    Public Sub btnApproveAmendment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApproveAmendment.Click

        Session("endorsements") = 0
        Response.Redirect("~/eLeaveApproval.aspx?User=" & Session("EmpName"))

    End Sub

    Protected Sub btnApproveLeave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApproveLeave.Click
        Session("endorsements") = 0
        Response.Redirect("~/eLeaveApproval.aspx?User=" & Session("EmpName"))

    End Sub

    Protected Sub btnLeave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLeave.Click
        Response.Redirect("~/eLeaveFiling.aspx?User=" & Session("EmpName"))
    End Sub

    Protected Sub btnChecking_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChecking.Click
        Response.Redirect("~/eLeaveChecking.aspx?User=" & Session("EmpName"))
    End Sub

    Protected Sub btnEMLL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEMLL.Click

        ' Session("EMLL") is 1 for this button and 0 for btnLeaveSetting. Both buttons lead to
        ' eLeaveMaintenance.aspx, so that flag is the only difference between them.
        Session("EMLL") = 1
        Response.Redirect("~/eLeaveMaintenance.aspx?User=" & Session("EmpName"))

    End Sub

    Protected Sub btnLeaveSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLeaveSetting.Click

        Session("EMLL") = 0
        Response.Redirect("~/eLeaveMaintenance.aspx?User=" & Session("EmpName"))

    End Sub

    ''' <summary>
    ''' This handler has no Handles clause here. It reloads this same page with EMLL reset to 0.
    ''' </summary>
    Protected Sub btnOpenCancellation_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Session("EMLL") = 0
        Response.Redirect("~/eLeaveOpenCancellation.aspx?User=" & Session("EmpName"))

    End Sub

    ''' <summary>
    ''' Fills the four filter dropdowns from one SqlClient connection, running the queries in
    ''' sequence through a single SqlCommand. Each reader is closed before the next ExecuteReader,
    ''' because one connection cannot keep two readers open. Page_Load calls this only on the first
    ''' request, and lnkOpenCancellation_Click calls it after a successful save.
    ''' </summary>
    Public Sub LoadDropDowns()
        Dim sqlRead As SqlDataReader
        Dim sqlString As String
        Dim sqlCon As New SqlConnection("Data Source=" + gServerName + ";Integrated Security=False;User ID=" + gDatabaseName + ";pwd=" & Session("eLeave") & ";database=" + gDatabaseName)
        Dim sqlCommand As New SqlCommand

        sqlCon.Open()

        '******For Load DropDownlist Employees ******
        sqlString = "EXEC sp_ListOpenedCancellation '', 1"
        ' The procedure is called with an empty first argument and 1, while
        ' LoadGridOpenedCancellation calls it with 0 and a status. This result is bound using its
        ' Biocode and "Employee Name" columns.
        With sqlCommand
            .CommandText = sqlString
            .CommandType = CommandType.Text
            .Connection = sqlCon
            sqlRead = sqlCommand.ExecuteReader
        End With

        With drpOpenedCancellationEmployees
            .DataSource = Nothing
            .Items.Clear()
            ' A data source is attached only when rows exist. With no rows, DataBind leaves the
            ' list empty, and its SelectedValue becomes "". That empty value is later passed as
            ' @Biocode to LoadGridOpenedCancellation.
            If sqlRead.HasRows Then
                .DataSource = sqlRead
                .DataValueField = "Biocode"
                .DataTextField = "Employee Name"
            End If
            .DataBind()
        End With
        sqlRead.Close()

        '******For Load DropDownlist for Companies ******

        sqlString = "EXEC sp_List_Companies"
        ' sp_List_Companies supplies the compcode/compname pairs for cmbCompanies.
        ' cmbCompanies_SelectedIndexChanged then filters the employees by compcode.
        With sqlCommand
            .CommandText = sqlString
            .CommandType = CommandType.Text
            .Connection = sqlCon
            sqlRead = sqlCommand.ExecuteReader
        End With

        With cmbCompanies
            .DataSource = Nothing
            .Items.Clear()
            If sqlRead.HasRows Then
                .DataSource = sqlRead
                .DataValueField = "compcode"
                .DataTextField = "compname"
            End If
            .DataBind()
        End With
        sqlRead.Close()

        '*****For Load DropDownlist Employees ******
        sqlString = "EXEC sp_List_Employees '', 0, 1, ''"
        ' The last argument is an empty company code here. cmbCompanies_SelectedIndexChanged
        ' reruns the same procedure with the chosen compcode in that position.
        With sqlCommand
            .CommandText = sqlString
            .CommandType = CommandType.Text
            .Connection = sqlCon
            sqlRead = sqlCommand.ExecuteReader
        End With

        With cmbFiledEmployees
            .DataSource = Nothing
            .Items.Clear()
            If sqlRead.HasRows Then
                .DataSource = sqlRead
                .DataValueField = "Biocode"
                .DataTextField = "Employee"
                .DataBind()
            Else
                .DataBind()
            End If

        End With
        sqlRead.Close()

        '******For Load DropDownlist for Leave Types ******
        sqlString = "SELECT DISTINCT LeaveCode FROM v_leave"
        ' After binding, "--ALL--" with value "ALL" is inserted at index 0. The insert must follow
        ' DataBind, because binding replaces the items. btnAddFiledLeave_Click resets the
        ' selection to that first item.
        With sqlCommand
            .CommandText = sqlString
            .CommandType = CommandType.Text
            .Connection = sqlCon
            sqlRead = sqlCommand.ExecuteReader
        End With

        With cmbFiledLeaveType
            .DataSource = Nothing
            .Items.Clear()
            If sqlRead.HasRows Then
                .DataSource = sqlRead
                .DataValueField = "LeaveCode"
                .DataTextField = "LeaveCode"
                .DataBind()
                .Items.Insert(0, New ListItem("--ALL--", "ALL"))
            Else
                .DataBind()
            End If
        End With
        sqlRead.Close()
        sqlCon.Close()

    End Sub

    ''' <summary>
    ''' Runs sp_ListOpenedCancellation with the chosen employee and status, binds
    ''' grdOpenedCancellation at the chosen page size, and returns the filled DataSet. Callers keep
    ''' that DataSet in Session("dsDataOpened") for paging and rebinding. On any failure the
    ''' function returns Nothing after CatchErrors. The grid then keeps whatever it showed before.
    ''' </summary>
    Private Function LoadGridOpenedCancellation() As DataSet
        Dim sqlString As String
        Dim sqlCon As New SqlConnection("Data Source=" & gServerName & ";Integrated Security=False;User ID=" & gDatabaseName & ";pwd=" & Session("eLeave") & ";database=" & gDatabaseName)
        Dim sqlCommand As New SqlCommand
        Dim sqlAdapter As New SqlDataAdapter
        Dim ds As New DataSet
        Dim ds1 As DataSet = Nothing

        Try
            sqlCon.Open()

            ' MainDetails is rebuilt with this grid's header captions. LoadGridOpenCancellation
            ' replaces it with its own list.
            MainDetails = New ArrayList
            With MainDetails
                .Add("Employee Name")
                .Add("LeaveCode")
                .Add("From")
                .Add("To")
                .Add("Process By")
                .Add("Date")
                .Add("Remarks")
            End With

            ' The values are supplied as named SqlClient parameters that the EXEC text forwards,
            ' so selections are not concatenated into the command. The literal 0 is the same
            ' argument that LoadDropDowns passes as 1.
            sqlString = "EXEC sp_ListOpenedCancellation @Biocode, 0, @Status"

            ds = New DataSet

            With sqlCommand
                .CommandText = sqlString
                .CommandType = CommandType.Text
                .Connection = sqlCon
                .Parameters.AddWithValue("@Biocode", Trim(drpOpenedCancellationEmployees.SelectedValue))
                .Parameters.AddWithValue("@Status", Trim(drpStatus.SelectedValue))
            End With

            With sqlAdapter
                .SelectCommand = sqlCommand
                .Fill(ds)
            End With

            grdOpenedCancellation.Attributes.Add("style", "word-break:keep-all;word-wrap:normal")
            With grdOpenedCancellation
                .DataSource = Nothing
                ' The page size comes from drpPageSize. A non-numeric value throws here, and the
                ' error is reported through CatchErrors.
                .PageSize = Convert.ToInt32(drpPageSize.SelectedValue)
                .DataSource = ds
                .DataBind()
            End With

            ' ds1 refers to the same DataSet that Finally disposes. Disposing a DataSet leaves its
            ' tables readable, so the caller can still bind from it.
            ds1 = ds
        Catch ex As Exception
            CatchErrors()
        Finally
            sqlCon.Close()
            ds.Dispose()
        End Try
        Return ds1
    End Function

    ''' <summary>
    ''' Queries fn_Leave_OpenCancellation with the five filters from the add-record modal and
    ''' returns the rows ordered by employee. Unlike the opened-grid loader, it does not bind.
    ''' cmdModalFilter_Click stores the result in Session("dsData") and binds it. On failure it
    ''' returns Nothing.
    ''' </summary>
    Private Function LoadGridOpenCancellation() As DataSet
        Dim sqlString As String
        Dim sqlCon As New SqlConnection("Data Source=" & gServerName & ";Integrated Security=False;User ID=" & gDatabaseName & ";pwd=" & Session("eLeave") & ";database=" & gDatabaseName)
        Dim sqlCommand As New SqlCommand
        Dim sqlAdapter As New SqlDataAdapter
        Dim ds As New DataSet
        Dim ds1 As DataSet = Nothing

        Try
            MainDetails = New ArrayList
            With MainDetails
                .Add("DATE FILED")
                .Add("EMPLOYEE")
                .Add("DAYS")
                .Add("DEDUCTION")
                .Add("STATUS")
            End With

            sqlCon.Open()

            ' Blank date boxes reach the function as empty strings rather than nulls. How empty
            ' strings are treated is decided inside fn_Leave_OpenCancellation.
            sqlString = "SELECT * FROM fn_Leave_OpenCancellation(@Employee, @LeaveCode, @CompCode, @DateFrom, @DateTo)" _
                & " ORDER BY Employee ASC"
            ds = New DataSet

            With sqlCommand
                .CommandText = sqlString
                .CommandType = CommandType.Text
                .Connection = sqlCon
                .Parameters.AddWithValue("@Employee", Trim(cmbFiledEmployees.SelectedValue))
                .Parameters.AddWithValue("@LeaveCode", Trim(cmbFiledLeaveType.SelectedValue))
                ' Appending an empty string makes an empty company list send "" instead of
                ' Nothing, because AddWithValue cannot infer a type from Nothing.
                .Parameters.AddWithValue("@CompCode", cmbCompanies.SelectedValue & "")
                .Parameters.AddWithValue("@DateFrom", txtFiledFrom.Text & "")
                .Parameters.AddWithValue("@DateTo", txtFiledTo.Text & "")
            End With

            With sqlAdapter
                .SelectCommand = sqlCommand
                .Fill(ds)
            End With

            ' Proceed is enabled only when the search returns at least one row. For example, a
            ' search with 0 rows leaves btnProceed disabled, so no open-cancellation confirmation
            ' can start.
            If ds.Tables(0).Rows.Count > 0 Then
                btnProceed.Enabled = True
            Else
                btnProceed.Enabled = False
            End If

            ds1 = ds
        Catch ex As Exception
            CatchErrors()
        Finally
            sqlCon.Close()
            ds.Dispose()
        End Try
        Return ds1
    End Function

#End Region

    ''' <summary>
    ''' Runs on every request in a fixed order: role-based menu visibility, copying the session
    ''' configuration, opening dbConn, refreshing the badges, the first-request loads, and finally
    ''' recording the checkbox states of both grids. The Load event runs before control events, so
    ''' button and paging handlers always see selection lists that already include the checkboxes
    ''' just posted back.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            ' If IsHR, IsOfficer or IsOfficer2 is missing from the session, ToString throws. The
            ' Catch then sends the user to the login page through CatchErrors when Logged is also
            ' missing.
            btnForApproval.ToolTip = "Request for Leave Application"
            li_Maintenance.Attributes.Add("class", "dropdown active")

            'Visibility of Checking / Reports / HR

            If Session("IsHR").ToString = "1" Then
                btnReports.Visible = True
                btnReportsMobi.Visible = True
                li_check.Visible = True
                btnForCheckingMobi.Visible = True
                li_Maintenance.Visible = True
                btnForMaintenance.Visible = True
            Else
                btnReports.Visible = False
                btnReportsMobi.Visible = False
                li_check.Visible = False
                btnForCheckingMobi.Visible = False
                li_Maintenance.Visible = False
                btnForMaintenance.Visible = False
            End If


            ' Or evaluates both sides, so IsOfficer2 must also exist in the session even when
            ' IsOfficer is "1".
            If Session("IsOfficer").ToString = "1" Or Session("IsOfficer2").ToString = "1" Then
                btnForApproval.Visible = True
                btnForApprovalMobi.Visible = True
            Else
                btnForApproval.Visible = False
                btnForApprovalMobi.Visible = False
            End If

            If Session("IsOfficer").ToString = "1" Then
                leaveapps.Visible = True
                leaveappsdivider.Visible = True
                btnApproveLeave.Visible = True
                btnApproveLeaveMobi.Visible = True
                btnApproveAmendment.Visible = True
            Else
                leaveapps.Visible = False
                leaveappsdivider.Visible = False
                btnApproveLeave.Visible = False
                btnApproveLeaveMobi.Visible = False
                btnApproveAmendment.Visible = False
            End If

            If Session("IsOfficer2").ToString = "1" Then
                leaveendorse.Visible = True
                leaveendorsedivider.Visible = True
                btnApproveEndorsed.Visible = True
                btnApproveEndorsedMobi.Visible = True
                btnApproveEndorsedAmend.Visible = True
            Else
                leaveendorse.Visible = False
                leaveendorsedivider.Visible = False
                btnApproveEndorsed.Visible = False
                btnApproveEndorsedMobi.Visible = False
                btnApproveEndorsedAmend.Visible = False
            End If

            ViewState("SortExpr") = ""
            ' Splitting on the backslash keeps the host part. For example, "DBHOST\INST" gives
            ' gServer "DBHOST", while gServerName keeps "DBHOST\INST" for the connection strings.
            gServer = Split(Session("Server").ToString, "\")(0)
            gServerName = Session("Server").ToString
            gDatabaseName = Session("Database").ToString
            lblEmpName.Text = Session("EmpName")

            ' The connection must open before GetNotifications, which queries through dbConn.
            SQLServerConnect()

            GetNotifications()

            ' Dropdowns and the opened grid load only on the first request. On postbacks, the
            ' controls restore from view state, and paging rebinds from Session("dsDataOpened").
            If Not IsPostBack Then

                LoadDropDowns()
                Session("dsDataOpened") = LoadGridOpenedCancellation()
                BindDataGrdOpenedCancellation()

            End If

            ' Each grid keeps its own three view-state lists. The opened grid uses CBArrOpenedCan,
            ' IDArrOpenedCan and OpenedBiocode; the open grid uses CBArrOpenCan, IDArrOpenCan and
            ' OpenBiocode. The column indexes tell the gather step which cells hold the row id and
            ' the biocode.
            GatherSelectedCheckbox(grdOpenedCancellation, "CBArrOpenedCan", "IDArrOpenedCan", gOpenedSVRRowID, gSVRBiocode, "OpenedBiocode")
            GatherSelectedCheckbox(grdOpenCancellation, "CBArrOpenCan", "IDArrOpenCan", gOpenSVRRowID, gOpenSVRBiocode, "OpenBiocode")

        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub

    ''' <summary>
    ''' Merges the current page's checkbox states into three parallel ArrayLists kept in view state.
    ''' CBArr mixes two kinds of entry: header markers named "cbSellectAll-&lt;page&gt;" and
    ''' absolute 1-based row numbers. HRowIDArr and BiocodeArr receive one cell text each whenever a
    ''' row is added, so a given index pairs a row id with its biocode. SaveRecords and
    ''' DeleteRecords rely on that pairing when they walk the lists by index.
    ''' </summary>
    Protected Sub GatherSelectedCheckbox(ByVal grdView As GridView, ByVal CBArrayName As String, _
                                        ByVal HRowIDArrayName As String, ByVal SVRRowID As Integer, _
                                        ByVal SVRBiocode As Integer, ByVal BiocodeArrayName As String)

        Dim RowNum As Integer
        Dim SelRowNum As Integer
        Dim CB As CheckBox
        Dim CBAll As CheckBox
        Dim CBArr As ArrayList
        Dim HRowIDArr As ArrayList
        Dim BiocodeArr As ArrayList
        Dim isCBAllUnchecked As Boolean = False
        Dim CBAllID As String

        ' All three lists must already exist, or all three start empty. And evaluates every test,
        ' and all three are cleared together by the filter handlers.
        If ViewState(CBArrayName) IsNot Nothing And ViewState(HRowIDArrayName) IsNot Nothing And ViewState(BiocodeArrayName) IsNot Nothing Then
            CBArr = ViewState(CBArrayName)
            HRowIDArr = ViewState(HRowIDArrayName)
            BiocodeArr = ViewState(BiocodeArrayName)
        Else
            CBArr = New ArrayList
            HRowIDArr = New ArrayList
            BiocodeArr = New ArrayList
        End If

        If grdView.Rows.Count > 0 Then

            ' Only the header checkbox of the page currently shown is examined. Its marker records
            ' that page as "select all" so RetainSelectedCheckbox can restore it.
            CBAll = grdView.HeaderRow.Cells(0).FindControl("cbSellectAll")

            CBAllID = "cbSellectAll-" & grdView.PageIndex

            If CBAll.Checked = True Then
                If CBArr.IndexOf(CBAllID) = -1 Then

                    CBArr.Add(CBAllID)

                End If

            Else
                ' Unchecking a header that was recorded sets isCBAllUnchecked. The loop below then
                ' removes every row on this page from the lists and adds none.
                If CBArr.IndexOf(CBAllID) <> -1 Then

                    CBArr.Remove(CBAllID)
                    isCBAllUnchecked = True

                End If
            End If

            For RowNum = 0 To grdView.Rows.Count - 1
                If grdView.Rows(RowNum).RowType = DataControlRowType.DataRow Then

                    CB = grdView.Rows(RowNum).Cells(0).FindControl("cbSelect")

                    ' This is the absolute row number across pages. For example, PageSize 10,
                    ' PageIndex 2 and RowNum 3 give 10 * 2 + 4 = 24. The same formula appears in
                    ' RetainSelectedCheckbox.
                    SelRowNum = (grdView.PageSize * grdView.PageIndex) + (RowNum + 1)

                    ' Disabled checkboxes are never collected, even when shown checked. In the
                    ' open grid, these are rows already opened, locked by RowDataBound.
                    If CB.Checked = True And CB.Enabled Then

                        ' The lookup by row number keeps repeated postbacks from appending the
                        ' same row twice to the parallel lists.
                        If CBArr.IndexOf(SelRowNum) = -1 And Not isCBAllUnchecked Then

                            CBArr.Add(SelRowNum)
                            HRowIDArr.Add(grdView.Rows(RowNum).Cells(SVRRowID).Text)
                            BiocodeArr.Add(grdView.Rows(RowNum).Cells(SVRBiocode).Text)

                        End If
                    Else
                        If CBArr.IndexOf(SelRowNum) <> -1 Or isCBAllUnchecked Then

                            ' ArrayList.Remove deletes the first entry equal to the value and does
                            ' nothing when there is no match. The id and biocode are therefore
                            ' removed by their cell text, not by position.
                            CBArr.Remove(SelRowNum)
                            HRowIDArr.Remove(grdView.Rows(RowNum).Cells(SVRRowID).Text)
                            BiocodeArr.Remove(grdView.Rows(RowNum).Cells(SVRBiocode).Text)

                        End If
                    End If

                End If
            Next

        End If

        ' The lists are written back even when the grid has no rows. After Page_Load runs, the
        ' arrays therefore exist for btnProceed_Click and cmdDelete_Click.
        ViewState(CBArrayName) = CBArr
        ViewState(HRowIDArrayName) = HRowIDArr
        ViewState(BiocodeArrayName) = BiocodeArr
    End Sub

    ''' <summary>
    ''' Waits 1.5 seconds before responding. It then drops the opened grid's selections, because the
    ''' stored row numbers refer to the old result set, and reloads the grid.
    ''' LoadGridOpenedCancellation binds the grid itself.
    ''' </summary>
    Protected Sub cmdFilters_Click(sender As Object, e As EventArgs) Handles cmdFilters.Click
        Threading.Thread.Sleep(1500)
        ViewState("CBArrOpenedCan") = Nothing
        ViewState("IDArrOpenedCan") = Nothing
        ViewState("OpenedBiocode") = Nothing
        Session("dsDataOpened") = LoadGridOpenedCancellation()

    End Sub

    ''' <summary>
    ''' A missing Logged value is treated as an expired session, and the user is sent to login.
    ''' Otherwise the VB Err object, which a Catch block populates, supplies the description and
    ''' number for the alert. Response.Redirect ends the request with a thread abort that the empty
    ''' Catch cannot absorb. Any other failure while reporting is dropped.
    ''' </summary>
    Protected Sub CatchErrors()
        Try

            If Session("Logged") Is Nothing Then
                Session("expired") = "1"
                Response.Redirect("~/Login.aspx")
            Else
                SendAlert("Error", "Error occured! " & Err.Description & " at error number : " & Err.Number, "warning")
            End If
        Catch ex As Exception
        Finally
        End Try
    End Sub

    Private Sub sendMail_SendCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        If Not e.Error Is Nothing Then
            SendAlert("Error", "Email not sent - " & e.Error.ToString, "warning")
        Else
            SendAlert("Success", "Email sent!", "success")
        End If
    End Sub

    Private Function SaveRecords() As Boolean
        Dim popRowIDOpen As Integer
        Dim popBiocodeOpen As String
        Dim intLoop As Integer
        Dim popErrMsg As String
        SaveRecords = True
        Try
            dbConn.BeginTrans()

            'Update Opened Cancellation(g_SVR_leaveCreditHDR) table
            '--------------------------------
            For intLoop = 0 To ViewState("IDArrOpenCan").Count - 1

                ' The row id text stored by GatherSelectedCheckbox is converted to Integer on
                ' assignment. For example, "57" becomes 57. The biocode at the same index belongs
                ' to that row.
                popRowIDOpen = ViewState("IDArrOpenCan")(intLoop)
                popBiocodeOpen = Trim(ViewState("OpenBiocode")(intLoop)) & ""
                popErrMsg = ""

                mcommOpenCancellationInsert = New ADODB.Command
                With mcommOpenCancellationInsert
                    .ActiveConnection = dbConn
                    .CommandText = "sp_OpenCancellation_Insert"
                    .CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
                    ' ADO passes stored-procedure parameters by position. The append order must
                    ' therefore match sp_OpenCancellation_Insert's declared order; the names are
                    ' only used to set the values below.
                    .Parameters.Append(.CreateParameter("@pRemarks", ADODB.DataTypeEnum.adChar, ADODB.ParameterDirectionEnum.adParamInput, 300))
                    .Parameters.Append(.CreateParameter("@pHRBiocode", ADODB.DataTypeEnum.adChar, ADODB.ParameterDirectionEnum.adParamInput, 5))
                    .Parameters.Append(.CreateParameter("@pBioCode", ADODB.DataTypeEnum.adChar, ADODB.ParameterDirectionEnum.adParamInput, 50))
                    .Parameters.Append(.CreateParameter("@pHRowID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput))
                    .Parameters.Append(.CreateParameter("@pErrMsg", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamOutput, 300))

                    .Parameters("@pRemarks").Value = Trim(txtCancelRemarks.Text) & ""
                    .Parameters("@pHRBiocode").Value = Session("Biocode")
                    .Parameters("@pBioCode").Value = popBiocodeOpen
                    .Parameters("@pHRowID").Value = popRowIDOpen
                    .Execute()
                    ' The output is read after Execute. Concatenating with "" turns a Null output
                    ' into "", which counts as success.
                    popErrMsg = .Parameters("@pErrMsg").Value & ""
                End With

                ' Exit Function skips CommitTrans, so the rollback just above discards the inserts
                ' for earlier rows too.
                If Trim(popErrMsg & "") <> "" Then
                    dbConn.RollbackTrans()
                    SendAlert("Error", popErrMsg, "warning")
                    SaveRecords = False
                    Exit Function
                End If
            Next intLoop
            '--------------------------------
            dbConn.CommitTrans()

        Catch ex As Exception
            ' Any exception, including a missing view-state list, rolls back and returns False.
            ' The error is then shown through CatchErrors.
            SaveRecords = False
            dbConn.RollbackTrans()
            CatchErrors()
        End Try
    End Function

    ''' <summary>
    ''' Resets the add-record modal to the first company, employee and leave type and blanks both
    ''' dates. It then empties the selection grid and disables Proceed until a new search returns
    ''' rows. Finally it reopens the modal through a startup script, because the postback closed it.
    ''' </summary>
    Private Sub btnAddFiledLeave_Click(sender As Object, e As EventArgs) Handles btnAddFiledLeave.Click
        cmbCompanies.SelectedIndex = 0
        cmbFiledEmployees.SelectedIndex = 0
        cmbFiledLeaveType.SelectedIndex = 0
        txtFiledFrom.Text = ""
        txtFiledTo.Text = ""

        With grdOpenCancellation
            .DataSource = Nothing
            .DataBind()
        End With
        btnProceed.Enabled = False

        ClientScript.RegisterStartupScript(Me.GetType(), "modOpenCancellation", "<script> $('#modAddRecord').modal('show');</script>")
    End Sub

    ''' <summary>
    ''' Runs a search in the modal and caches the result in Session("dsData"), which the open grid's
    ''' paging handler rebinds from. Page_Load has already gathered the old result's checkboxes by
    ''' the time this runs. Clearing the three lists after that step keeps stale row numbers from
    ''' pointing at rows of the new result.
    ''' </summary>
    Protected Sub cmdModalFilter_Click(sender As Object, e As EventArgs) Handles cmdModalFilter.Click
        Try
            Threading.Thread.Sleep(1500)
            Session("dsData") = LoadGridOpenCancellation()
            ViewState("CBArrOpenCan") = Nothing
            ViewState("IDArrOpenCan") = Nothing
            ViewState("OpenBiocode") = Nothing

            grdOpenCancellation.Attributes.Add("style", "word-break:keep-all;word-wrap:normal")
            With grdOpenCancellation
                .DataSource = Nothing
                ' The page size shares drpPageSize with the opened grid, so both grids page by the
                ' same count.
                .PageSize = Convert.ToInt32(drpPageSize.SelectedValue)
                .DataSource = Session("dsData")
                .DataBind()
            End With

            ClientScript.RegisterStartupScript(Me.GetType(), "modOpenCancellation", "<script> $('#modAddRecord').modal('show');</script>")

        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub

    ''' <summary>
    ''' Hides the helper columns 6 to 13 in both the header and the data rows, so the two stay
    ''' aligned. It also locks rows already opened for cancellation. Those rows' checkboxes show as
    ''' checked but disabled, so GatherSelectedCheckbox never collects them.
    ''' </summary>
    Private Sub grdOpenCancellation_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles grdOpenCancellation.RowDataBound
        Dim CB As CheckBox

        With e.Row
            If (.RowType = DataControlRowType.DataRow) Or (.RowType = DataControlRowType.Header) Then

                .Cells(gSVRDateFiled).Visible = False
                .Cells(gSVREmployee).Visible = False
                .Cells(gOpenSVRLeaveCode).Visible = False
                .Cells(gSVRDays).Visible = False
                .Cells(gSVRStatus).Visible = False
                .Cells(gOpenSVRRowID).Visible = False
                .Cells(gOpenSVRBiocode).Visible = False
                .Cells(gAlreadyOpened).Visible = False

            End If

            If (.RowType = DataControlRowType.DataRow) Then

                CB = .Cells(gOpenSelect).FindControl("cbSelect")

                ' The AlreadyOpened cell text must convert to Boolean, e.g. "True" or "1". A text
                ' that cannot convert throws during DataBind.
                If CType(.Cells(gAlreadyOpened).Text, Boolean) = True Then
                    CB.Enabled = False
                    CB.Checked = True

                Else
                    CB.Enabled = True
                    CB.Checked = False

                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Confirms the open-cancellation action. Empty remarks reopen the confirmation modal with the
    ''' prompt shown, and nothing is saved. After a successful save, the opened grid is reloaded and
    ''' rebound, and the dropdowns are refilled. The cached search is dropped through
    ''' btnClose_Click, the remarks are cleared, and a success alert is queued. A failed save has
    ''' already shown its own message inside SaveRecords.
    ''' </summary>
    Private Sub lnkOpenCancellation_Click(sender As Object, e As EventArgs) Handles lnkOpenCancellation.Click
        Try
            If txtCancelRemarks.Text = "" Then
                lblCancelRemarks.Visible = True
                ClientScript.RegisterStartupScript(Me.GetType(), "modOpenCancellation", "<script> $('#modConfirmation').modal('show');</script>")
                Exit Sub
            Else


                Dim isSaved As Boolean
                isSaved = SaveRecords()

                If isSaved Then
                    Session("dsDataOpened") = LoadGridOpenedCancellation()
                    BindDataGrdOpenedCancellation()

                    ' Refilling the dropdowns resets the modal's company, employee and leave-type
                    ' lists to their unfiltered contents.
                    LoadDropDowns()
                    btnClose_Click(sender, e)
                    txtCancelRemarks.Text = ""

                    SendAlert("Success", "Your selected application has been opened for cancellation.", "success")

                End If
            End If
        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub

    ''' <summary>
    ''' Closing the confirmation reopens a freshly reset add-record modal through
    ''' btnAddFiledLeave_Click. Any error from that reset is ignored.
    ''' </summary>
    Private Sub lnkOpenConfClose_Click(sender As Object, e As EventArgs) Handles lnkOpenConfClose.Click
        Try
            btnAddFiledLeave_Click(sender, e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Page_Load's gather step always writes IDArrOpenCan before this handler runs, so the list
    ''' exists even when nothing is ticked. The shared confirmation modal is switched to
    ''' open-cancellation mode: the remarks box and its two links are shown and the delete links are
    ''' hidden. cmdDelete_Click switches it the other way.
    ''' </summary>
    Private Sub btnProceed_Click(sender As Object, e As EventArgs) Handles btnProceed.Click


        If ViewState("IDArrOpenCan").Count = 0 Then
            SendAlert("Error", "Open cancellation unsuccessful. Please select atleast one saved record to proceed.", "warning")
        Else

            lblConfirmation.Visible = False
            txtCancelRemarks.Visible = True
            lnkOpenCancellation.Visible = True
            lnkOpenConfClose.Visible = True
            lnkOpenedContinue.Visible = False
            lnkOpenedConfClose.Visible = False
            ClientScript.RegisterStartupScript(Me.GetType(), "modOpenCancellation", "<script> $('#modConfirmation').modal('show');</script>")

        End If
    End Sub

    ''' <summary>
    ''' Drops the cached modal search. Paging the open grid after this would bind Nothing until
    ''' cmdModalFilter_Click runs again.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Session("dsData") = Nothing
    End Sub

    ''' <summary>
    ''' When the new company is neither of the first two entries and the selected employee already
    ''' belongs to it, the employee list is left untouched. Exit Try skips to the final line, so the
    ''' modal still reopens. Otherwise the employee list is reloaded for that company and the dates
    ''' are blanked.
    ''' </summary>
    Protected Sub cmbCompanies_SelectedIndexChanged(sender As Object, e As EventArgs)

        Dim sqlRead As SqlDataReader
        Dim sqlString As String
        Dim sqlCon As SqlConnection
        Dim sqlCommand As SqlCommand

        Try
            If cmbCompanies.SelectedIndex <> 0 And cmbCompanies.SelectedIndex <> 1 Then
                ' CheckEmpDetails returns True when no employee matches the company and biocode.
                ' Not CheckEmpDetails() is therefore True when a match exists.
                If Not CheckEmpDetails() Then Exit Try
            End If

            sqlCon = New SqlConnection("Data Source=" & "" & gServerName & ";Integrated Security=False;User ID=" & gDatabaseName & ";pwd=" & Session("eLeave") & ";database=" & gDatabaseName)
            sqlCommand = New SqlCommand

            sqlCon.Open()

            '*****For Load DropDownlist Employees ******
            sqlString = "EXEC sp_List_Employees '', 0, 1, @CompCode"

            With sqlCommand
                .CommandText = sqlString
                .CommandType = CommandType.Text
                .Connection = sqlCon
                ' A company value from the first two entries is passed here too. The procedure
                ' receives exactly the selected value, trimmed.
                .Parameters.AddWithValue("@CompCode", Trim(cmbCompanies.SelectedValue))
                sqlRead = sqlCommand.ExecuteReader
            End With

            With cmbFiledEmployees
                .DataSource = Nothing
                .Items.Clear()
                cmbFiledEmployees.Items.Clear()
                If sqlRead.HasRows Then
                    .DataSource = sqlRead
                    .DataValueField = "Biocode"
                    .DataTextField = "Employee"
                    .DataBind()
                Else
                    .DataBind()
                End If

            End With
            sqlRead.Close()
            sqlCon.Close()

            txtFiledFrom.Text = ""
            txtFiledTo.Text = ""

        Catch ex As Exception
            CatchErrors()
        End Try

        ClientScript.RegisterStartupScript(Me.GetType(), "modOpenCancellation", "<script> $('#modAddRecord').modal('show');</script>")
    End Sub

    ''' <summary>
    ''' For any employee past the first two entries who does not belong to the selected company, the
    ''' company filter is reset to the first entry. The leave-type list is then rebuilt and the
    ''' dates blanked. The modal is reopened at the end of the Try, so an error here leaves it
    ''' closed.
    ''' </summary>
    Protected Sub cmbFiledEmployees_SelectedIndexChanged(sender As Object, e As EventArgs)

        Dim sqlRead As SqlDataReader
        Dim sqlString As String
        Dim sqlCon As SqlConnection
        Dim sqlCommand As SqlCommand

        Try
            If cmbFiledEmployees.SelectedIndex <> 0 And cmbFiledEmployees.SelectedIndex <> 1 Then
                If CheckEmpDetails() Then
                    cmbCompanies.SelectedIndex = 0
                End If
            End If

            sqlCon = New SqlConnection("Data Source=" & "" & gServerName & ";Integrated Security=False;User ID=" & gDatabaseName & ";pwd=" & Session("eLeave") & ";database=" & gDatabaseName)
            sqlCommand = New SqlCommand

            sqlCon.Open()

            sqlString = "SELECT DISTINCT LeaveCode FROM v_leave"
            With sqlCommand
                .CommandText = sqlString
                .CommandType = CommandType.Text
                .Connection = sqlCon
                sqlRead = sqlCommand.ExecuteReader
            End With

            With cmbFiledLeaveType
                .DataSource = Nothing
                .Items.Clear()
                ' And evaluates both tests. When the employee value is "ALL", the leave-type list
                ' ends up with no items, and LoadGridOpenCancellation then sends "" as @LeaveCode.
                ' For any other employee, the full distinct list follows the inserted "--ALL--"
                ' entry.
                If sqlRead.HasRows And cmbFiledEmployees.SelectedValue <> "ALL" Then
                    .DataSource = sqlRead
                    .DataValueField = "LeaveCode"
                    .DataTextField = "LeaveCode"
                    .DataBind()
                    .Items.Insert(0, New ListItem("--ALL--", "ALL"))
                Else
                    cmbFiledLeaveType.Items.Clear()
                    .DataBind()
                End If
            End With
            sqlRead.Close()
            sqlCon.Close()

            txtFiledFrom.Text = ""
            txtFiledTo.Text = ""

            ClientScript.RegisterStartupScript(Me.GetType(), "modOpenCancellation", "<script> $('#modAddRecord').modal('show');</script>")
        Catch ex As Exception
            CatchErrors()
        End Try

    End Sub

    ''' <summary>
    ''' Changing the leave type invalidates the date range. Both dates are blanked and the modal is
    ''' reopened.
    ''' </summary>
    Protected Sub cmbFiledLeaveType_SelectedIndexChanged(sender As Object, e As EventArgs)
        txtFiledFrom.Text = ""
        txtFiledTo.Text = ""

        ClientScript.RegisterStartupScript(Me.GetType(), "modOpenCancellation", "<script> $('#modAddRecord').modal('show');</script>")
    End Sub

    ''' <summary>
    ''' Runs after a grid is rebound on a new page and re-ticks boxes from the stored CBArr. If the
    ''' page's header marker is present, the header and every row on the page are ticked. Otherwise
    ''' only rows whose absolute number is in the list are ticked. It never unticks, because freshly
    ''' bound checkboxes start from the state that RowDataBound gives them.
    ''' </summary>
    Protected Sub RetainSelectedCheckbox(ByVal grdView As GridView, ByVal CBArrayName As String)
        Dim CBArr As ArrayList
        Dim CBAll As CheckBox
        Dim CBAllID As String
        Dim RowNum As Integer

        Try

            If ViewState(CBArrayName) IsNot Nothing Then
                CBArr = ViewState(CBArrayName)

                CBAllID = "cbSellectAll-" & grdView.PageIndex
                If CBArr.IndexOf(CBAllID) <> -1 Then
                    CBAll = grdView.HeaderRow.Cells(0).FindControl("cbSellectAll")
                    CBAll.Checked = True
                End If

                For RowNum = 0 To grdView.Rows.Count - 1
                    If grdView.Rows(RowNum).RowType = DataControlRowType.DataRow Then

                        If CBArr.IndexOf(CBAllID) <> -1 Then
                            Dim CBfill As CheckBox
                            CBfill = grdView.Rows(RowNum).Cells(0).FindControl("cbSelect")
                            CBfill.Checked = True
                        Else
                            Dim NewRowNum As Integer
                            ' This uses the same numbering as GatherSelectedCheckbox. For example,
                            ' PageSize 10, PageIndex 1 and RowNum 0 give 11, matching the number
                            ' stored when that row was ticked.
                            NewRowNum = (grdView.PageSize * grdView.PageIndex) + (RowNum + 1)
                            If CBArr.IndexOf(NewRowNum) <> -1 Then
                                Dim CBfill As CheckBox
                                CBfill = grdView.Rows(RowNum).Cells(0).FindControl("cbSelect")
                                CBfill.Checked = True
                            End If

                        End If

                    End If
                Next RowNum

            End If


        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub

    ''' <summary>
    ''' Page_Load has already recorded the ticks of the page being left, using the old PageIndex.
    ''' The grid then moves to the new page, rebinds from the cached Session("dsData") and restores
    ''' that page's ticks. The modal is reopened, because the postback closed it.
    ''' </summary>
    Private Sub grdOpenCancellation_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles grdOpenCancellation.PageIndexChanging
        Try
            grdOpenCancellation.PageIndex = e.NewPageIndex
            grdOpenCancellation.DataSource = Session("dsData")
            grdOpenCancellation.DataBind()

            RetainSelectedCheckbox(grdOpenCancellation, "CBArrOpenCan")

            ClientScript.RegisterStartupScript(Me.GetType(), "modOpenCancellation", "<script> $('#modAddRecord').modal('show');</script>")
        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub

    ''' <summary>
    ''' The opened grid pages over the cached Session("dsDataOpened") instead of querying again.
    ''' After a filter or a delete, the cache must be refreshed first, as those handlers do.
    ''' </summary>
    Private Sub grdOpenedCancellation_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles grdOpenedCancellation.PageIndexChanging
        Try
            grdOpenedCancellation.PageIndex = e.NewPageIndex

            BindDataGrdOpenedCancellation()

            RetainSelectedCheckbox(grdOpenedCancellation, "CBArrOpenedCan")

        Catch ex As Exception
            CatchErrors()
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the employee selected in cmbFiledEmployees within the company selected in
    ''' cmbCompanies, in hr.dbo.v_Employees, through dbConn. It returns True when the recordset is
    ''' empty, meaning no such pair exists, and False when at least one row matches.
    ''' </summary>
    Protected Function CheckEmpDetails() As Boolean
        Dim rsEmp As ADODB.Recordset
        Dim sqlString As String
        Dim cmdEmp As New ADODB.Command

        sqlString = "SELECT * FROM hr.dbo.v_Employees WHERE CompCode = ? AND BioCode = ?"
        cmdEmp.ActiveConnection = dbConn
        cmdEmp.CommandText = sqlString
        cmdEmp.CommandType = ADODB.CommandTypeEnum.adCmdText
        cmdEmp.Parameters.Append(cmdEmp.CreateParameter("@pCompCode", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Trim(cmbCompanies.SelectedValue)))
        cmdEmp.Parameters.Append(cmdEmp.CreateParameter("@pBioCode", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Trim(Me.cmbFiledEmployees.SelectedValue)))
        rsEmp = cmdEmp.Execute()
        CheckEmpDetails = rsEmp.EOF
    End Function
    ''' <summary>
    ''' Page_Load has already written IDArrOpenedCan before this handler runs. The shared
    ''' confirmation modal is switched to delete mode: the confirmation text and the Continue and
    ''' Close links are shown, and the remarks box and its links are hidden.
    ''' </summary>
    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        If ViewState("IDArrOpenedCan").Count = 0 Then
            SendAlert("Error", "Deletion Unsuccessful. Please select atleast one saved record to continue.", "warning")
        Else

            lblConfirmation.Visible = True
            txtCancelRemarks.Visible = False
            lnkOpenCancellation.Visible = False
            lnkOpenConfClose.Visible = False
            lnkOpenedContinue.Visible = True
            lnkOpenedConfClose.Visible = True
            ClientScript.RegisterStartupScript(Me.GetType(), "modOpenConfirmation", "<script> $('#modConfirmation').modal('show');</script>")
        End If

    End Sub

    ''' <summary>
    ''' Hides the helper columns 7 to 15 in both header and data rows, so the visible columns stay
    ''' aligned with their headings. GatherSelectedCheckbox still reads the row id and biocode from
    ''' cells 15 and 7 of each row.
    ''' </summary>
    Private Sub grdOpenedCancellation_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles grdOpenedCancellation.RowDataBound

        With e.Row
            If (.RowType = DataControlRowType.DataRow) Or (.RowType = DataControlRowType.Header) Then

                .Cells(gSVRBiocode).Visible = False
                .Cells(gSVREmpName).Visible = False
                .Cells(gOpenedSVRLeaveCode).Visible = False
                .Cells(gSVRFrom).Visible = False
                .Cells(gSVRTo).Visible = False
                .Cells(gSVRProcessBy).Visible = False
                .Cells(gSVRDate).Visible = False
                .Cells(gSVRRemarks).Visible = False
                .Cells(gOpenedSVRRowID).Visible = False


            End If

        End With

    End Sub

    ''' <summary>
    ''' Deletes the rows selected in the opened grid. On success it reloads and rebinds the grid,
    ''' then clears the id and biocode lists so the deleted rows are not sent again. A failed delete
    ''' has already shown its message inside DeleteRecords.
    ''' </summary>
    Private Sub lnkOpenedContinue_Click(sender As Object, e As EventArgs) Handles lnkOpenedContinue.Click
        Dim isDeleted As Boolean

        isDeleted = DeleteRecords()

        If isDeleted Then
            Session("dsDataOpened") = LoadGridOpenedCancellation()
            BindDataGrdOpenedCancellation()

            ViewState("OpenedBiocode") = Nothing
            ViewState("IDArrOpenedCan") = Nothing

            SendAlert("Success", "Your selected application has been deleted.", "success")
        End If
    End Sub

    ''' <summary>
    ''' Binds the opened grid from the cached DataSet at its current PageIndex. Any binding error is
    ''' dropped without an alert.
    ''' </summary>
    Private Sub BindDataGrdOpenedCancellation()
        Try

            With grdOpenedCancellation
                .DataSource = Session("dsDataOpened")
                .DataBind()
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Function DeleteRecords() As Boolean
        Dim popBiocodeOpen As String
        Dim popRowIDOpen As Integer
        Dim intLoop As Integer
        Dim popErrMsg As String

        DeleteRecords = True
        Try
            dbConn.BeginTrans()

            'Delete Opened application
            '--------------------------------
            For intLoop = 0 To ViewState("IDArrOpenedCan").Count - 1

                ' IDArrOpenedCan and OpenedBiocode are read at the same index, relying on
                ' GatherSelectedCheckbox having added to them in pairs.
                popRowIDOpen = ViewState("IDArrOpenedCan")(intLoop)
                popBiocodeOpen = Trim(ViewState("OpenedBiocode")(intLoop)) & ""
                popErrMsg = ""

                mcommOpenCancellationDelete = New ADODB.Command
                With mcommOpenCancellationDelete
                    .ActiveConnection = dbConn
                    .CommandText = "sp_OpenCancellation_Delete"
                    .CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
                    ' As with the insert, ADO passes these parameters by position. The append
                    ' order must therefore match sp_OpenCancellation_Delete's declared parameters.
                    .Parameters.Append(.CreateParameter("@pHRowID", ADODB.DataTypeEnum.adChar, ADODB.ParameterDirectionEnum.adParamInput, 300))
                    .Parameters.Append(.CreateParameter("@pHRBiocode", ADODB.DataTypeEnum.adChar, ADODB.ParameterDirectionEnum.adParamInput, 300))
                    .Parameters.Append(.CreateParameter("@pBioCode", ADODB.DataTypeEnum.adChar, ADODB.ParameterDirectionEnum.adParamInput, 50))
                    .Parameters.Append(.CreateParameter("@pErrMsg", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamOutput, 300))

                    .Parameters("@pHRowID").Value = popRowIDOpen
                    .Parameters("@pHRBiocode").Value = Session("Biocode")
                    .Parameters("@pBioCode").Value = popBiocodeOpen
                    .Execute()
                    popErrMsg = .Parameters("@pErrMsg").Value & ""
                End With

                ' An error message from any row undoes the deletions already executed for earlier
                ' rows in this loop, because the commit after the loop is skipped.
                If Trim(popErrMsg & "") <> "" Then
                    dbConn.RollbackTrans()
                    SendAlert("Error", popErrMsg, "warning")
                    DeleteRecords = False
                    Exit Function
                End If
            Next intLoop
            '--------------------------------
            dbConn.CommitTrans()


        Catch ex As Exception
            DeleteRecords = False
            dbConn.RollbackTrans()
            CatchErrors()
        End Try
    End Function

End Class

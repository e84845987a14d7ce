''' <summary>
''' The start page: checks a biocode and password against the employee table, fills the session
''' that the eLeave pages read, and goes to eLeaveApproval.aspx.
''' </summary>
Partial Public Class Login
    Inherits System.Web.UI.Page

    Protected WithEvents txtBiocode As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtPassword As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnLogin As Global.System.Web.UI.WebControls.Button

    ''' <summary>
    ''' After a successful login, each key is copied from AppSettings into a Session entry of the
    ''' same name, so the eLeave pages read configuration from Session; a missing setting stores
    ''' Nothing.
    ''' </summary>
    Private Shared ReadOnly SettingKeys As String() = {"Server", "Database", "eLeave", "MailFrom", "MailPass", "EmailSVR",
        "MailPorts", "SystemSignature", "dtFormat", "dtFormat2", "AllowCancelAfterDays", "HRStaff", "HRStaffName"}

    Protected Sub btnLogin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLogin.Click
        Dim settings = ConfigurationManager.AppSettings
        Dim gDatabaseName As String = settings("Database")
        ' The Database setting is used both as the SQL login user ID and as the database name, and
        ' the eLeave setting supplies the password.
        Using con As New SqlConnection("Data Source=" & settings("Server") & ";Integrated Security=False;User ID=" & gDatabaseName & ";pwd=" & settings("eLeave") & ";database=" & gDatabaseName)
            Dim cmd As New SqlCommand("SELECT biocode, fname, lname, is_hr, is_officer, is_officer2, depotcode FROM employees WHERE biocode = @Biocode AND password = @Password", con)
            ' Only the biocode is trimmed; the password must match exactly as typed.
            cmd.Parameters.AddWithValue("@Biocode", Trim(txtBiocode.Text))
            cmd.Parameters.AddWithValue("@Password", txtPassword.Text)
            con.Open()
            Using reader As SqlDataReader = cmd.ExecuteReader()
                ' Only the first matching row is read. On failure, no Session value is set, and
                ' Exit Sub still disposes the reader and the connection.
                If Not reader.Read() Then
                    lblMessage.Text = "Invalid biocode or password."
                    lblMessage.Visible = True
                    Exit Sub
                End If
                For Each key As String In SettingKeys
                    Session(key) = settings(key)
                Next
                Session("Biocode") = Trim(reader("biocode").ToString())
                Session("EmpName") = reader("fname").ToString() & " " & reader("lname").ToString()
                ' CBool throws on a database null, so each flag column must hold a value.
                Session("IsHR") = IIf(CBool(reader("is_hr")), "1", "0")
                Session("IsOfficer") = IIf(CBool(reader("is_officer")), "1", "0")
                Session("IsOfficer2") = IIf(CBool(reader("is_officer2")), "1", "0")
                Session("DepotCode") = reader("depotcode").ToString()
                Session("Logged") = True
                Session("amend") = 0
                Session("endorsements") = 0
            End Using
        End Using
        ' Reached only after a matching row was read, once both Using blocks have closed the
        ' connection.
        Response.Redirect("~/eLeaveApproval.aspx")
    End Sub

End Class

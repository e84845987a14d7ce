' Declares the server-side control fields of the leave approval page and adds two helpers. One
' helper opens the ADODB connection dbConn from server, database and session values. The other
' turns a caught error into either a login redirect or an alert. SQLServerConnect sends any
' failure into CatchErrors, so a connect error on a lapsed session sends the user to Login.aspx
' rather than showing a message. gServerName and gDatabaseName must hold values before
' SQLServerConnect runs, since both are built into the connection string.
Imports ADODB

Partial Public Class eLeaveApproval
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Control fields tied to the page markup; WithEvents lets event handlers use Handles clauses,
    ''' and each name must match a control ID in the markup.
    ''' </summary>
    Protected WithEvents lblerrTransferDateNEL As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblerrTransferDateVL As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents dtrasferDate As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Label10 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents dtransferNote As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents txtAddDTFrom As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents spanCalendar As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblReqAddFromDate As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblErrAddFromDate As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents dAddFromDate As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents txtAddDTTo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lblReqAddToDate As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblErrAddToDate As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblErrSat As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents dAddToDate As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents dAddDateBody As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents btnTransferDate As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnAddDateOK As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnAddDateCancel As Global.System.Web.UI.WebControls.Button
    Protected WithEvents panAddDate As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents lblDupHeader As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblDupMsg As Global.System.Web.UI.WebControls.Label
    Protected WithEvents grdDupLeave As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents pnlDupLeave As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents btnDupClose As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents btnShowBalances As Global.System.Web.UI.WebControls.Button
    Protected WithEvents popShowBalances As Global.AjaxControlToolkit.ModalPopupExtender
    Protected WithEvents lblEmployee_Bal As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblVL0 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPnVL As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblSL0 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPnSL As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblML0 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPnML As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPL0 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPnPL As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblSPL0 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblPnSPL As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnCloseBalancePopUp As Global.System.Web.UI.WebControls.Button
    Protected WithEvents panBalances As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents btnOkPromptMsgfromModal As Global.System.Web.UI.WebControls.Button
    Protected WithEvents ModalMsgPopup As Global.AjaxControlToolkit.ModalPopupExtender
    Protected WithEvents lblHeader As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lblMsg As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnModalMsgPopupOk As Global.System.Web.UI.WebControls.Button
    Protected WithEvents panModalMsgPopup As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents UpdatePanel As Global.System.Web.UI.UpdatePanel
    Protected WithEvents btnShowFile As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lblFileName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnCloseView As Global.System.Web.UI.WebControls.LinkButton
    Protected WithEvents panViewPDF As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents ViewPDFPopUp As Global.AjaxControlToolkit.ModalPopupExtender
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Connection settings kept per page instance; they are not persisted across postbacks, so each
    ''' request must set them before connecting.
    ''' </summary>
    Private gServerName As String
    Private gDatabaseName As String
    Private gConnectstr As String

    ''' <summary>
    ''' Shared error handler meant to be called from a Catch block. It reads the Visual Basic Err
    ''' object, which the runtime fills from the caught exception, instead of taking the exception
    ''' as a parameter.
    ''' </summary>
    Protected Sub CatchErrors()
        ' The Try with an empty Catch keeps a failure while redirecting or alerting from reaching
        ' the caller as a second error.
        Try

            ' A missing "Logged" entry means the session has lapsed or the user never signed in;
            ' setting "expired" lets the login page tell why the user arrived.
            If Session("Logged") Is Nothing Then
                Session("expired") = "1"
                Response.Redirect("~/Login.aspx")
            Else
                ' Example: a failure with Err.Number 5 and description "Timeout" gives the message
                ' "Timeout at error number : 5".
                SendAlert("Error", Err.Description + " at error number : " + Err.Number.ToString(), "warning")
            End If
            Exit Sub
        Catch ex As Exception
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Builds an OLE DB connection string for SQL Server and opens dbConn with client-side cursors.
    ''' </summary>
    Private Sub SQLServerConnect()

        Try

            ' The database name serves as both the login User ID and the Initial Catalog, and the
            ' password comes from the "eLeave" session entry, so that entry must be set before
            ' connecting.
            gConnectstr = "Provider=SQLOLEDB.1" & _
                        ";Password=" & Session("eLeave") & _
                            ";Persist Security Info=True" & _
                            ";User ID=" & gDatabaseName & _
                            ";Initial Catalog=" & gDatabaseName & _
                            ";Data Source=" & gServerName

            ' Commands on this connection may run up to 300 seconds before timing out.
            dbConn.CommandTimeout = 300
            ' Cursor location must be set before Open to take effect; client-side cursors give
            ' recordsets that report RecordCount and can be used after disconnecting.
            dbConn.CursorLocation = CursorLocationEnum.adUseClient
            dbConn.ConnectionString = gConnectstr
            dbConn.Open()

        Catch ex As Exception
            ' Failures, including those on a lapsed session, go through CatchErrors and are not
            ' rethrown, so callers continue with dbConn possibly not open.
            CatchErrors()
        End Try

    End Sub

End Class

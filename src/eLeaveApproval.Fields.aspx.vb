' Declares per-request state for the eLeaveApproval page: an ADODB connection, a block of integer
' positions numbered 0 through 25, working counters and lists, and a signature folder path
' resolved when the page object is built.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Net.Mail
Imports System.Object
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.SessionState
Imports ADODB

Partial Public Class eLeaveApproval
    Inherits System.Web.UI.Page

    Dim dbConn As New ADODB.Connection
    ''' <summary>
    ''' Positions run consecutively from 0 to 25 with no gaps or repeats, so no two names share a
    ''' position.
    ''' </summary>
    Dim gLblEmpFull As Integer = 0
    Dim gLblDateFiled As Integer = 1
    Dim gLblDays As Integer = 2
    Dim gLblLeaveType As Integer = 3
    Dim gLblStatus As Integer = 4
    Dim gEmpFull As Integer = 5
    Dim gDateFiled As Integer = 6
    Dim gCode As Integer = 7
    Dim gFrom As Integer = 8
    Dim gTo As Integer = 9
    Dim gDays As Integer = 10
    Dim gLeaveType As Integer = 11
    Dim gReason As Integer = 12
    Dim gStatus As Integer = 13
    Dim gAu As Integer = 14
    Dim gDn As Integer = 15
    Dim gID As Integer = 16
    Dim gEmpCode As Integer = 17
    Dim gApproved As Integer = 18
    Dim gDisapproved As Integer = 19
    Dim gCancelled As Integer = 20
    Dim gAttachment As Integer = 21
    Dim gOfficer As Integer = 22
    Dim gOfficer2 As Integer = 23
    Dim gBiocode As Integer = 24
    Dim gEndorsed As Integer = 25

    Dim WorkDays As New ArrayList
    Dim MgrRemarks As Integer = 0
    Dim SupvisorRemarks As Integer = 0
    Dim Cancelled As Integer = 0
    Dim Shift As Integer = 0
    Dim ShiftD As Integer = 0
    ''' <summary>
    ''' As a field initializer this runs during construction, so HttpContext.Current must be
    ''' non-null whenever an instance is created; the result is the site root's physical path
    ''' followed by \images\Signature.
    ''' </summary>
    Dim SystemDirectory As String = HttpContext.Current.Server.MapPath("~") & "\images\Signature"
    Dim dOneMB As Decimal = 1024
    Dim dTwoMB As Decimal = 2048

    ''' <summary>
    ''' Each page object gets new instances, and ASP.NET builds a page object per request, so dt and
    ''' arrHeader start empty on every request.
    ''' </summary>
    Dim dt As New DataTable
    Dim arrHeader As New ArrayList

    Public Sub New()
    End Sub

End Class

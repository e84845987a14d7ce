Imports System.Data.OleDb
Imports System.Drawing
Imports System.Math

Partial Public Class eLeaveApproval
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''lblEmpName control.
    '''</summary>
    Protected WithEvents lblEmpName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnChangePass control.
    '''</summary>
    Protected WithEvents btnChangePass As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''WelcomeNote control.
    '''</summary>
    Protected WithEvents WelcomeNote As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''a_Home control.
    '''</summary>
    Protected WithEvents a_Home As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''li_home control.
    '''</summary>
    Protected WithEvents li_home As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''a_Profile control.
    '''</summary>
    Protected WithEvents a_Profile As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''btnLeave control.
    '''</summary>
    Protected WithEvents btnLeave As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnamend control.
    '''</summary>
    Protected WithEvents btnamend As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''li_myprofile control.
    '''</summary>
    Protected WithEvents li_myprofile As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblOfficerMainNotif control.
    '''</summary>
    Protected WithEvents lblOfficerMainNotif As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnForApproval control.
    '''</summary>
    Protected WithEvents btnForApproval As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''leaveapps control.
    '''</summary>
    Protected WithEvents leaveapps As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''glpOfficer1Notif control.
    '''</summary>
    Protected WithEvents glpOfficer1Notif As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblOfficer1Notif control.
    '''</summary>
    Protected WithEvents lblOfficer1Notif As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divOfficer1Notif control.
    '''</summary>
    Protected WithEvents divOfficer1Notif As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnApproveLeave control.
    '''</summary>
    Protected WithEvents btnApproveLeave As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''glpOfficer1Notif_Amend control.
    '''</summary>
    Protected WithEvents glpOfficer1Notif_Amend As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblOfficer1Notif_Amend control.
    '''</summary>
    Protected WithEvents lblOfficer1Notif_Amend As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divOfficer1Notif_Amend control.
    '''</summary>
    Protected WithEvents divOfficer1Notif_Amend As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnApproveAmendment control.
    '''</summary>
    Protected WithEvents btnApproveAmendment As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''leaveappsdivider control.
    '''</summary>
    Protected WithEvents leaveappsdivider As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''leaveendorse control.
    '''</summary>
    Protected WithEvents leaveendorse As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''glpOfficer2Notif control.
    '''</summary>
    Protected WithEvents glpOfficer2Notif As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblOfficer2Notif control.
    '''</summary>
    Protected WithEvents lblOfficer2Notif As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divOfficer2Notif control.
    '''</summary>
    Protected WithEvents divOfficer2Notif As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnApproveEndorsed control.
    '''</summary>
    Protected WithEvents btnApproveEndorsed As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''glpOfficer2Notif_Amend control.
    '''</summary>
    Protected WithEvents glpOfficer2Notif_Amend As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblOfficer2Notif_Amend control.
    '''</summary>
    Protected WithEvents lblOfficer2Notif_Amend As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divOfficer2Notif_Amend control.
    '''</summary>
    Protected WithEvents divOfficer2Notif_Amend As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnApproveEndorsedAmend control.
    '''</summary>
    Protected WithEvents btnApproveEndorsedAmend As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''leaveendorsedivider control.
    '''</summary>
    Protected WithEvents leaveendorsedivider As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''li_approve control.
    '''</summary>
    Protected WithEvents li_approve As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblHRMainNotif control.
    '''</summary>
    Protected WithEvents lblHRMainNotif As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnForChecking control.
    '''</summary>
    Protected WithEvents btnForChecking As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''glpHRNotif control.
    '''</summary>
    Protected WithEvents glpHRNotif As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblHRNotif control.
    '''</summary>
    Protected WithEvents lblHRNotif As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divHRNotif control.
    '''</summary>
    Protected WithEvents divHRNotif As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnChecking control.
    '''</summary>
    Protected WithEvents btnChecking As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''glpHRNotif_Amend control.
    '''</summary>
    Protected WithEvents glpHRNotif_Amend As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblHRNotif_Amend control.
    '''</summary>
    Protected WithEvents lblHRNotif_Amend As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divHRNotif_Amend control.
    '''</summary>
    Protected WithEvents divHRNotif_Amend As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnCheckamend control.
    '''</summary>
    Protected WithEvents btnCheckamend As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''li_check control.
    '''</summary>
    Protected WithEvents li_check As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnReports control.
    '''</summary>
    Protected WithEvents btnReports As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''li_reports control.
    '''</summary>
    Protected WithEvents li_reports As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnMaintenance control.
    '''</summary>
    Protected WithEvents btnMaintenance As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnEMLL control.
    '''</summary>
    Protected WithEvents btnEMLL As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnLeaveSetting control.
    '''</summary>
    Protected WithEvents btnLeaveSetting As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnOpenCancellation control.
    '''</summary>
    Protected WithEvents btnOpenCancellation As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''li_Maintenance control.
    '''</summary>
    Protected WithEvents li_Maintenance As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnLogoff control.
    '''</summary>
    Protected WithEvents btnLogoff As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''li_homeMobi control.
    '''</summary>
    Protected WithEvents li_homeMobi As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''li_myprofileMobi control.
    '''</summary>
    Protected WithEvents li_myprofileMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblOfficerMainNotifMobi control.
    '''</summary>
    Protected WithEvents lblOfficerMainNotifMobi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnForApprovalMobi control.
    '''</summary>
    Protected WithEvents btnForApprovalMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblOfficer1NotifMobi control.
    '''</summary>
    Protected WithEvents lblOfficer1NotifMobi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divOfficer1NotifMobi control.
    '''</summary>
    Protected WithEvents divOfficer1NotifMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnApproveLeaveMobi control.
    '''</summary>
    Protected WithEvents btnApproveLeaveMobi As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lblOfficer2NotifMobi control.
    '''</summary>
    Protected WithEvents lblOfficer2NotifMobi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divOfficer2NotifMobi control.
    '''</summary>
    Protected WithEvents divOfficer2NotifMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnApproveEndorsedMobi control.
    '''</summary>
    Protected WithEvents btnApproveEndorsedMobi As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lblHRMainNotifMobi control.
    '''</summary>
    Protected WithEvents lblHRMainNotifMobi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnForCheckingMobi control.
    '''</summary>
    Protected WithEvents btnForCheckingMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''glpHRNotifMobi control.
    '''</summary>
    Protected WithEvents glpHRNotifMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblHRNotifMobi control.
    '''</summary>
    Protected WithEvents lblHRNotifMobi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divHRNotifMobi control.
    '''</summary>
    Protected WithEvents divHRNotifMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnCheckingMobi control.
    '''</summary>
    Protected WithEvents btnCheckingMobi As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnReportsMobi control.
    '''</summary>
    Protected WithEvents btnReportsMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnForMaintenance control.
    '''</summary>
    Protected WithEvents btnForMaintenance As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnMobiEMLL control.
    '''</summary>
    Protected WithEvents btnMobiEMLL As Global.System.Web.UI.WebControls.LinkButton

    ''' <summary>
    ''' Each name in this list is typed String, not just the last one. They all start as Nothing,
    ''' not as an empty string, so code that reads one before it is assigned gets Nothing.
    ''' </summary>
    Dim gEmpName As String
    Dim gSuprCode As String
    Dim gSuprName As String
    Dim gSuprEmail As String
    ''' <summary>
    ''' The command fields start as Nothing. Calling a member on one before it is created raises a
    ''' NullReferenceException.
    ''' </summary>
    Dim mcommChangeStat As ADODB.Command
    Dim mcommUpdateDetailsChangeStat As ADODB.Command
    ''' <summary>
    ''' Both names on this line are ADODB.Command and start as Nothing, like the command fields
    ''' above.
    ''' </summary>
    Dim mcommLeaveChange, mcommLogsInsert As ADODB.Command

    ''' <summary>
    ''' These Const values are fixed when the page is built, and every read through a name uses the
    ''' same position. Changing one number moves every lookup that uses that name. The _C group is
    ''' 0, then 9 through 20 with no gaps, so positions 1 to 8 have no name in this group.
    ''' </summary>
    Const mintModify_C As Integer = 0, mintDate_C As Integer = 9, mintAuth_C As Integer = 10
    Const mintLeaveType_C As Integer = 11, mintReason_C As Integer = 12, mintTime_C As Integer = 13, mintDeduct_C As Integer = 14
    Const mintApprove1_C As Integer = 15, mintRowID_C As Integer = 16, mintEmpCode_C As Integer = 17, mintRemark1_C As Integer = 18
    Const mintRemark2_C As Integer = 19, mintRemark3_C As Integer = 20
    ''' <summary>
    ''' The _D group runs 0 through 5 with no gaps or repeats, so each name maps to exactly one
    ''' position. Adding a name in the middle means renumbering every name after it.
    ''' </summary>
    Const mintYourRemarks_D As Integer = 0, mintBiocode_D As Integer = 1, mintDate_D As Integer = 2, mintEmpRemark_D As Integer = 3
    Const mintSupRemark_D As Integer = 4, mintMngrRemark_D As Integer = 5
    ''' <summary>
    ''' The _E group starts at 1, not 0, and runs through 6, so position 0 has no name here. Code
    ''' that assumes this group is zero-based would be off by one.
    ''' </summary>
    Const mintFileName_E As Integer = 1, mintSize_E As Integer = 2, mintRowID_E As Integer = 3, mintBioCode_E As Integer = 4
    Const mintUploadDate_E As Integer = 5, mintRowIndex_E As Integer = 6
    ''' <summary>
    ''' RowIndex starts at 0 on every request. A value of 0 cannot be told apart from a real
    ''' first-row index without other state.
    ''' </summary>
    Dim RowIndex As Integer
    ''' <summary>
    ''' xDays is a Double starting at 0.0. Sums of fractional values in a Double can carry small
    ''' rounding errors, so exact equality tests on it may fail.
    ''' </summary>
    Dim xDays As Double
    ''' <summary>
    ''' The Atch group runs 0 through 8 with no gaps or repeats, split over two lines. Adding a name
    ''' means keeping the sequence unbroken, or two names would read the same position.
    ''' </summary>
    Const AtchView As Integer = 0, AtchBiocode As Integer = 1, AtchUploaddate As Integer = 2, AtchFileName As Integer = 3
    Const AtchSize As Integer = 4, AtchRowID As Integer = 5, AtchFrom As Integer = 6, AtchTo As Integer = 7, AtchRowIndex As Integer = 8
    ''' <summary>
    ''' dr starts as Nothing and holds one row at a time, so assigning a new row replaces the
    ''' reference to the previous one.
    ''' </summary>
    Dim dr As System.Data.DataRow
End Class

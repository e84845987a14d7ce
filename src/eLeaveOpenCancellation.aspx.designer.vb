Partial Public Class eLeaveOpenCancellation

    '''<summary>
    '''lblEmpName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblEmpName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnChangePass control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnChangePass As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''WelcomeNote control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents WelcomeNote As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''a_Home control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents a_Home As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''li_home control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents li_home As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''a_Profile control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents a_Profile As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''btnLeave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnLeave As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnamend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnamend As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''li_myprofile control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents li_myprofile As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblOfficerMainNotif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblOfficerMainNotif As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnForApproval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnForApproval As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''leaveapps control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents leaveapps As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''glpOfficer1Notif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents glpOfficer1Notif As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblOfficer1Notif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblOfficer1Notif As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divOfficer1Notif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divOfficer1Notif As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnApproveLeave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnApproveLeave As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''glpOfficer1Notif_Amend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents glpOfficer1Notif_Amend As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblOfficer1Notif_Amend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblOfficer1Notif_Amend As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divOfficer1Notif_Amend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divOfficer1Notif_Amend As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnApproveAmendment control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnApproveAmendment As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''leaveappsdivider control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents leaveappsdivider As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''leaveendorse control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents leaveendorse As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''glpOfficer2Notif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents glpOfficer2Notif As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblOfficer2Notif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblOfficer2Notif As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divOfficer2Notif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divOfficer2Notif As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnApproveEndorsed control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnApproveEndorsed As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''glpOfficer2Notif_Amend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents glpOfficer2Notif_Amend As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblOfficer2Notif_Amend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblOfficer2Notif_Amend As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divOfficer2Notif_Amend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divOfficer2Notif_Amend As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnApproveEndorsedAmend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnApproveEndorsedAmend As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''leaveendorsedivider control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents leaveendorsedivider As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''li_approve control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents li_approve As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblHRMainNotif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblHRMainNotif As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnForChecking control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnForChecking As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''glpHRNotif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents glpHRNotif As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblHRNotif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblHRNotif As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divHRNotif control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divHRNotif As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnChecking control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnChecking As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''glpHRNotif_Amend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents glpHRNotif_Amend As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblHRNotif_Amend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblHRNotif_Amend As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divHRNotif_Amend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divHRNotif_Amend As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnCheckamend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCheckamend As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''li_check control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents li_check As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnReports control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnReports As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''li_reports control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents li_reports As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnMaintenance control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnMaintenance As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnEMLL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnEMLL As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnLeaveSetting control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnLeaveSetting As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnOpenCancellation control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnOpenCancellation As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''li_Maintenance control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents li_Maintenance As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnLogoff control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnLogoff As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''li_homeMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents li_homeMobi As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''li_myprofileMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents li_myprofileMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblOfficerMainNotifMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblOfficerMainNotifMobi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnForApprovalMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnForApprovalMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblOfficer1NotifMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblOfficer1NotifMobi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divOfficer1NotifMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divOfficer1NotifMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnApproveLeaveMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnApproveLeaveMobi As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lblOfficer2NotifMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblOfficer2NotifMobi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divOfficer2NotifMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divOfficer2NotifMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnApproveEndorsedMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnApproveEndorsedMobi As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lblHRMainNotifMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblHRMainNotifMobi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnForCheckingMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnForCheckingMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''glpHRNotifMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents glpHRNotifMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblHRNotifMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblHRNotifMobi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''divHRNotifMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divHRNotifMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnCheckingMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCheckingMobi As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnReportsMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnReportsMobi As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnForMaintenance control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnForMaintenance As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnMobiEMLL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnMobiEMLL As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnMobiLeaveSetting control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnMobiLeaveSetting As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnMobiOpenCancellation control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnMobiOpenCancellation As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnLogoffMobi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnLogoffMobi As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ScriptManager1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''drpOpenedCancellationEmployees control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpOpenedCancellationEmployees As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpStatus As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''drpPageSize control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpPageSize As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cmdFilters control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdFilters As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''cmdDelete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdDelete As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''btnAddFiledLeave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnAddFiledLeave As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''grdOpenedCancellation control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdOpenedCancellation As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''panLeave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panLeave As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''divbtnAdd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divbtnAdd As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''panOpenCancellation control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panOpenCancellation As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lbltitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbltitle As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''cmbCompanies control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmbCompanies As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cmbFiledEmployees control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmbFiledEmployees As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cmbFiledLeaveType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmbFiledLeaveType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txtFiledFrom control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFiledFrom As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtFiledTo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFiledTo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cmdModalFilter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdModalFilter As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''grdOpenCancellation control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdOpenCancellation As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''btnProceed control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnProceed As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnClose control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnClose As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lblConfHeader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblConfHeader As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblConfirmation control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblConfirmation As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtCancelRemarks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCancelRemarks As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblCancelRemarks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCancelRemarks As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lnkOpenCancellation control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkOpenCancellation As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lnkOpenConfClose control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkOpenConfClose As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lnkOpenedContinue control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkOpenedContinue As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lnkOpenedConfClose control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkOpenedConfClose As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class

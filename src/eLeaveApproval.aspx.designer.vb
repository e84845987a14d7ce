Option Strict On
Option Explicit On

Partial Public Class eLeaveApproval
    Inherits System.Web.UI.Page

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
    '''ToolkitScriptManager1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ToolkitScriptManager1 As Global.AjaxControlToolkit.ToolkitScriptManager

    '''<summary>
    '''cmbEmployees control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmbEmployees As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cmbStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmbStatus As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''cmdFilters control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cmdFilters As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Label12 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Label12 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''grdApproval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdApproval As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''panel3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panel3 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''panAddNew control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents panAddNew As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''lblviewEmpName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblviewEmpName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblLegendVL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLegendVL As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dvLegendVL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dvLegendVL As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblLegendSL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLegendSL As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dvLegendSL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dvLegendSL As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblLegendML control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLegendML As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dvLegendML control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dvLegendML As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblLegendSPL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLegendSPL As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dvLegendSPL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dvLegendSPL As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblLegendEL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLegendEL As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dvLegendEL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dvLegendEL As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblLegendNEL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLegendNEL As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dvLegendNEL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dvLegendNEL As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblLegendMCW control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLegendMCW As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dvLegendMCW control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dvLegendMCW As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblLegendUT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLegendUT As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dvLegendUT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dvLegendUT As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblLegendEMLL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLegendEMLL As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dvLegendEMLL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dvLegendEMLL As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblLegendPL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLegendPL As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dvLegendPL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dvLegendPL As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''txtviewLeaveType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtviewLeaveType As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtviewDateFiled control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtviewDateFiled As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtviewDateFrom control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtviewDateFrom As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtviewDateTo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtviewDateTo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtviewNoOfDays control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtviewNoOfDays As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnApprove control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnApprove As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnDisapprove control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnDisapprove As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''spanVL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents spanVL As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblVL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblVL As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''spanSL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents spanSL As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblSL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSL As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''spanML control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents spanML As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblML control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblML As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''spanPL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents spanPL As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblPL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblPL As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''spanSPL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents spanSPL As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblSPL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSPL As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''spanEMLL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents spanEMLL As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblEMLL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblEMLL As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''spanMCW control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents spanMCW As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblMCW control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblMCW As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtFiledLeaveType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFiledLeaveType As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''drpFiledLeaveType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpFiledLeaveType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblLateFiling control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLateFiling As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblerrTypesOfLeaves control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblerrTypesOfLeaves As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblNoRemainingBalance control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblNoRemainingBalance As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''txtFiledDateFrom control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFiledDateFrom As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtFiledDateTo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFiledDateTo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtFiledTime control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFiledTime As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''UpdateProgress1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdateProgress1 As Global.System.Web.UI.UpdateProgress

    '''<summary>
    '''lblFiledLabeling control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblFiledLabeling As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''drpFiledApproved control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpFiledApproved As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''lblerrApprove control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblerrApprove As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblFiledStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblFiledStatus As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''drpfiledAuthorize control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpfiledAuthorize As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''spanAuthCheck control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents spanAuthCheck As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''txtFiledDays control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFiledDays As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtChargeToVL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtChargeToVL As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''dvChargeToVL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dvChargeToVL As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''uPanel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents uPanel As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''txtFiledReason control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFiledReason As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtFiledEmployee control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFiledEmployee As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtFiledSupervisor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFiledSupervisor As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblSupRemarks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblSupRemarks As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''dvFiledAuthorized control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dvFiledAuthorized As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblFiledAuthorize2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblFiledAuthorize2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''drpfiledAuthorize2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents drpfiledAuthorize2 As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''dvfileSupervisor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dvfileSupervisor As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''txtFiledManager control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtFiledManager As Global.System.Web.UI.WebControls.TextBox

End Class

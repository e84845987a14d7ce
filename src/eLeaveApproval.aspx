<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="eLeaveApproval.aspx.vb" Inherits="eLeaveApproval" EnableEventValidation="false" ValidateRequest="false" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>eLeave - Approval</title>
    <meta name="viewport" content="width=device-width, initial-scale=1" />
    <link rel="stylesheet" href="js/lib/bootstrap/css/bootstrap.min.css" />
    <script src="js/lib/jquery.min.js"></script>
    <script src="js/lib/bootstrap/js/bootstrap.min.js"></script>
    <script src="js/eleave.js"></script>
    <style>
        body { padding-top: 60px; }
        .tcell-center { text-align: center; }
        .modalBackground { background-color: #000; opacity: 0.5; }
        .popup { background: #fff; border: 1px solid #ccc; padding: 15px; min-width: 320px; }
        #panEmailMsg { position: fixed; top: 70px; left: 50%; transform: translateX(-50%); z-index: 1060; background: #fff; border: 1px solid #ccc; padding: 15px; max-height: 85%; overflow: auto; width: 760px; }
        .Disabled { pointer-events: none; opacity: 0.6; }
    </style>
</head>
<body>
<form id="form1" runat="server" enctype="multipart/form-data">
    <ajaxToolkit:ToolkitScriptManager ID="ToolkitScriptManager1" runat="server" />

    <nav class="navbar navbar-default navbar-fixed-top">
        <div class="container-fluid">
            <div class="navbar-header">
                <span class="navbar-brand">eLeave</span>
            </div>
            <ul class="nav navbar-nav hidden-xs">
                <li class="dropdown">
                    <a href="#" class="dropdown-toggle" data-toggle="dropdown">My Leave <span class="caret"></span></a>
                    <ul class="dropdown-menu">
                        <li><asp:LinkButton ID="btnLeave" runat="server" Text="File Leave" /></li>
                        <li><asp:LinkButton ID="btnamend" runat="server" Text="Amend Leave" /></li>
                    </ul>
                </li>
                <li id="li_approve" runat="server" class="dropdown">
                    <asp:LinkButton ID="btnForApproval" runat="server" CssClass="dropdown-toggle" data-toggle="dropdown" OnClientClick="return false;" />
                    <asp:Label ID="lblOfficerMainNotif" runat="server" CssClass="badge" Visible="false" />
                    <ul class="dropdown-menu">
                        <li id="leaveapps" runat="server" class="dropdown-header">Leave applications</li>
                        <li><asp:LinkButton ID="btnApproveLeave" runat="server" Text="For Approval" />
                            <div id="divOfficer1Notif" runat="server" style="display:inline"><asp:Label ID="lblOfficer1Notif" runat="server" CssClass="badge" /></div></li>
                        <li><asp:LinkButton ID="btnApproveAmendment" runat="server" Text="Amendments for Approval" />
                            <div id="divOfficer1Notif_Amend" runat="server" style="display:inline" visible="false"><asp:Label ID="lblOfficer1Notif_Amend" runat="server" CssClass="badge" /></div></li>
                        <li id="leaveappsdivider" runat="server" class="divider"></li>
                        <li id="leaveendorse" runat="server" class="dropdown-header">Endorsements</li>
                        <li><asp:LinkButton ID="btnApproveEndorsed" runat="server" Text="For Endorsement" />
                            <div id="divOfficer2Notif" runat="server" style="display:inline"><asp:Label ID="lblOfficer2Notif" runat="server" CssClass="badge" /></div></li>
                        <li><asp:LinkButton ID="btnApproveEndorsedAmend" runat="server" Text="Amendments for Endorsement" />
                            <div id="divOfficer2Notif_Amend" runat="server" style="display:inline" visible="false"><asp:Label ID="lblOfficer2Notif_Amend" runat="server" CssClass="badge" /></div></li>
                        <li id="leaveendorsedivider" runat="server" class="divider"></li>
                    </ul>
                </li>
                <li id="li_check" runat="server" class="dropdown">
                    <asp:LinkButton ID="btnForChecking" runat="server" CssClass="dropdown-toggle" data-toggle="dropdown" OnClientClick="return false;" Text="HR Checking" />
                    <asp:Label ID="lblHRMainNotif" runat="server" CssClass="badge" Visible="false" />
                    <ul class="dropdown-menu">
                        <li><asp:LinkButton ID="btnChecking" runat="server" Text="Leave Checking" />
                            <div id="divHRNotif" runat="server" style="display:inline"><asp:Label ID="lblHRNotif" runat="server" CssClass="badge" /></div></li>
                        <li><asp:LinkButton ID="btnCheckamend" runat="server" Text="Amendment Checking" />
                            <div id="divHRNotif_Amend" runat="server" style="display:inline" visible="false"><asp:Label ID="lblHRNotif_Amend" runat="server" CssClass="badge" /></div></li>
                    </ul>
                </li>
                <li><asp:LinkButton ID="btnReports" runat="server" Text="Reports" /></li>
                <li id="li_Maintenance" runat="server" class="dropdown">
                    <a href="#" class="dropdown-toggle" data-toggle="dropdown">Maintenance <span class="caret"></span></a>
                    <ul class="dropdown-menu">
                        <li><asp:LinkButton ID="btnEMLL" runat="server" Text="EMLL" /></li>
                        <li><asp:LinkButton ID="btnLeaveSetting" runat="server" Text="Leave Setting" /></li>
                        <li><asp:LinkButton ID="btnOpenCancellation" runat="server" Text="Open Cancellation" OnClick="btnOpenCancellation_Click" /></li>
                    </ul>
                </li>
            </ul>
            <ul class="nav navbar-nav visible-xs">
                <li id="btnForApprovalMobi" runat="server">
                    <asp:Label ID="lblOfficerMainNotifMobi" runat="server" CssClass="badge" Visible="false" />
                    <asp:LinkButton ID="btnApproveLeaveMobi" runat="server" Text="For Approval" OnClick="btnApproveLeave_Click" />
                    <div id="divOfficer1NotifMobi" runat="server" style="display:inline"><asp:Label ID="lblOfficer1NotifMobi" runat="server" CssClass="badge" /></div>
                    <asp:LinkButton ID="btnApproveEndorsedMobi" runat="server" Text="For Endorsement" OnClick="btnApproveEndorsed_Click" />
                    <div id="divOfficer2NotifMobi" runat="server" style="display:inline"><asp:Label ID="lblOfficer2NotifMobi" runat="server" CssClass="badge" /></div>
                </li>
                <li id="btnForCheckingMobi" runat="server">
                    <asp:Label ID="lblHRMainNotifMobi" runat="server" CssClass="badge" Visible="false" />
                    <asp:LinkButton ID="btnCheckingMobi" runat="server" Text="Leave Checking" OnClick="btnChecking_Click" />
                    <div id="divHRNotifMobi" runat="server" style="display:inline"><asp:Label ID="lblHRNotifMobi" runat="server" CssClass="badge" /></div>
                </li>
                <li id="btnReportsMobi" runat="server"><a href="#">Reports</a></li>
                <li id="btnForMaintenance" runat="server"><asp:LinkButton ID="btnMobiOpenCancellation" runat="server" Text="Open Cancellation" OnClick="btnOpenCancellation_Click" /></li>
            </ul>
            <ul class="nav navbar-nav navbar-right">
                <li><p class="navbar-text"><asp:Label ID="lblEmpName" runat="server" /></p></li>
                <li><asp:LinkButton ID="btnLogoff" runat="server" Text="Log off" /></li>
            </ul>
        </div>
    </nav>

    <div class="container-fluid">
        <div class="form-inline" style="margin-bottom: 10px;">
            <label>Employee</label> <asp:DropDownList ID="cmbEmployees" runat="server" CssClass="form-control" />
            <label>Status</label> <asp:DropDownList ID="cmbStatus" runat="server" CssClass="form-control" />
            <asp:LinkButton ID="cmdFilters" runat="server" CssClass="btn btn-default" Text="Filter" />
        </div>
        <asp:GridView ID="grdApproval" runat="server" AutoGenerateColumns="false" AllowSorting="true" AllowPaging="true" PageSize="5"
            CssClass="table table-bordered table-hover" EmptyDataText="No leave applications.">
            <Columns>
                        <asp:BoundField DataField="Employee" HeaderText="Employee" SortExpression="Employee" />
                        <asp:BoundField DataField="Date Filed" HeaderText="Date Filed" SortExpression="Date Filed" />
                        <asp:BoundField DataField="No. of Days" HeaderText="No. of Days" SortExpression="No. of Days" />
                        <asp:BoundField DataField="Leave Type" HeaderText="Leave Type" SortExpression="Leave Type" />
                        <asp:BoundField DataField="Leave Status" HeaderText="Leave Status" SortExpression="Leave Status" />
                        <asp:BoundField DataField="EmpFull" HeaderText="EmpFull" />
                        <asp:BoundField DataField="DateFiled" HeaderText="DateFiled" />
                        <asp:BoundField DataField="Code" HeaderText="Code" />
                        <asp:BoundField DataField="From" HeaderText="From" />
                        <asp:BoundField DataField="To" HeaderText="To" />
                        <asp:BoundField DataField="Days" HeaderText="Days" />
                        <asp:BoundField DataField="LeaveType" HeaderText="LeaveType" />
                        <asp:BoundField DataField="Reason" HeaderText="Reason" />
                        <asp:BoundField DataField="status" HeaderText="status" />
                        <asp:BoundField DataField="Au" HeaderText="Au" />
                        <asp:BoundField DataField="Dn" HeaderText="Dn" />
                        <asp:BoundField DataField="rowid" HeaderText="rowid" />
                        <asp:BoundField DataField="EmpCode" HeaderText="EmpCode" />
                        <asp:BoundField DataField="Approved" HeaderText="Approved" />
                        <asp:BoundField DataField="Disapproved" HeaderText="Disapproved" />
                        <asp:BoundField DataField="cancelled" HeaderText="cancelled" />
                        <asp:BoundField DataField="Attachment" HeaderText="Attachment" />
                        <asp:BoundField DataField="Officer" HeaderText="Officer" />
                        <asp:BoundField DataField="Officer2" HeaderText="Officer2" />
                        <asp:BoundField DataField="Biocode" HeaderText="Biocode" />
                        <asp:BoundField DataField="Endorsed" HeaderText="Endorsed" />
                <asp:TemplateField>
                    <ItemTemplate>
                        <asp:ImageButton ID="showhide" runat="server" CommandArgument="Show" OnClick="grdLeaveDetails2" ImageUrl="~/Icons/plus.png" OnClientClick="event.stopPropagation();" ToolTip="Leave dates" />
                        <asp:Panel ID="pnlgrdViewDetails2" runat="server" Visible="false" onclick="event.stopPropagation();">
                            <asp:GridView ID="grdLeaveDetails2" runat="server" AutoGenerateColumns="false" OnRowDataBound="grdLeaveDetails2_RowDataBound"
                                OnRowCommand="grdLeaveDetails2_RowCommand" CssClass="table table-condensed">
                                <Columns>
                                    <asp:TemplateField><ItemTemplate><asp:LinkButton ID="btnTransfer" runat="server" CommandName="TransferDate" Text="Transfer" ToolTip="Transfer this date" /></ItemTemplate></asp:TemplateField>
                                    <asp:BoundField DataField="Approve" HeaderText="Approve" />
                                    <asp:BoundField DataField="Date" HeaderText="Date" />
                                    <asp:BoundField DataField="LeaveConsumed" HeaderText="LeaveConsumed" />
                                    <asp:BoundField DataField="Deduct" HeaderText="Deduct" />
                                    <asp:BoundField DataField="Time" HeaderText="Time" />
                                    <asp:BoundField DataField="Reason" HeaderText="Reason" />
                                    <asp:BoundField DataField="Employee Remarks" HeaderText="Employee Remarks" />
                                    <asp:BoundField DataField="ChargeToVL" HeaderText="ChargeToVL" />
                                    <asp:BoundField DataField="Supervisor Remarks" HeaderText="Supervisor Remarks" />
                                    <asp:BoundField DataField="Authorize" HeaderText="Authorize" />
                                    <asp:BoundField DataField="Authorize2" HeaderText="Authorize2" />
                                    <asp:BoundField DataField="Manager Remarks" HeaderText="Manager Remarks" />
                                    <asp:BoundField DataField="Leave" HeaderText="Leave" />
                                    <asp:BoundField DataField="Shift" HeaderText="Shift" />
                                </Columns>
                            </asp:GridView>
                        </asp:Panel>
                    </ItemTemplate>
                </asp:TemplateField>
            </Columns>
        </asp:GridView>
    </div>

    <!-- The request: edit modal -->
    <div class="modal fade" id="modEditLeave" tabindex="-1" role="dialog">
        <div class="modal-dialog modal-lg" role="document">
            <div class="modal-content">
                <div class="modal-header">
                    <button type="button" class="close" data-dismiss="modal">&times;</button>
                    <h4 class="modal-title"><asp:Label ID="lblviewEmpName" runat="server" /></h4>
                </div>
                <asp:Panel ID="panAddNew" runat="server" CssClass="modal-body">
                    <div class="row">
                        <div class="col-sm-8">
                            Legends:
                            <span id="dvLegendVL" runat="server" visible="false" class="label label-primary">VL - Vacation</span>
                            <span id="dvLegendSL" runat="server" visible="false" class="label label-info">SL - Sick</span>
                            <span id="dvLegendML" runat="server" visible="false" class="label label-default">ML - Maternity</span>
                            <span id="dvLegendSPL" runat="server" visible="false" class="label label-default">SPL - Solo Parent</span>
                            <span id="dvLegendEL" runat="server" visible="false" class="label label-warning">EL - Emergency</span>
                            <span id="dvLegendNEL" runat="server" visible="false" class="label label-default">NEL - Non-Emergency</span>
                            <span id="dvLegendMCW" runat="server" visible="false" class="label label-default">MCW - Magna Carta</span>
                            <span id="dvLegendUT" runat="server" visible="false" class="label label-default">UT - Undertime</span>
                            <span id="dvLegendEMLL" runat="server" visible="false" class="label label-default">EMLL - Extended Maternity</span>
                            <span id="dvLegendPL" runat="server" visible="false" class="label label-default">PL - Paternity</span>
                        </div>
                        <div class="col-sm-4">
                            Balances: VL <asp:Label ID="lblVL" runat="server" /> SL <asp:Label ID="lblSL" runat="server" />
                            <span id="spanML" runat="server" visible="false">ML</span> <asp:Label ID="lblML" runat="server" Visible="false" />
                            <span id="spanPL" runat="server" visible="false">PL</span> <asp:Label ID="lblPL" runat="server" Visible="false" />
                            <span id="spanSPL" runat="server" visible="false">SPL</span> <asp:Label ID="lblSPL" runat="server" Visible="false" />
                            <span id="spanEMLL" runat="server" visible="false">EMLL</span> <asp:Label ID="lblEMLL" runat="server" Visible="false" />
                            <span id="spanMCW" runat="server" visible="false">MCW</span> <asp:Label ID="lblMCW" runat="server" Visible="false" />
                        </div>
                    </div>
                    <div class="row">
                        <div class="col-sm-3"><label>Leave Type</label>
                            <asp:TextBox ID="txtFiledLeaveType" runat="server" CssClass="form-control" />
                            <asp:DropDownList ID="drpFiledLeaveType" runat="server" CssClass="form-control" Visible="false">
                                <asp:ListItem>VL</asp:ListItem><asp:ListItem>SL</asp:ListItem><asp:ListItem>EL</asp:ListItem><asp:ListItem>EMLL</asp:ListItem>
                            </asp:DropDownList>
                            <span id="lblNoRemainingBalance" runat="server" visible="false" class="text-danger">No remaining balance.</span>
                        </div>
                        <div class="col-sm-3"><label>From</label><asp:TextBox ID="txtFiledDateFrom" runat="server" CssClass="form-control" ReadOnly="true" /></div>
                        <div class="col-sm-3"><label>To</label><asp:TextBox ID="txtFiledDateTo" runat="server" CssClass="form-control" ReadOnly="true" /></div>
                        <div class="col-sm-3"><label>Time</label><asp:TextBox ID="txtFiledTime" runat="server" CssClass="form-control" ReadOnly="true" /></div>
                    </div>
                    <div class="row">
                        <div class="col-sm-3"><label><asp:Label ID="lblFiledLabeling" runat="server" Text="Approved/Disapproved" /></label>
                            <asp:DropDownList ID="drpFiledApproved" runat="server" CssClass="form-control" AutoPostBack="true" OnSelectedIndexChanged="drpFiledApproved_OnSelectedIndexChanged">
                                <asp:ListItem>Disapproved</asp:ListItem><asp:ListItem>Approved</asp:ListItem><asp:ListItem></asp:ListItem>
                            </asp:DropDownList>
                            <asp:Label ID="lblFiledStatus" runat="server" Visible="false" />
                            <asp:UpdatePanel ID="UpdatePanel1" runat="server" UpdateMode="Conditional"><ContentTemplate>
                                <span id="lblerrApprove" runat="server" visible="false" class="text-danger">Please choose approved or disapproved.</span>
                                <span id="spanAuthCheck" runat="server" visible="false" class="text-danger">Please choose the authorization.</span>
                            </ContentTemplate></asp:UpdatePanel>
                        </div>
                        <div id="dvFiledAuthorized" runat="server" class="col-sm-3"><label>Authorized</label>
                            <asp:DropDownList ID="drpfiledAuthorize" runat="server" CssClass="form-control" AutoPostBack="true" OnSelectedIndexChanged="DropDown_OnSelectedIndexChanged">
                                <asp:ListItem Value=""></asp:ListItem><asp:ListItem>No</asp:ListItem><asp:ListItem>Yes</asp:ListItem>
                            </asp:DropDownList>
                        </div>
                        <div class="col-sm-3"><asp:Label ID="lblFiledAuthorize2" runat="server" Text="Authorized (supervisor)" />
                            <asp:DropDownList ID="drpfiledAuthorize2" runat="server" CssClass="form-control" Enabled="false">
                                <asp:ListItem Value=""></asp:ListItem><asp:ListItem>No</asp:ListItem><asp:ListItem>Yes</asp:ListItem>
                            </asp:DropDownList>
                        </div>
                        <div class="col-sm-3"><label>Days</label><asp:TextBox ID="txtFiledDays" runat="server" CssClass="form-control" ReadOnly="true" /></div>
                    </div>
                    <div class="row">
                        <div id="dvChargeToVL" runat="server" class="col-sm-3"><label>Charge to VL</label><asp:TextBox ID="txtChargeToVL" runat="server" CssClass="form-control" ReadOnly="true" /></div>
                        <div class="col-sm-9"><label>Reason</label><asp:TextBox ID="txtFiledReason" runat="server" CssClass="form-control" ReadOnly="true" /></div>
                    </div>
                    <label>Employee Remarks</label><asp:TextBox ID="txtFiledEmployee" runat="server" CssClass="form-control" ReadOnly="true" />
                    <div id="dvfileSupervisor" runat="server"><label>Supervisor Remarks</label>
                        <asp:TextBox ID="txtFiledSupervisor" runat="server" CssClass="form-control" TextMode="MultiLine" Rows="2" />
                        <span id="lblSupRemarks" runat="server" visible="false" class="text-danger">Remarks are required for a disapproval.</span>
                    </div>
                    <label>Manager Remarks</label>
                    <asp:TextBox ID="txtFiledManager" runat="server" CssClass="form-control" TextMode="MultiLine" Rows="2" />
                    <span id="lblMgrRemarks" runat="server" visible="false" class="text-danger">Remarks are required for a disapproval.</span>

                    <div id="dvattachments" runat="server" style="display:none"><label>Attachments</label>
                        <asp:GridView ID="grdLeaveDetails3" runat="server" AutoGenerateColumns="true" CssClass="table table-condensed"
                            OnRowDataBound="Attachments_RowDataBound" OnRowCommand="grdLeaveDetails3_RowCommand">
                            <Columns>
                                <asp:TemplateField><ItemTemplate><asp:Button ID="btnView" runat="server" CommandName="Viewing" Text="View" CssClass="btn btn-xs btn-default" /></ItemTemplate></asp:TemplateField>
                            </Columns>
                        </asp:GridView>
                    </div>

                    <div class="row">
                        <div id="dvFillerSignatures" runat="server" visible="false" class="col-sm-4">Filed by <asp:Label ID="lblFillerSignatures" runat="server" /><br /><asp:Image ID="ImgSignatureFiller" runat="server" Height="60" /></div>
                        <div id="dvEndorserSignatures" runat="server" visible="false" class="col-sm-4">Endorsed by <asp:Label ID="lblEndorserSignatures" runat="server" /><br /><asp:Image ID="ImgSignatureEndorsed" runat="server" Height="60" /></div>
                        <div id="dvApprovedSignatures" runat="server" visible="false" class="col-sm-4">Approved by <asp:Label ID="lblApproverSignatures" runat="server" /><br /><asp:Image ID="ImgSignatureApproved" runat="server" Height="60" /></div>
                    </div>

                    <div id="dvSignature" runat="server">
                        <label>Signature</label> (draw it, or upload a PNG of at most 2 MB)<br />
                        <canvas id="signaturePad" width="500" height="160" style="border: 1px solid #999; touch-action: none;"></canvas>
                        <button type="button" id="btnClearSignature" class="btn btn-xs btn-default">Clear</button>
                        <asp:FileUpload ID="SignatureUploader" runat="server" accept=".png" />
                        <span id="lblInvalidSignExtension" runat="server" visible="false" class="text-danger">Only .png files are accepted.</span>
                        <span id="lblLimitSignFileUpload" runat="server" visible="false" class="text-danger">The file is over 2 MB.</span>
                        <span id="lblReqSignFileUpload" runat="server" visible="false" class="text-danger">A signature is required.</span>
                        <asp:HiddenField ID="byteImgSignature" runat="server" />
                        <asp:Button ID="btnTESTSignature" runat="server" Text="Test signature" CssClass="btn btn-xs btn-default" />
                    </div>
                </asp:Panel>
                <div class="modal-footer">
                    <asp:Button ID="btnApprove" runat="server" Text="Approve" Visible="false" />
                    <asp:Button ID="btnDisapprove" runat="server" Text="Disapprove" Visible="false" />
                    <asp:Button ID="btnEditUpdate" runat="server" Text="Save" CssClass="btn btn-primary" />
                    <button type="button" class="btn btn-default" data-dismiss="modal">Close</button>
                </div>
            </div>
        </div>
    </div>

    <!-- The message panel: the leave status that is mailed, with OK and Close -->
    <asp:Panel ID="panEmailMsg" runat="server">
        <asp:Label ID="lblAddress" runat="server" /><br />
        <asp:Label ID="lblBody" runat="server" /><br />
        <asp:Label ID="lblReminder" runat="server" /><br />
        <div>
            <asp:TextBox ID="txtviewDateFiled" runat="server" ReadOnly="true" />
            <asp:TextBox ID="txtviewLeaveType" runat="server" ReadOnly="true" />
            <asp:TextBox ID="txtviewDateFrom" runat="server" ReadOnly="true" />
            <asp:TextBox ID="txtviewDateTo" runat="server" ReadOnly="true" />
            <asp:TextBox ID="txtviewNoOfDays" runat="server" ReadOnly="true" />
            <asp:TextBox ID="txtviewReason" runat="server" ReadOnly="true" />
            <asp:TextBox ID="txtviewEmpRemarks" runat="server" ReadOnly="true" />
            <div id="divImmOfficer" runat="server">Immediate officer</div>
        </div>
        <asp:Label ID="lblTransferFrom" runat="server" Text="From:" Visible="false" />
        <asp:GridView ID="grdLeaveApprove" runat="server" AutoGenerateColumns="true" CssClass="table table-condensed" />
        <asp:Label ID="lblTransferTo" runat="server" Text="To:" Visible="false" />
        <asp:GridView ID="grdLeaveApprove2" runat="server" AutoGenerateColumns="true" CssClass="table table-condensed" />
        <asp:GridView ID="grdLeaveApprove3" runat="server" AutoGenerateColumns="true" CssClass="table table-condensed" />
        <div id="EmailLeaveBalance" runat="server" style="display:none">
            VL <asp:Label ID="lblEmailVL" runat="server" /> SL <asp:Label ID="lblEmailSL" runat="server" />
            <span id="spanEmailML" runat="server" visible="false">ML</span> <asp:Label ID="lblEmailML" runat="server" Visible="false" />
            <span id="spanEmailPL" runat="server" visible="false">PL</span> <asp:Label ID="lblEmailPL" runat="server" Visible="false" />
            <span id="spanEmailSPL" runat="server" visible="false">SPL</span> <asp:Label ID="lblEmailSPL" runat="server" Visible="false" />
            <span id="spanEmailEMLL" runat="server" visible="false">EMLL</span> <asp:Label ID="lblEmailEMLL" runat="server" Visible="false" />
            <span id="spanEmailMCW" runat="server" visible="false">MCW</span> <asp:Label ID="lblEmailMCW" runat="server" Visible="false" />
        </div>
        <table id="tblNotice" runat="server"><tr><td><asp:Label ID="lblNotice" runat="server" Text="Please wait for the approval of your manager." /></td></tr></table>
        <asp:Label ID="lblBalanceMsg" runat="server" /><br />
        <div id="panLeaveStatus" runat="server">
            <asp:RadioButtonList ID="optAuth" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="YES">Authorized</asp:ListItem><asp:ListItem Value="NO">Unauthorized</asp:ListItem></asp:RadioButtonList>
            <asp:RadioButtonList ID="optDedn" runat="server" RepeatDirection="Horizontal"><asp:ListItem Value="YES">With deduction</asp:ListItem><asp:ListItem Value="NO">Without deduction</asp:ListItem></asp:RadioButtonList>
            <span id="spanRemarksCheck" runat="server" visible="false" class="text-danger">Remarks are required.</span>
        </div>
        <asp:Button ID="btnMsgOk" runat="server" Text="OK" CssClass="btn btn-primary" />
        <asp:Button ID="btnMsgClose" runat="server" Text="Close" CssClass="btn btn-default" />
    </asp:Panel>

    <!-- Transfer of a leave date -->
    <asp:Button ID="btnPanAddDate" runat="server" style="display:none" />
    <asp:Panel ID="panAddDate" runat="server" CssClass="popup" style="display:none">
        <div id="dAddFromDate" runat="server">From <asp:TextBox ID="txtAddDTFrom" runat="server" />
            <span id="lblReqAddFromDate" runat="server" visible="false" class="text-danger">Required.</span>
            <span id="lblErrAddFromDate" runat="server" visible="false" class="text-danger">Invalid date.</span></div>
        <div id="dAddToDate" runat="server">To <asp:TextBox ID="txtAddDTTo" runat="server" />
            <span id="lblReqAddToDate" runat="server" visible="false" class="text-danger">Required.</span>
            <span id="lblErrAddToDate" runat="server" visible="false" class="text-danger">Invalid date.</span>
            <span id="lblErrSat" runat="server" visible="false" class="text-danger">Not a working day.</span></div>
        <div id="dtrasferDate" runat="server">Transfer to <asp:TextBox ID="txtTransferDate" runat="server" placeholder="MM/DD/YYYY" />
            <span id="lblReqTransferToDate" runat="server" visible="false" class="text-danger">Please enter the new date.</span>
            <span id="lblInvalidTransferToDate" runat="server" visible="false" class="text-danger">Invalid date.</span>
            <span id="lblErrTransferSat" runat="server" visible="false" class="text-danger">The new date is not a working day.</span>
            <span id="lblerrTransferDateNEL" runat="server" visible="false" class="text-danger">NEL must be filed days ahead.</span>
            <span id="lblerrTransferDateVL" runat="server" visible="false" class="text-danger">VL must be filed days ahead.</span></div>
        <div id="dtransferNote" runat="server" class="small">The employee is told of the new date by mail.</div>
        <asp:Button ID="btnTransferDate" runat="server" Text="Transfer" CssClass="btn btn-primary" />
        <asp:Button ID="btnAddDateOK" runat="server" Text="OK" CssClass="btn btn-primary" />
        <asp:Button ID="btnAddDateCancel" runat="server" Text="Cancel" CssClass="btn btn-default" />
    </asp:Panel>
    <ajaxToolkit:ModalPopupExtender ID="AddDatePopup" runat="server" TargetControlID="btnPanAddDate" PopupControlID="panAddDate"
        BackgroundCssClass="modalBackground" CancelControlID="btnAddDateCancel" />

    <!-- An existing leave on the new date -->
    <div class="modal fade" id="modDuplicateLeave" tabindex="-1" role="dialog">
        <div class="modal-dialog" role="document"><div class="modal-content">
            <div class="modal-header"><h4 class="modal-title">Existing leave</h4></div>
            <div class="modal-body">
                <asp:Label ID="lblDupMsg" runat="server" />
                <asp:GridView ID="grdDupLeave" runat="server" AutoGenerateColumns="true" CssClass="table table-condensed" />
            </div>
            <div class="modal-footer"><button type="button" class="btn btn-default" data-dismiss="modal">Close</button></div>
        </div></div>
    </div>

    <!-- Message popup -->
    <asp:Button ID="btnOkPromptMsgfromModal" runat="server" style="display:none" />
    <asp:Panel ID="panModalMsgPopup" runat="server" CssClass="popup" style="display:none">
        <h4><asp:Label ID="lblHeader" runat="server" /></h4>
        <asp:Label ID="lblMsg" runat="server" />
        <asp:Button ID="btnModalMsgPopupOk" runat="server" Text="OK" CssClass="btn btn-primary" />
    </asp:Panel>
    <ajaxToolkit:ModalPopupExtender ID="ModalMsgPopup" runat="server" TargetControlID="btnOkPromptMsgfromModal" PopupControlID="panModalMsgPopup"
        BackgroundCssClass="modalBackground" />

    <!-- Attachment view -->
    <asp:Button ID="btnShowFile" runat="server" style="display:none" />
    <asp:Panel ID="panViewPDF" runat="server" CssClass="popup" style="display:none">
        <asp:Label ID="lblFileName" runat="server" Text="Attachment" />
        <asp:LinkButton ID="btnCloseView" runat="server" Text="Close" CssClass="btn btn-default" />
    </asp:Panel>
    <ajaxToolkit:ModalPopupExtender ID="ViewPDFPopUp" runat="server" TargetControlID="btnShowFile" PopupControlID="panViewPDF"
        BackgroundCssClass="modalBackground" CancelControlID="btnCloseView" />
</form>
</body>
</html>

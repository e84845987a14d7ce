<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="eLeaveOpenCancellation.aspx.vb" Inherits="eLeaveOpenCancellation" EnableEventValidation="false" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>eLeave - Open Cancellation</title>
    <meta name="viewport" content="width=device-width, initial-scale=1" />
    <link rel="stylesheet" href="js/lib/bootstrap/css/bootstrap.min.css" />
    <script src="js/lib/jquery.min.js"></script>
    <script src="js/lib/bootstrap/js/bootstrap.min.js"></script>
    <script src="js/eleave.js"></script>
    <style> body { padding-top: 60px; } </style>
    <script>
        // The header box of a grid ticks or clears every enabled box of its page.
        function selectAll(box) { $(box).closest('table').find('input[id*="cbSelect"]:enabled').prop('checked', box.checked); }
    </script>
</head>
<body>
<form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server" />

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
                <li class="dropdown">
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
        <h4>Opened cancellations</h4>
        <div class="form-inline" style="margin-bottom: 10px;">
            <label>Employee</label> <asp:DropDownList ID="drpOpenedCancellationEmployees" runat="server" CssClass="form-control" />
            <label>Status</label>
            <asp:DropDownList ID="drpStatus" runat="server" CssClass="form-control">
                <asp:ListItem>ALL</asp:ListItem><asp:ListItem>Open</asp:ListItem><asp:ListItem>Cancelled</asp:ListItem>
            </asp:DropDownList>
            <label>Rows</label>
            <asp:DropDownList ID="drpPageSize" runat="server" CssClass="form-control">
                <asp:ListItem>2</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem Selected="True">10</asp:ListItem><asp:ListItem>20</asp:ListItem>
            </asp:DropDownList>
            <asp:LinkButton ID="cmdFilters" runat="server" CssClass="btn btn-default" Text="Filter" />
            <asp:LinkButton ID="cmdDelete" runat="server" CssClass="btn btn-danger" Text="Delete" />
            <asp:LinkButton ID="btnAddFiledLeave" runat="server" CssClass="btn btn-primary" Text="Add" />
        </div>
        <asp:GridView ID="grdOpenedCancellation" runat="server" AutoGenerateColumns="true" AllowPaging="true" PageSize="10"
            CssClass="table table-bordered" EmptyDataText="No opened cancellations.">
            <Columns>
                <asp:TemplateField>
                    <HeaderTemplate><asp:CheckBox ID="cbSellectAll" runat="server" onclick="selectAll(this);" /></HeaderTemplate>
                    <ItemTemplate><asp:CheckBox ID="cbSelect" runat="server" /></ItemTemplate>
                </asp:TemplateField>
            </Columns>
        </asp:GridView>
    </div>

    <!-- Adding: filed leaves to open for cancellation -->
    <div class="modal fade" id="modAddRecord" tabindex="-1" role="dialog">
        <div class="modal-dialog modal-lg" role="document"><div class="modal-content">
            <div class="modal-header"><h4 class="modal-title">Open filed leaves for cancellation</h4></div>
            <div class="modal-body">
                <div class="row">
                    <div class="col-sm-4"><label>Company</label>
                        <asp:DropDownList ID="cmbCompanies" runat="server" CssClass="form-control" AutoPostBack="true" OnSelectedIndexChanged="cmbCompanies_SelectedIndexChanged" /></div>
                    <div class="col-sm-4"><label>Employee</label>
                        <asp:DropDownList ID="cmbFiledEmployees" runat="server" CssClass="form-control" AutoPostBack="true" OnSelectedIndexChanged="cmbFiledEmployees_SelectedIndexChanged" /></div>
                    <div class="col-sm-4"><label>Leave type</label>
                        <asp:DropDownList ID="cmbFiledLeaveType" runat="server" CssClass="form-control" AutoPostBack="true" OnSelectedIndexChanged="cmbFiledLeaveType_SelectedIndexChanged" /></div>
                </div>
                <div class="row">
                    <div class="col-sm-4"><label>From</label><asp:TextBox ID="txtFiledFrom" runat="server" CssClass="form-control" placeholder="MM/DD/YYYY" /></div>
                    <div class="col-sm-4"><label>To</label><asp:TextBox ID="txtFiledTo" runat="server" CssClass="form-control" placeholder="MM/DD/YYYY" /></div>
                    <div class="col-sm-4"><br /><asp:LinkButton ID="cmdModalFilter" runat="server" CssClass="btn btn-default" Text="Search" /></div>
                </div>
                <asp:GridView ID="grdOpenCancellation" runat="server" AutoGenerateColumns="true" AllowPaging="true" PageSize="10"
                    CssClass="table table-bordered" EmptyDataText="No filed leaves found.">
                    <Columns>
                        <asp:TemplateField>
                            <HeaderTemplate><asp:CheckBox ID="cbSellectAll" runat="server" onclick="selectAll(this);" /></HeaderTemplate>
                            <ItemTemplate><asp:CheckBox ID="cbSelect" runat="server" /></ItemTemplate>
                        </asp:TemplateField>
                    </Columns>
                </asp:GridView>
            </div>
            <div class="modal-footer">
                <asp:Button ID="btnProceed" runat="server" Text="Proceed" CssClass="btn btn-primary" Enabled="false" />
                <asp:Button ID="btnClose" runat="server" Text="Close" CssClass="btn btn-default" />
            </div>
        </div></div>
    </div>

    <!-- Confirmation: remarks for opening, or the deletion -->
    <div class="modal fade" id="modConfirmation" tabindex="-1" role="dialog">
        <div class="modal-dialog" role="document"><div class="modal-content">
            <div class="modal-header"><h4 class="modal-title">Confirmation</h4></div>
            <div class="modal-body">
                <asp:Label ID="lblConfirmation" runat="server" Text="Delete the ticked opened cancellations?" Visible="false" />
                <asp:TextBox ID="txtCancelRemarks" runat="server" CssClass="form-control" TextMode="MultiLine" Rows="3" placeholder="Remarks" />
                <span id="lblCancelRemarks" runat="server" visible="false" class="text-danger">Please enter the remarks.</span>
            </div>
            <div class="modal-footer">
                <asp:LinkButton ID="lnkOpenCancellation" runat="server" CssClass="btn btn-primary" Text="Open for cancellation" />
                <asp:LinkButton ID="lnkOpenConfClose" runat="server" CssClass="btn btn-default" Text="Back" />
                <asp:LinkButton ID="lnkOpenedContinue" runat="server" CssClass="btn btn-danger" Text="Delete" Visible="false" />
                <asp:LinkButton ID="lnkOpenedConfClose" runat="server" CssClass="btn btn-default" Text="Cancel" Visible="false" />
            </div>
        </div></div>
    </div>
</form>
</body>
</html>

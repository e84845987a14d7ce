<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="Login.aspx.vb" Inherits="Login" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>eLeave - Login</title>
    <meta name="viewport" content="width=device-width, initial-scale=1" />
    <link rel="stylesheet" href="js/lib/bootstrap/css/bootstrap.min.css" />
</head>
<body>
    <form id="form1" runat="server">
        <div class="container" style="max-width: 360px; margin-top: 80px;">
            <h3>eLeave</h3>
            <div class="form-group">
                <label for="txtBiocode">Biocode</label>
                <asp:TextBox ID="txtBiocode" runat="server" CssClass="form-control" MaxLength="5" />
            </div>
            <div class="form-group">
                <label for="txtPassword">Password</label>
                <asp:TextBox ID="txtPassword" runat="server" CssClass="form-control" TextMode="Password" />
            </div>
            <asp:Label ID="lblMessage" runat="server" CssClass="text-danger" Visible="false" />
            <asp:Button ID="btnLogin" runat="server" Text="Log in" CssClass="btn btn-primary btn-block" />
        </div>
    </form>
</body>
</html>

<%@ Control Language="C#" AutoEventWireup="false" Inherits="SYBEVAN.Modules.LogIn.ViewSYBEVAN_LogIn" %>
<%@ Register TagPrefix="dnn" Namespace="DotNetNuke.UI.UserControls" Assembly="DotNetNuke" %>
<%@ Register TagPrefix="dnn" Namespace="DotNetNuke.UI.WebControls" Assembly="DotNetNuke" %>
<asp:Literal ID="ltlLoginMsg" runat="server" Visible="false" />
<asp:Label ID="lbllogin" runat="server" />
<table id="LoginPanel" runat="server" class="login">
    <tr>
        <td><dnn:LabelControl ID="plUsername" runat="server" Text="User Name:" AssociatedControlID="txtUsername" /></td>
        <td><asp:TextBox ID="txtUsername" runat="server" /></td>
    </tr>
    <tr>
        <td><dnn:LabelControl ID="plPassword" runat="server" Text="Password:" AssociatedControlID="txtPassword" /></td>
        <td><asp:TextBox ID="txtPassword" runat="server" TextMode="Password" /></td>
    </tr>
    <tr id="rowVerification1" runat="server" visible="false">
        <td colspan="2"><dnn:LabelControl ID="plVerification" runat="server" Text="Verification Code:" AssociatedControlID="txtVerification" /></td>
    </tr>
    <tr id="rowVerification2" runat="server" visible="false">
        <td colspan="2"><asp:TextBox ID="txtVerification" runat="server" /></td>
    </tr>
    <tr id="trCaptcha1" runat="server">
        <td colspan="2"><dnn:LabelControl ID="plCaptcha" runat="server" Text="Security Code:" /></td>
    </tr>
    <tr id="trCaptcha2" runat="server">
        <td colspan="2"><dnn:CaptchaControl ID="ctlCaptcha" runat="server" /></td>
    </tr>
    <tr>
        <td colspan="2"><asp:CheckBox ID="rememberme" runat="server" Text="Remember Login" /></td>
    </tr>
    <tr>
        <td colspan="2">
            <asp:Button ID="cmdLogin" runat="server" Text="Login" />
            <asp:LinkButton ID="cmdRegister" runat="server" Text="Register" CausesValidation="false" />
            <asp:LinkButton ID="cmdForgetPassword" runat="server" Text="Forgot Password ?" CausesValidation="false" />
        </td>
    </tr>
    <tr>
        <td colspan="2"><asp:Label ID="lblMsg" runat="server" Visible="false" CssClass="error" /></td>
    </tr>
    <tr>
        <td colspan="2">
            <dnn:LabelControl ID="SocialHeading" runat="server" Text="Or login with:" /><br />
            <asp:ImageButton ID="imgFacebook" runat="server" ImageUrl="img/facebook.png" AlternateText="Facebook" />
            <asp:ImageButton ID="imgTwitter" runat="server" ImageUrl="img/twitter.png" AlternateText="Twitter" />
            <asp:ImageButton ID="imgLinkedIn" runat="server" ImageUrl="img/linkedin.png" AlternateText="LinkedIn" />
        </td>
    </tr>
</table>

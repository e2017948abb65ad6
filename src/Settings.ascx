<%@ Control Language="C#" AutoEventWireup="false" Inherits="SYBEVAN.Modules.LogIn.Settings" %>
<%@ Register TagPrefix="dnn" Namespace="DotNetNuke.UI.UserControls" Assembly="DotNetNuke" %>
<table class="settings">
    <tr><td>Login error message:</td><td><dnn:TextEditor ID="txtLoginErrorMsg" runat="server" TextMode="MultiLine" Rows="3" /></td></tr>
    <tr><td>Facebook API key:</td><td><asp:TextBox ID="txtFacebookApiKey" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="Label4" runat="server" Text="Facebook app secret:" AssociatedControlID="txtFacebookAppSecret" /></td><td><asp:TextBox ID="txtFacebookAppSecret" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="Label5" runat="server" Text="Post on the user's wall:" AssociatedControlID="chkFacebookPostWall" /></td><td><asp:CheckBox ID="chkFacebookPostWall" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="Label6" runat="server" Text="Wall post:" AssociatedControlID="txtFacebookPostWall" /></td><td><asp:TextBox ID="txtFacebookPostWall" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="lblTwitterConsumerKey" runat="server" Text="Twitter consumer key:" AssociatedControlID="txtTwitterConsumerKey" /></td><td><asp:TextBox ID="txtTwitterConsumerKey" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="lblTwitterConsumerSecret" runat="server" Text="Twitter consumer secret:" AssociatedControlID="txtTwitterConsumerSecret" /></td><td><asp:TextBox ID="txtTwitterConsumerSecret" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="plTwitterUpdateUsersTweet" runat="server" Text="Update the user's tweet:" AssociatedControlID="chkTwitterUpdateUsersTweet" /></td><td><asp:CheckBox ID="chkTwitterUpdateUsersTweet" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="plTwitterUsersTweet" runat="server" Text="Tweet:" AssociatedControlID="txtTwitterUsersTweet" /></td><td><asp:TextBox ID="txtTwitterUsersTweet" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="plLinkedinApiKey" runat="server" Text="LinkedIn API key:" AssociatedControlID="txtLinkedinApiKey" /></td><td><asp:TextBox ID="txtLinkedinApiKey" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="plLinkedinSecretKey" runat="server" Text="LinkedIn secret key:" AssociatedControlID="txtLinkedinSecretKey" /></td><td><asp:TextBox ID="txtLinkedinSecretKey" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="plLinkedinUpdateUsersPost" runat="server" Text="Update the user's status:" AssociatedControlID="chkLinkedinUpdateUsersStatus" /></td><td><asp:CheckBox ID="chkLinkedinUpdateUsersStatus" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="plLinkedinUserStatus" runat="server" Text="Status:" AssociatedControlID="txtLinkedinUserStatus" /></td><td><asp:TextBox ID="txtLinkedinUserStatus" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="Label7" runat="server" Text="Facebook button image:" AssociatedControlID="FileUpload_facebook" /></td><td><asp:FileUpload ID="FileUpload_facebook" runat="server" /> <asp:Image ID="img_Facebook" runat="server" ImageUrl="img/facebook.png" /></td></tr>
    <tr><td><dnn:LabelControl ID="Label1" runat="server" Text="Twitter button image:" AssociatedControlID="FileUpload_twitter" /></td><td><asp:FileUpload ID="FileUpload_twitter" runat="server" /> <asp:Image ID="img_Twitter" runat="server" ImageUrl="img/twitter.png" /></td></tr>
    <tr><td><dnn:LabelControl ID="Label2" runat="server" Text="LinkedIn button image:" AssociatedControlID="FileUpload_linkedin" /></td><td><asp:FileUpload ID="FileUpload_linkedin" runat="server" /> <asp:Image ID="img_Linkedin" runat="server" ImageUrl="img/linkedin.png" /></td></tr>
    <tr><td></td><td><asp:Button ID="btUploadImages" runat="server" Text="Upload Images" /></td></tr>
    <tr><td><dnn:LabelControl ID="Label15" runat="server" Text="Page after login:" AssociatedControlID="ddlPage" /></td><td><asp:DropDownList ID="ddlPage" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="Label16" runat="server" Text="Page that gets new users' data:" AssociatedControlID="txtPostUrl" /></td><td><asp:DropDownList ID="txtPostUrl" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="Label9" runat="server" Text="E-mail subject:" AssociatedControlID="txtSubject" /></td><td><asp:TextBox ID="txtSubject" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="Label8" runat="server" Text="E-mail body:" AssociatedControlID="txtBody" /></td><td><asp:TextBox ID="txtBody" runat="server" TextMode="MultiLine" Rows="3" /></td></tr>
    <tr><td><dnn:LabelControl ID="Label10" runat="server" Text="SMTP server:" AssociatedControlID="txtSmtpServer" /></td><td><asp:TextBox ID="txtSmtpServer" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="Label11" runat="server" Text="Sender e-mail:" AssociatedControlID="txtSenderEmail" /></td><td><asp:TextBox ID="txtSenderEmail" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="Label12" runat="server" Text="SMTP user name:" AssociatedControlID="txtUserName" /></td><td><asp:TextBox ID="txtUserName" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="Label13" runat="server" Text="SMTP password:" AssociatedControlID="txtPassword" /></td><td><asp:TextBox ID="txtPassword" runat="server" /></td></tr>
    <tr><td><dnn:LabelControl ID="Label14" runat="server" Text="SMTP port:" AssociatedControlID="txtPort" /></td><td><asp:TextBox ID="txtPort" runat="server" /></td></tr>
    <tr><td></td><td><asp:CheckBox ID="chkFacebookVisible" runat="server" Text="Show Facebook" /> <asp:CheckBox ID="chkTwitterVisible" runat="server" Text="Show Twitter" /> <asp:CheckBox ID="chkLinkedinVisible" runat="server" Text="Show LinkedIn" /></td></tr>
</table>

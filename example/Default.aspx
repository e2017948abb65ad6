<%@ Page Language="C#" AutoEventWireup="false" Inherits="ExampleHost.DefaultPage" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Example Portal</title></head>
<body>
    <form id="Form" runat="server" enctype="multipart/form-data"></form>
</body>
</html>

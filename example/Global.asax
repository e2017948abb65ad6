<%@ Application Language="C#" Inherits="ExampleHost.PortalApplication" %>

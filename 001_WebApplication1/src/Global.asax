<%@ Application Inherits="WebApplication1.Global_asax" Language="C#" %>

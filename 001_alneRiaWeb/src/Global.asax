<%@ Application Inherits="alneRia.Web.Global_asax" Language="C#" %>

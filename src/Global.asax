<%@ Application Codebehind="Global.asax.vb" Inherits="ASPVB.Global_asax" Language="VB" %>

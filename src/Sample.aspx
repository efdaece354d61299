<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="Sample.aspx.vb" Inherits="ASPVB.Sample" %>
<%@ Register Assembly="Syncfusion.EJ.Web" Namespace="Syncfusion.JavaScript.Web" TagPrefix="ej" %>

<!DOCTYPE html>
<html>
<head runat="server">
    <title>Orders</title>
</head>
<body>
    <form id="form1" runat="server">
        <ej:Grid ID="Grid" runat="server" OnServerEditRow="EditEvents_ServerEditRow" OnServerAddRow="EditEvents_ServerAddRow" OnServerDeleteRow="EditEvents_ServerDeleteRow" />
        <asp:SqlDataSource ID="SqlData" runat="server" ConnectionString="<%$ ConnectionStrings:NORTHWNDConnectionString %>" ProviderName="<%$ ConnectionStrings:NORTHWNDConnectionString.ProviderName %>" SelectCommand="SELECT * FROM [Orders]" />
    </form>
</body>
</html>

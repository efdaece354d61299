<%@ Page Title="Home" Language="VB" MasterPageFile="~/Site.Master" %>

<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h1>Back end</h1>
    <p><a href="Sample">Orders</a></p>
</asp:Content>

<%@ Control Language="VB" AutoEventWireup="true" CodeBehind="ViewSwitcher.ascx.vb" Inherits="ASPVB.ViewSwitcher" %>
<div id="viewSwitcher">
    <%: CurrentView %> view | <a href="<%: SwitchUrl %>">Switch to <%: AlternateView %></a>
</div>

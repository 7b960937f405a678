<%@ Control Language="vb" AutoEventWireup="true" CodeBehind="ViewSwitcher.ascx.vb" Inherits="AppFormacao.ViewSwitcher" %>
<div id="viewSwitcher">
    <%: CurrentView %> | <a href="<%: SwitchUrl %>">Mudar para <%: AlternateView %></a>
</div>

<%@ Page Title="Entrar" Language="vb" MasterPageFile="~/Site.Mobile.Master" AutoEventWireup="false" CodeBehind="Default.aspx.vb" Inherits="AppFormacao._Default" %>

<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <p>Utilizador: <asp:TextBox ID="UserNameTxt" runat="server" /></p>
    <p>Palavra-passe: <asp:TextBox ID="PasswordTxt" runat="server" TextMode="Password" /></p>
    <asp:Button ID="EntrarBt" runat="server" Text="Entrar" />
    <asp:Label ID="MensagemTxt" runat="server" />
</asp:Content>

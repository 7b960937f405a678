<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="Formacao.aspx.vb" Inherits="AppFormacao.Formacao" %>

<!DOCTYPE html>
<html>
<head runat="server">
    <title>Formação</title>
</head>
<body>
    <form id="form1" runat="server">
        <p><asp:Image ID="UserImg" runat="server" Height="48" /> <asp:Label ID="UserNomeTxt" runat="server" /> <asp:LinkButton ID="SairBt" runat="server" Text="Sair" /></p>
        <p>Curso: <asp:DropDownList ID="CursoDroLst" runat="server" /></p>
        <p>Formador: <asp:DropDownList ID="FormadorDrpLst" runat="server" /></p>
        <p>Data: <asp:TextBox ID="FormacaoDt" runat="server" TextMode="Date" /></p>
        <p>Vagas: <asp:TextBox ID="VagasNum" runat="server" TextMode="Number" /></p>
        <p>Local: <asp:TextBox ID="LocalTxt" runat="server" /></p>
        <p>Longitude: <asp:TextBox ID="LongitudeTxt" runat="server" /> Latitude: <asp:TextBox ID="LatitudeTxt" runat="server" /></p>
        <asp:Button ID="CriarBt" runat="server" Text="Criar formação" />
    </form>
</body>
</html>

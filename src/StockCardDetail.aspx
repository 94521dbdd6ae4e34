<%@ Page Language="C#" AutoEventWireup="false" Inherits="Inventory_StockCardDetail" %>
<!DOCTYPE html>
<html>
<body>
    <form id="form1" runat="server">
        <h2><asp:Label ID="lb1" runat="server" /></h2>
        <p><asp:Label ID="lb0" runat="server" /></p>
        <p>
            <asp:Label ID="lb2" runat="server" />
            <asp:DropDownList ID="ddlDocumentType" runat="server" AutoPostBack="true" />
        </p>
        <asp:Label ID="lb3" runat="server" Visible="false" />
        <asp:Label ID="lb4" runat="server" Visible="false" />
        <asp:Label ID="lb5" runat="server" Visible="false" />
        <asp:Label ID="lh1" runat="server" Visible="false" />
        <asp:Label ID="lh2" runat="server" Visible="false" />
        <asp:Label ID="lh3" runat="server" Visible="false" />
        <asp:Label ID="lh4" runat="server" Visible="false" />
        <asp:Label ID="lh5" runat="server" Visible="false" />
        <div id="responseText" runat="server"></div>
    </form>
</body>
</html>

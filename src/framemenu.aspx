<%@ Page Language="C#" AutoEventWireup="false" Inherits="FrameMenu" %>
<%@ Register TagPrefix="telerik" Namespace="Telerik.Web.UI" Assembly="Telerik.Web.UI" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>Menu</title></head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:HyperLink ID="Text_HomeParam" runat="server" />
        <asp:HyperLink ID="Text_LogoutParam" runat="server" />
        <telerik:RadTreeView ID="RadTreeView1" runat="server" />
    </form>
</body>
</html>

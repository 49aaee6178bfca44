<%@ Page Language="C#" AutoEventWireup="false" Inherits="Questions_Question_ShopLink" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>สาขาของคำถาม</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <h3><asp:Label ID="lbQuestionHeader" runat="server" Text="เลือกสาขาที่ใช้คำถามนี้" /></h3>
                <asp:Panel ID="Panel1" runat="server">
                    <asp:Label ID="lbValidShop" runat="server" Text="สาขา" />
                    <asp:CheckBoxList ID="ckShop" runat="server" />
                </asp:Panel>
                <div id="msgResult" runat="server"></div>
                <asp:Button ID="btnSave" runat="server" Text="บันทึก" />
                <asp:Button ID="btnCancel" runat="server" Text="ยกเลิก" OnClientClick="window.close(); return false;" />
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>

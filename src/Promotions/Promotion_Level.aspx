<%@ Page Language="VB" AutoEventWireup="false" Inherits="Promotions_Promotion_Level" %>
<html>
<head><meta charset="utf-8" /><title>Promotion Level</title></head>
<body>
<form id="PromotonLink" runat="server">
<p><asp:Label ID="LangList" runat="server" /></p>
<h3><asp:Label ID="lb99" runat="server" /></h3>
<p><asp:Label ID="lb1" runat="server" /> <span id="PromotionPriceName" runat="server"></span></p>
<p><asp:HyperLink ID="hpPromotion" runat="server"><asp:Label ID="lb2" runat="server" /></asp:HyperLink></p>
<asp:Label ID="lb3" runat="server" Visible="false" />
<asp:Label ID="lb4" runat="server" Visible="false" />
<asp:Label ID="lb5" runat="server" Visible="false" />
<asp:GridView ID="Result" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:BoundField DataField="PromotionLevelName" />
<asp:BoundField DataField="PriceToDate" DataFormatString="{0:d}" />
<asp:TemplateField><ItemTemplate><asp:Label ID="lbStatus" runat="server" /></ItemTemplate></asp:TemplateField>
<asp:TemplateField><ItemTemplate><asp:Label ID="lbPromoSetting" runat="server" /></ItemTemplate></asp:TemplateField>
<asp:TemplateField><ItemTemplate><asp:LinkButton ID="lbnActivePro" runat="server" /></ItemTemplate></asp:TemplateField>
<asp:TemplateField><ItemTemplate><asp:ImageButton ID="LnkEdit" runat="server" ImageUrl="../Images/edit.gif" /></ItemTemplate></asp:TemplateField>
<asp:TemplateField><ItemTemplate><asp:ImageButton ID="LnkDeleted" runat="server" ImageUrl="../Images/delete.gif" /></ItemTemplate></asp:TemplateField>
</Columns>
</asp:GridView>
<div id="errorMsg" runat="server"></div>
<div id="updateMessage" runat="server"></div>
</form>
</body>
</html>

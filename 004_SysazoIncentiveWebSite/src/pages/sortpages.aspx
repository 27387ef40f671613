<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.SortPages" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <incentive:FormBodyItem ID="ctlSort" runat="server" Text="Sort order">
            <incentive:ListBox ID="lstSort" runat="server"></incentive:ListBox>
            <incentive:ToolbarLink ID="anchorUp" runat="server" Text="&#9650;" OnClientClick="SortPages_Move(-1);return false;"></incentive:ToolbarLink>
            <incentive:ToolbarLink ID="anchorDown" runat="server" Text="&#9660;" OnClientClick="SortPages_Move(1);return false;"></incentive:ToolbarLink>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnSave" runat="server" OnClientClick="Form_OnSubmit();" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
        <incentive:Anchor ID="lnkCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
    <input type="hidden" name="hdnSort" id="hdnSort" />
    <script type="text/javascript">
    function SortPages_List() { return document.querySelector('select[id$="lstSort"]'); }
    function SortPages_Move(step) {
        var l = SortPages_List(), i = l.selectedIndex, j = i + step;
        if (i < 0 || j < 0 || j >= l.options.length) return;
        var o = l.options[i];
        l.removeChild(o);
        l.insertBefore(o, l.options[j] || null);
        l.selectedIndex = j;
    }
    function Form_OnSubmit() {
        var l = SortPages_List(), ids = [];
        for (var i = 0; i < l.options.length; i++) ids.push(l.options[i].value);
        document.getElementById('hdnSort').value = ids.join(',');
    }
    </script>
</asp:Content>

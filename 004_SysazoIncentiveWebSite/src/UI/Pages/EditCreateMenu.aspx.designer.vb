Option Strict On
Option Explicit On

Namespace UI.Pages
    Partial Public Class EditCreateMenu

        '''<summary>
        '''ctlForm control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents ctlForm As Sysazo.Incentive.Web.Site.UI.Controls.FormBody

        '''<summary>
        '''ctlUpd1 control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents ctlUpd1 As Global.System.Web.UI.UpdatePanel

        '''<summary>
        '''ctlChildren control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents ctlChildren As Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

        '''<summary>
        '''chkTemplate control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents chkTemplate As Global.System.Web.UI.WebControls.CheckBoxList

        '''<summary>
        '''ctlButtons control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents ctlButtons As Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

        '''<summary>
        '''btnCheckAll control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents btnCheckAll As Global.System.Web.UI.WebControls.LinkButton

        '''<summary>
        '''btnUncheckAll control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents btnUncheckAll As Global.System.Web.UI.WebControls.LinkButton

        '''<summary>
        '''ctlApplyOn control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents ctlApplyOn As Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem

        '''<summary>
        '''radThisPage control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents radThisPage As Sysazo.Incentive.Web.Site.UI.Controls.RadioButton

        '''<summary>
        '''radSubPages control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents radSubPages As Sysazo.Incentive.Web.Site.UI.Controls.RadioButton

        '''<summary>
        '''radThisPageAndSubPages control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents radThisPageAndSubPages As Sysazo.Incentive.Web.Site.UI.Controls.RadioButton

        '''<summary>
        '''btnSave control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents btnSave As Sysazo.Incentive.Web.Site.UI.Controls.Button

        '''<summary>
        '''btnCancel control.
        '''</summary>
        '''<remarks>
        '''Auto-generated field.
        '''To modify move field declaration from designer file to code-behind file.
        '''</remarks>
        Protected WithEvents btnCancel As Sysazo.Incentive.Web.Site.UI.Controls.Anchor
    End Class
End Namespace

Option Strict On
Option Explicit On


Namespace UI.Pages
Partial Public Class RevisionCompare
    
    '''<summary>
    '''ctlForm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctlForm As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBody
    
    '''<summary>
    '''litLeftInfo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litLeftInfo As Global.System.Web.UI.WebControls.Literal
    
    '''<summary>
    '''lnkRevertLeft control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkRevertLeft As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''lblLeftCreatedDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLeftCreatedDate As Global.System.Web.UI.WebControls.Literal
    
    '''<summary>
    '''lblLeftCreatedby control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLeftCreatedby As Global.System.Web.UI.WebControls.Literal
    
    '''<summary>
    '''trLeftCD control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents trLeftCD As Global.System.Web.UI.HtmlControls.HtmlTableRow
    
    '''<summary>
    '''lblLeftChangeDescription control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLeftChangeDescription As Global.System.Web.UI.WebControls.Literal
    
    '''<summary>
    '''lblLeftTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLeftTitle As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''fbiLeftSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents fbiLeftSummary As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem
    
    '''<summary>
    '''lblLeftSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLeftSummary As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblLeftBody control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblLeftBody As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''litRightInfo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litRightInfo As Global.System.Web.UI.WebControls.Literal
    
    '''<summary>
    '''lnkRevertRight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnkRevertRight As Global.System.Web.UI.WebControls.LinkButton
    
    '''<summary>
    '''lblRightCreatedDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblRightCreatedDate As Global.System.Web.UI.WebControls.Literal
    
    '''<summary>
    '''lblRightCreatedby control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblRightCreatedby As Global.System.Web.UI.WebControls.Literal
    
    '''<summary>
    '''trRightCD control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents trRightCD As Global.System.Web.UI.HtmlControls.HtmlTableRow
    
    '''<summary>
    '''lblRightChangeDescription control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblRightChangeDescription As Global.System.Web.UI.WebControls.Literal
    
    '''<summary>
    '''lblRightTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblRightTitle As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''fbiRightSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents fbiRightSummary As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem
    
    '''<summary>
    '''lblRightSummary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblRightSummary As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''lblRightBody control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblRightBody As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''btnBack control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnBack As Global.Sysazo.Incentive.Web.Site.UI.Controls.Anchor
End Class
End Namespace

Namespace ConsumerSecure
Partial Public Class RadSpell
    Inherits Incentive.Web.UserControlBase
End Class
End Namespace

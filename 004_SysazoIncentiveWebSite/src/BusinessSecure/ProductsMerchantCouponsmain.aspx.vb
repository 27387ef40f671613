Imports Sysazo.Incentive
Namespace BusinessSecure
Partial Public Class ProductsMerchantCouponsmain
    Inherits Web.PageBase
End Class
End Namespace

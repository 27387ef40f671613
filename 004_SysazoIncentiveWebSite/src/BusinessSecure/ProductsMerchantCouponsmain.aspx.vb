Imports Sysazo.Incentive
Namespace BusinessSecure
Partial Public Class ProductsMerchantCouponsmain
    Inherits UI.PageBase
End Class
End Namespace

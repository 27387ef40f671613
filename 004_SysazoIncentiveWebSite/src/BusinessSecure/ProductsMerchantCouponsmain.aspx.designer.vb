Option Strict On
Option Explicit On

Namespace BusinessSecure
Partial Public Class ProductsMerchantCouponsmain
End Class
End Namespace

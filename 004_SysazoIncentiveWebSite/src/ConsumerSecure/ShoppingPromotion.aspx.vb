Namespace ConsumerSecure
Partial Public Class ShoppingPromotion
    Inherits Web.PageBase
End Class
End Namespace

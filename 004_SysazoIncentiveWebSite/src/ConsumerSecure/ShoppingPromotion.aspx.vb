Namespace ConsumerSecure
Partial Public Class ShoppingPromotion
    Inherits UI.PageBase
End Class
End Namespace

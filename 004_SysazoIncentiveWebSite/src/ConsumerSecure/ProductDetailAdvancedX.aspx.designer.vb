Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class ProductDetailAdvancedX
End Class
End Namespace

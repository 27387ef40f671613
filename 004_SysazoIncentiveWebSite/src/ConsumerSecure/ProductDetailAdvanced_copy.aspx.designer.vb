Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class ProductDetailAdvanced_copy
End Class
End Namespace

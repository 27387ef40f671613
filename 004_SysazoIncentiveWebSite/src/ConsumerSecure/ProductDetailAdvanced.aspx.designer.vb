Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class ProductDetailAdvanced
End Class
End Namespace

Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class ProductDetailBasic
End Class
End Namespace

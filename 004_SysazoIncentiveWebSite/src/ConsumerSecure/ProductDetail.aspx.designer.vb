Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class ProductDetail
End Class
End Namespace

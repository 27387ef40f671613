Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class Cart
End Class
End Namespace

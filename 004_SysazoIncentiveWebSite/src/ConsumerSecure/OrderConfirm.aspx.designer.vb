Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class OrderConfirm
End Class
End Namespace

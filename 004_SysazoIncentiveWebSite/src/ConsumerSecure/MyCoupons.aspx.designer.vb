Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class myCoupons
End Class
End Namespace

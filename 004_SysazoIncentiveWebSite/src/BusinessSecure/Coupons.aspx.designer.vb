Option Strict On
Option Explicit On

Namespace BusinessSecure
Partial Public Class Coupons
End Class
End Namespace

Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class MyDiscountCard
End Class
End Namespace

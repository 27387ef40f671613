Option Strict On
Option Explicit On


Namespace ConsumerSecure
Partial Public Class checkOut
End Class
End Namespace

Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class Account
End Class
End Namespace

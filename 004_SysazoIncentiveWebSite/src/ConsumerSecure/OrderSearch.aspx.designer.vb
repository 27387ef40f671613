Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class OrderSearch
End Class
End Namespace

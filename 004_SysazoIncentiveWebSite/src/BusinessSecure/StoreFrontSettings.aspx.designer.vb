Option Strict On
Option Explicit On

Namespace BusinessSecure
Partial Public Class StoreFrontSettings
End Class
End Namespace

Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class StoreFrontSearchNewForm
End Class
End Namespace

Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class StoreFrontSearchResultBasic
End Class
End Namespace

Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class StoreFrontSearchResult
End Class
End Namespace

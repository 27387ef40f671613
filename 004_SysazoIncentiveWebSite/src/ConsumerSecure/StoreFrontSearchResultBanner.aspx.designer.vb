Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class StoreFrontSearchResultBanner
End Class
End Namespace

Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class SearchProductAdvanced
End Class
End Namespace

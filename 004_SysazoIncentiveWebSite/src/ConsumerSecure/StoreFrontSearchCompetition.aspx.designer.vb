Option Strict On
Option Explicit On

Namespace ConsumerSecure
Partial Public Class StoreFrontSearchCompetition
End Class
End Namespace

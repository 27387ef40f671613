Option Strict On
Option Explicit On

Namespace AdminConsoleSecure
Partial Public Class PaceTracker
End Class
End Namespace

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class IncentiveJobManager
    Inherits System.ServiceProcess.ServiceBase

End Class

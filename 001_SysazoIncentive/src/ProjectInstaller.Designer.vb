<System.ComponentModel.RunInstaller(True)> Partial Class ProjectInstaller
    Inherits System.Configuration.Install.Installer

    'Installer overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.IncentiveServiceProcessInstaller = New System.ServiceProcess.ServiceProcessInstaller
        Me.IncentiveServiceInstaller = New System.ServiceProcess.ServiceInstaller
        '
        'IncentiveServiceProcessInstaller
        '
        Me.IncentiveServiceProcessInstaller.Account = System.ServiceProcess.ServiceAccount.NetworkService
        Me.IncentiveServiceProcessInstaller.Password = Nothing
        Me.IncentiveServiceProcessInstaller.Username = Nothing
        '
        'IncentiveServiceInstaller
        '
        Me.IncentiveServiceInstaller.Description = "Runs scheduled jobs in Incentive"
        Me.IncentiveServiceInstaller.DisplayName = "Incentive Job Manager"
        Me.IncentiveServiceInstaller.ServiceName = "IncentiveJobManager"
        '
        'ProjectInstaller
        '
        Me.Installers.AddRange(New System.Configuration.Install.Installer() {Me.IncentiveServiceProcessInstaller, Me.IncentiveServiceInstaller})

    End Sub
    Friend WithEvents IncentiveServiceProcessInstaller As System.ServiceProcess.ServiceProcessInstaller
    Friend WithEvents IncentiveServiceInstaller As System.ServiceProcess.ServiceInstaller

End Class

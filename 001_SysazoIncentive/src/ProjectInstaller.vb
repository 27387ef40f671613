''' <summary>
''' Installs the service to run under NetworkService; ServiceName must match the service class's.
''' </summary>
Public Class ProjectInstaller

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

End Class

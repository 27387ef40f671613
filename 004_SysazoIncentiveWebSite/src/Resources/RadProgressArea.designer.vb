Namespace Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Web.Application.StronglyTypedResourceProxyBuilder", "10.0.0.0")> _
    Friend Class RadProgressArea

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources.RadProgressArea", Global.System.Reflection.Assembly.Load("App_GlobalResources"))
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property Cancel() As String
            Get
                Return ResourceManager.GetString("Cancel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CurrentFileName() As String
            Get
                Return ResourceManager.GetString("CurrentFileName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ElapsedTime() As String
            Get
                Return ResourceManager.GetString("ElapsedTime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EstimatedTime() As String
            Get
                Return ResourceManager.GetString("EstimatedTime", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReservedResource() As String
            Get
                Return ResourceManager.GetString("ReservedResource", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Total() As String
            Get
                Return ResourceManager.GetString("Total", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TotalFiles() As String
            Get
                Return ResourceManager.GetString("TotalFiles", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TransferSpeed() As String
            Get
                Return ResourceManager.GetString("TransferSpeed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Uploaded() As String
            Get
                Return ResourceManager.GetString("Uploaded", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UploadedFiles() As String
            Get
                Return ResourceManager.GetString("UploadedFiles", resourceCulture)
            End Get
        End Property
    End Class
End Namespace

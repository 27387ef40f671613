Namespace Resources.RadSpell

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Web.Application.StronglyTypedResourceProxyBuilder", "10.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class Dialog

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources.RadSpell.Dialog", Global.System.Reflection.Assembly.Load("App_GlobalResources"))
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

        Friend Shared ReadOnly Property AddCustom() As String
            Get
                Return ResourceManager.GetString("AddCustom", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AddWord1() As String
            Get
                Return ResourceManager.GetString("AddWord1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property AddWord2() As String
            Get
                Return ResourceManager.GetString("AddWord2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Cancel() As String
            Get
                Return ResourceManager.GetString("Cancel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Change() As String
            Get
                Return ResourceManager.GetString("Change", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChangeAll() As String
            Get
                Return ResourceManager.GetString("ChangeAll", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ChangesMade() As String
            Get
                Return ResourceManager.GetString("ChangesMade", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Confirm() As String
            Get
                Return ResourceManager.GetString("Confirm", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Help() As String
            Get
                Return ResourceManager.GetString("Help", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Ignore() As String
            Get
                Return ResourceManager.GetString("Ignore", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IgnoreAll() As String
            Get
                Return ResourceManager.GetString("IgnoreAll", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoPermission() As String
            Get
                Return ResourceManager.GetString("NoPermission", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Nosuggestions() As String
            Get
                Return ResourceManager.GetString("Nosuggestions", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotInDictionary() As String
            Get
                Return ResourceManager.GetString("NotInDictionary", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ProgressMessage() As String
            Get
                Return ResourceManager.GetString("ProgressMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReservedResource() As String
            Get
                Return ResourceManager.GetString("ReservedResource", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SpellCheckComplete() As String
            Get
                Return ResourceManager.GetString("SpellCheckComplete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Suggestions() As String
            Get
                Return ResourceManager.GetString("Suggestions", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Title() As String
            Get
                Return ResourceManager.GetString("Title", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Undo() As String
            Get
                Return ResourceManager.GetString("Undo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UndoEdit() As String
            Get
                Return ResourceManager.GetString("UndoEdit", resourceCulture)
            End Get
        End Property
    End Class
End Namespace

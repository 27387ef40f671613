Namespace ConsumerSecure
Partial Public Class RadUpload
    Inherits UI.Controls.UserControlBase
End Class
End Namespace

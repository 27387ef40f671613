Namespace ConsumerSecure
Partial Public Class RadUpload
    Inherits Incentive.Web.UserControlBase
End Class
End Namespace

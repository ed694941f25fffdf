Public Class frm_BarCode
    Inherits Form
    Public Property OwnerFormName As String
End Class

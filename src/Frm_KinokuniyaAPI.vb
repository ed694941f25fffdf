''' <summary>
''' Controls and layout are defined in this class's designer partial.
''' </summary>
Public Class Frm_KinokuniyaAPI
    Public Property OwnerFormName As String
End Class

Public Class frm_Tooli
    Inherits Form
End Class

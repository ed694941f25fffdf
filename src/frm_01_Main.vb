Public Class frm_01_Main
    Inherits Form
    Friend TC_Main As TabControl
    Friend TabPage1, TabPage2, TabPage3, TabPage4, TabPage5 As TabPage
End Class

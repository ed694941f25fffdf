Public Class frm_12_Ukeire
    Inherits Form
    Public Shared frm_12_Ukeire_Instance As frm_12_Ukeire
    Public chkMarc As Integer
    Friend txt_Code, txt_ISBN, txt_Tosyo, txt_YomiBook, txt_YomiAuthor, txt_No, txt_Cost, TextBox9, TextBox8, TextBox7, txt_Year, txt_Bunrui, txt_cyuki, txt_Size, txt_Series_Y, txt_Series, txt_RiyoTaisyo, txt_Price, txt_Page, txt_Matter, txt_MARC, txt_Kigou, txt_Kansatu, txt_GaksyMatter, txt_Fuki, txt_Copy_Y, txt_Copy, txt_Content, txt_BookName_Y, txt_BookName, txt_Bikou, txt_Author_Y, txt_Author As TextBox
    Friend cob_Baitai, cmb_Publish As ComboBox
    Friend Label11, Label12, Label13, Label14, Label15 As Label
End Class

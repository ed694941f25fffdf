''' <summary>
''' 終了処理で生成されるだけのクラス
''' </summary>
Public Class cUnLHA

End Class

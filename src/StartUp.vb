''' <summary>
''' 起動処理：MDIコンテナの中にようこそ画面（Frm_00_Main）を表示する
''' </summary>
Module StartUp

    <STAThread()>
    Public Sub Main()
        Application.EnableVisualStyles()

        ' The container is built in code. It is sized to the primary screen's working area and
        ' then maximised.
        Dim frm_Mdi As New Form
        frm_Mdi.IsMdiContainer = True
        frm_Mdi.Text = "School　PRO　図書　for　Windows　Ver7"
        frm_Mdi.StartPosition = FormStartPosition.Manual
        frm_Mdi.Bounds = Screen.PrimaryScreen.WorkingArea
        frm_Mdi.WindowState = FormWindowState.Maximized

        Dim frm_00 As New Frm_00_Main
        frm_00.MdiParent = frm_Mdi
        ' The welcome form opens as a child before the message loop starts.
        frm_00.Show()

        Application.Run(frm_Mdi)
    End Sub

End Module

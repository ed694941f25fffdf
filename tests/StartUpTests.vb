''' <summary>
''' Starts the program through its real entry point and checks that the welcome screen appears
''' inside an MDI container. StartUp.Main blocks in its own message loop, so a timer started
''' beforehand polls every 300 ms for a visible welcome form. When it finds one, it records that
''' form and its MDI parent, then ends the loop with ExitThread so the assertions can run.
''' </summary>
Public Class StartUpTests

    '起動すると MDI コンテナの中にようこそ画面が表示される
    <Fact>
    Public Sub Start_ShowsWelcomeScreenInsideItsContainer()
        Dim welcome As Frm_00_Main = Nothing
        Dim container As Form = Nothing
        Dim tmr As New Timer With {.Interval = 300}
        AddHandler tmr.Tick, Sub()
                                 welcome = Application.OpenForms.OfType(Of Frm_00_Main)().FirstOrDefault()
                                 If welcome IsNot Nothing AndAlso welcome.Visible Then
                                     tmr.Stop()
                                     container = welcome.MdiParent
                                     Application.ExitThread()
                                 End If
                             End Sub
        tmr.Start()
        StartUp.Main()

        Assert.NotNull(welcome)
        Assert.NotNull(container)
        Assert.True(container.IsMdiContainer)
        Assert.Equal(CStr(Now.Day), welcome.lbl_03.Text)
    End Sub

End Class

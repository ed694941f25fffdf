''' <summary>
''' Verifies that the main form, created and disposed within the test, returns the shipped notice
''' rows as one joined string.
''' </summary>
Public Class DatabaseTests

    'ようこそ画面のお知らせ：出荷したメインデータベースの ID=2 の行が生徒番号順につながって返る
    <Fact>
    Public Sub GetLibraryMessage_JoinsShippedNoticesInStudentNumberOrder()
        Using frm As New Frm_00_Main
            Assert.Equal("図書館からのお知らせ：新しい絵本と図鑑が入りました。夏休みの貸出は一人五冊までです。",
                         frm.GetLibraryMessage())
        End Using
    End Sub

End Class

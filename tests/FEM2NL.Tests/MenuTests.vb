Public Class MenuTests
    <Fact>
    Public Sub EndAsksAboutUnsavedDataAndNoKeepsTheProgramOpen()
        RunUi(Sub()
                  Dim m As New FEM2NLMenu : m.Show()
                  Fmat = "a.dat" : KdataChange = 1
                  Answer(DialogResult.No)
                  m.menuEnd.PerformClick()
                  Assert.Equal("データ変更の警告|a.datファイルが変更されていますが、保存なしでよいですか？", Messages.Single())
                  Assert.True(m.Visible)
                  KdataChange = 0
              End Sub)
    End Sub
End Class

''' <summary>
''' Checks the main menu window by itself. It covers the title and menu captions, the recent-file
''' lists read from FEM2NLUseA.dat and FEM2NLUseH.dat in the startup folder, and the backup option
''' kept in FEM2NLopt.dat. It also covers the unsaved-data warning before ending or calculating, and
''' how a thermal file name is formed from Fstruct. Files written to the startup folder are deleted
''' in Finally, and globals the tests set are put back to 0.
''' </summary>
Public Class MenuTests
    <Fact>
    Public Sub StartShowsTheTitleDescriptionAndMenus()
        RunUi(Sub()
                  Dim m As New FEM2NLMenu : m.Show()
                  Assert.Equal("２Ｄ非線形弾性解析", m.Label2.Text)
                  Assert.Contains("２次元非線形弾性問題のＦＥＭ解析", m.Label1.Text)
                  Assert.Equal({"材料データ", "熱応力条件データ", "計算", "後処理", "終了"},
                               m.MainMenu1.MenuItems.Cast(Of MenuItem)().Select(Function(i) i.Text.Trim()).ToArray())
              End Sub)
    End Sub

    <Fact>
    Public Sub RecentListsShowTheirFilesAndDisableTheRest()
        Dim fa = Path.Combine(Application.StartupPath, "FEM2NLUseA.dat"), fh = Path.Combine(Application.StartupPath, "FEM2NLUseH.dat")
        ' Each list gets two entries, which a newly started menu must show; every item after them
        ' must be disabled.
        File.WriteAllLines(fa, {"/d/a1.dat", "/d/a2.dat"})
        File.WriteAllLines(fh, {"/d/h1.dat", "/d/h2.dat"})
        Try
            RunUi(Sub()
                      Dim m As New FEM2NLMenu : m.Show()
                      For Each u In {m.UseFileA, m.UseFileH}
                          Dim items = u.MenuItems.Cast(Of MenuItem)().ToArray()
                          Dim k = If(u Is m.UseFileA, "a", "h")
                          Assert.Equal({"1: /d/" & k & "1.dat", "2: /d/" & k & "2.dat"}, items.Take(2).Select(Function(i) i.Text))
                          Assert.All(items.Skip(2), Sub(i) Assert.False(i.Enabled))
                      Next
                  End Sub)
        Finally
            File.Delete(fa) : File.Delete(fh)
        End Try
    End Sub

    <Fact>
    Public Sub BackupOptionIsKeptAcrossStarts()
        Dim opt = Path.Combine(Application.StartupPath, "FEM2NLopt.dat")
        ' With no option file the backup option starts checked. Unchecking it must carry over to
        ' the next menu as unchecked, with KdataBackup 0.
        File.Delete(opt)
        Try
            RunUi(Sub()
                      Dim m As New FEM2NLMenu : m.Show()
                      Assert.True(m.MenuItem2.Checked)
                      m.MenuItem2.PerformClick()
                  End Sub)
            RunUi(Sub()
                      Dim m As New FEM2NLMenu : m.Show()
                      Assert.False(m.MenuItem2.Checked)
                      Assert.Equal(0, KdataBackup)
                  End Sub)
        Finally
            File.Delete(opt)
        End Try
    End Sub

    <Fact>
    Public Sub EndAsksAboutUnsavedDataAndNoKeepsTheProgramOpen()
        RunUi(Sub()
                  Dim m As New FEM2NLMenu : m.Show()
                  ' A changed material file with a No answer must show the warning naming the file
                  ' and leave the menu open. The flag is reset afterwards.
                  Fmat = "a.dat" : KdataChange = 1
                  Answer(DialogResult.No)
                  m.menuEnd.PerformClick()
                  Assert.Equal("データ変更の警告|a.datファイルが変更されていますが、保存なしでよいですか？", Messages.Single())
                  Assert.True(m.Visible)
                  KdataChange = 0
              End Sub)
    End Sub

    <Fact>
    Public Sub DataStoreCheckNoCancelsForEitherUnsavedSet()
        RunUi(Sub()
                  Dim m As New FEM2NLMenu : m.Show()
                  ' First only the thermal flag is set, then only the material flag. Each No must
                  ' stop the calculation dialog from opening, and each warning names its own file.
                  Fmat = "a.dat" : Fhst = "h.dat"
                  KdataChange = 0 : KdataChangeH = 1
                  Answer(DialogResult.No)
                  m.menuCal0.PerformClick()
                  KdataChange = 1 : KdataChangeH = 0
                  Answer(DialogResult.No)
                  m.menuCal0.PerformClick()
                  KdataChange = 0
                  Assert.Equal({"データ変更の警告|h.datファイルが変更されていますが、保存なしでよいですか？",
                                "データ変更の警告|a.datファイルが変更されていますが、保存なしでよいですか？"}, Messages)
                  Assert.Empty(Application.OpenForms.OfType(Of FEM2NLCalc)())
              End Sub)
    End Sub

    <Fact>
    Public Sub FileNameDropsOnlyTheExtension()
        RunUi(Sub()
                  Dim m As New FEM2NLMenu : m.Show()
                  ' C:\a\beam.dat loses .dat before H.dat is added. /x.v2/beam has no extension,
                  ' and the dot in its folder name must survive, giving /x.v2/beamH.dat.
                  For Each p In {({"C:\a\beam.dat", "C:\a\beamH.dat"}), ({"/x.v2/beam", "/x.v2/beamH.dat"})}
                      Fstruct = p(0) : KindHSt = 0
                      m.menuCal0.PerformClick()
                      Dim c = Application.OpenForms.OfType(Of FEM2NLCalc)().Single()
                      c.RadioButton2.PerformClick()
                      Assert.Equal(p(1), c.TextBox3.Text)
                      c.Close()
                  Next
                  KindHSt = 0
              End Sub)
    End Sub
End Class

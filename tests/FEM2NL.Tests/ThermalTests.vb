''' <summary>
''' Exercises the thermal-condition file through the menu. HFile opens the Hst2Dat6 name dialog for
''' loading or saving, HSt2Dat1 edits the loaded data, and HSt2Draw draws it. Stresses runs a
''' thermal calculation on axi.dat so that nodal stresses can be compared. Loading sets Fhst,
''' Fstruct and Temp, which the tests read directly. KdataChangeH marks unsaved edits, so it is
''' cleared both at construction and in Dispose.
''' </summary>
Public Class ThermalTests
    Implements IDisposable
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    Private ReadOnly Kept As Dictionary(Of String, String) = KeepAppFiles("FEM2NLUseH.dat", "FEM2NLopt.dat", "FEM2NLtmp.dat")

    Public Sub New()
        Directory.CreateDirectory(Dir)
        KdataChangeH = 0
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RestoreAppFiles(Kept)
        Directory.Delete(Dir, True)
        KdataChangeH = 0
    End Sub

    ' Loads (or saves) a thermal file through the menu and Hst2Dat6; the dialog is returned.
    Private Function HFile(m As FEM2NLMenu, save As Boolean, p As String) As Hst2Dat6
        ' Save and load share this dialog. It is returned so that a dialog left open by an error
        ' can be checked and closed.
        If save Then m.MenuHFile2.PerformClick() Else m.MenuHFile0.PerformClick()
        Dim d = Application.OpenForms.OfType(Of Hst2Dat6)().Single()
        d.TextBox1.Text = p : d.Button1.PerformClick()
        Return d
    End Function

    ' Runs 計算 with thermal load and returns the nodal stress part of the report.
    Private Function Stresses(m As FEM2NLMenu, h As String) As String
        KindHSt = 0 : Fstruct = StubPath("axi.dat")
        m.menuCal0.PerformClick()
        Dim c = Application.OpenForms.OfType(Of FEM2NLCalc)().Single()
        c.RadioButton2.PerformClick()
        c.TextBox1.Text = StubPath("axi.dat") : c.TextBox6.Text = StubPath("mat.dat") : c.TextBox3.Text = h
        ' The report path is fixed, so each call overwrites the previous report; the stress slice
        ' is read before that happens.
        c.TextBox2.Text = Path.Combine(Dir, "r.rep")
        c.Button1.PerformClick()
        Assert.StartsWith("計算確認|", Messages.Last())
        Dim r = File.ReadAllText(Path.Combine(Dir, "r.rep"))
        Dim i = r.IndexOf("節点応力の出力")
        Return r.Substring(i, r.IndexOf("拘束節点の反力") - i)
    End Function

    <Fact>
    Public Sub LoadThroughMenuAndRecentEntry()
        Dim h = StubPath("axiH.dat")
        RunUi(Sub()
                  Dim m As New FEM2NLMenu : m.Show()
                  Dim d = HFile(m, False, h)
                  Assert.Equal("熱応力条件ファイルの読み込み", d.Label1.Text)
                  Assert.Empty(Application.OpenForms.OfType(Of Hst2Dat6)())
                  ' Loading the thermal file also sets Fstruct to the structure file it names,
                  ' found in the stub folder.
                  Assert.Equal(h, Fhst) : Assert.Equal(StubPath("axi.dat"), Fstruct)
                  ' Temp holds Single values, matching the 32.5 in the entry "2, 32.5, 20".
                  Assert.Equal(32.5F, Temp(2))
              End Sub)
        ' A new menu must list the file as recent entry 1. Fhst is cleared so the dialog can only
        ' take the name from that entry.
        RunUi(Sub()
                  Dim m As New FEM2NLMenu : m.Show()
                  Assert.Equal("1: " & h, m.UseFileH1.Text)
                  Fhst = ""
                  m.UseFileH1.PerformClick()
                  Assert.Equal(h, Application.OpenForms.OfType(Of Hst2Dat6)().Single().TextBox1.Text)
              End Sub)
    End Sub

    <Fact>
    Public Sub EditSaveReloadAndCalculate()
        Dim h = StubPath("axiH.dat"), h2 = Path.Combine(Dir, "new H.dat")
        RunUi(Sub()
                  Dim m As New FEM2NLMenu : m.Show()
                  HFile(m, False, h)
                  m.MenuHFile1.PerformClick()
                  Dim e = Application.OpenForms.OfType(Of HSt2Dat1)().Single()
                  Assert.True(e.RadioButton1.Checked)
                  Assert.Contains("1, 1.2E-05", e.TextBox3.Text)
                  ' Raising entry 2's temperature from 32.5 to 132.5 sets KdataChangeH, and saving
                  ' to h2 clears it again.
                  e.TextBox4.Text = e.TextBox4.Text.Replace("2, 32.5, 20", "2, 132.5, 20")
                  e.Button1.PerformClick()
                  Assert.Equal(1, KdataChangeH)
                  HFile(m, True, h2)
                  Assert.Equal(0, KdataChangeH)
                  ' Temp is emptied so that the reloaded values can only come from h2.
                  Temp = Nothing
                  HFile(m, False, h2)
                  m.MenuHFile1.PerformClick()
                  Assert.Contains("2, 132.5, 20", Application.OpenForms.OfType(Of HSt2Dat1)().Single().TextBox4.Text)
                  ' Structure and material are the same, so differing stress sections show that
                  ' the edited temperature reached the calculation.
                  Assert.NotEqual(Stresses(m, h), Stresses(m, h2))
              End Sub)
    End Sub

    <Fact>
    Public Sub DrawingNeedsTheStructureFile()
        Dim h = Path.Combine(Dir, "axiH.dat"), p = Path.Combine(Dir, "planeH.dat")
        File.Copy(StubPath("axiH.dat"), h)
        ' The copy h sits in Dir, where the axi.dat it names does not exist, so drawing stops with
        ' a message and opens no window. The stub and planeH.dat, whose second line is a full
        ' path, both draw.
        File.WriteAllLines(p, {"平面", StubPath("plane.dat"), "1, 1, 1", "1, 1E-05", "1, 50, 20"})
        RunUi(Sub()
                  Dim m As New FEM2NLMenu : m.Show()
                  HFile(m, False, h)
                  m.MenuHFile4.PerformClick()
                  Assert.Equal("データエラー|構造ファイルが見つかりません！", Messages.Single())
                  Assert.Empty(Application.OpenForms.OfType(Of HSt2Draw)())
                  For Each f In {StubPath("axiH.dat"), p}
                      HFile(m, False, f)
                      m.MenuHFile4.PerformClick()
                      Dim g = Application.OpenForms.OfType(Of HSt2Draw)().Single()
                      Assert.Equal(Title, g.Label1.Text)
                      Assert.NotNull(g.PictureBox1.Image)
                      g.Close()
                  Next
              End Sub)
    End Sub

    <Fact>
    Public Sub BackupAndEntryMistakes()
        Dim t = Path.Combine(Dir, "t.dat"), u = Path.Combine(Dir, "u.dat")
        File.WriteAllText(t, "old") : File.WriteAllText(u, "old")
        RunUi(Sub()
                  Dim m As New FEM2NLMenu : m.Show()
                  ' With Temp emptied there is nothing to save, so the save reports that and its
                  ' dialog is closed by hand.
                  Temp = Nothing
                  HFile(m, True, t).Close()
                  Assert.Equal("データエラー|保存する熱応力条件データがありません！", Messages.Last())
                  Dim d = HFile(m, False, Path.Combine(Dir, "none.dat"))
                  Assert.Equal("オープンエラー|熱応力条件ファイルが見つかりません！", Messages.Last())
                  Assert.True(d.Visible) : d.Close()
                  HFile(m, False, StubPath("axiH.dat"))
                  ' The backup option starts checked, so saving over t keeps the old text in
                  ' t.bak. Once it is unchecked, saving over u leaves no u.bak.
                  Assert.True(m.MenuItem2.Checked)
                  HFile(m, True, t)
                  Assert.Equal("old", File.ReadAllText(Path.Combine(Dir, "t.bak")))
                  m.MenuItem2.PerformClick()
                  HFile(m, True, u)
                  Assert.False(File.Exists(Path.Combine(Dir, "u.bak")))
                  Assert.Contains("axi.dat", File.ReadAllText(u))
                  m.MenuHFile1.PerformClick()
                  Dim e = Application.OpenForms.OfType(Of HSt2Dat1)().Single()
                  ' A non-number, an empty value and an extra second line are each rejected with a
                  ' data error while the form stays open.
                  For Each bad In {"1, abc", "1, ", "1, 1E-05" & vbCrLf & "2, 1E-05"}
                      e.TextBox3.Text = bad : e.Button1.PerformClick()
                      Assert.StartsWith("データエラー|", Messages.Last()) : Assert.True(e.Visible)
                  Next
                  ' Five messages: the empty save, the missing file and the three entry errors.
                  ' The saves and loads add none, and no rejected apply sets KdataChangeH.
                  Assert.Equal(5, Messages.Count)
                  Assert.Equal(0, KdataChangeH)
              End Sub)
    End Sub
End Class

''' <summary>
''' Exercises the material data file through the menu. Loading and saving go through the FEM2NLDat6
''' name dialog, editing goes through FEM2NLDat1, and Calc runs the calculation on the copied
''' plane.dat with a given material file. The globals Fmat, SigCurve and KdataChange carry state
''' between the menu and the dialogs, so the tests read them directly. Each test works on copies in
''' its own temporary folder. Dispose hands Keep back to RestoreAppFiles and clears KdataChange, so
''' a pending edit flag does not reach the next test.
''' </summary>
Public Class MaterialTests
    Implements IDisposable
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    Private ReadOnly Keep As Dictionary(Of String, String) = KeepAppFiles("FEM2NLUseA.dat", "FEM2NLopt.dat", "FEM2NLtmp.dat")
    Private ReadOnly Mat As String = Path.Combine(Dir, "mat.dat")

    Public Sub New()
        Directory.CreateDirectory(Dir)
        File.Copy(StubPath("mat.dat"), Mat)
        File.Copy(StubPath("plane.dat"), Path.Combine(Dir, "plane.dat"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RestoreAppFiles(Keep)
        Directory.Delete(Dir, True)
        KdataChange = 0
    End Sub

    '      材料データファイルを開く（読み込みは MenuFile0、保存は MenuFile2）
    Private Sub FileDialog(ByVal item As MenuItem, ByVal fname As String)
        item.PerformClick()
        Dim f = Application.OpenForms.OfType(Of FEM2NLDat6)().Single()
        f.TextBox1.Text = fname
        f.Button1.PerformClick()
    End Sub

    Private Function Edit(ByVal m As FEM2NLMenu) As FEM2NLDat1
        m.MenuFile1.PerformClick()
        Return Application.OpenForms.OfType(Of FEM2NLDat1)().Single()
    End Function

    '      計算して結果ファイルの変位以降（ファイル名と時間を除く）を返す
    Private Function Calc(ByVal m As FEM2NLMenu, ByVal fmatx As String) As String
        KindHSt = 0 : Fstruct = Path.Combine(Dir, "plane.dat")
        m.menuCal0.PerformClick()
        Dim c = Application.OpenForms.OfType(Of FEM2NLCalc)().Single()
        c.TextBox1.Text = Fstruct : c.TextBox6.Text = fmatx
        Dim rep = c.TextBox2.Text
        c.Button1.PerformClick()
        Assert.Contains(Messages, Function(s) s.StartsWith("計算確認|"))
        Dim t = File.ReadAllText(rep)
        ' The slice runs from the first ----- line to just before the last END, so two runs
        ' compare equal only when their results match.
        Return t.Substring(t.IndexOf("-----"), t.LastIndexOf("END") - t.IndexOf("-----"))
    End Function

    <Fact>
    Public Sub LoadPutsTheFileInTheRecentListAndTheEntryReopensIt()
        RunUi(Sub()
                  Dim m As New FEM2NLMenu : m.Show()
                  m.MenuFile0.PerformClick()
                  Dim f = Application.OpenForms.OfType(Of FEM2NLDat6)().Single()
                  Assert.Equal("材料データファイルの読み込み", f.Label1.Text)
                  f.TextBox1.Text = Mat : f.Button1.PerformClick()
                  Assert.Empty(Application.OpenForms.OfType(Of FEM2NLDat6)())
                  Assert.Equal(Mat, Fmat)
                  Assert.Equal(400, SigCurve(1, 2))
                  ' OnPopup is protected, so it is called by reflection to raise Popup on the
                  ' recent-file menu before the first entry's text is read.
                  GetType(MenuItem).GetMethod("OnPopup", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(m.UseFileA, {EventArgs.Empty})
                  Assert.Equal("1: " & Mat, m.UseFileA1.Text)
                  ' Fmat is cleared so the reopened dialog can only have taken the name from the
                  ' entry.
                  Fmat = ""
                  m.UseFileA1.PerformClick()
                  Assert.Equal(Mat, Application.OpenForms.OfType(Of FEM2NLDat6)().Single().TextBox1.Text)
                  Assert.Empty(Messages)
              End Sub)
    End Sub

    <Fact>
    Public Sub EditedCurveSavedUnderNewNameReloadsAndChangesTheCalculation()
        Dim mat2 = Path.Combine(Dir, "mat2.dat")
        RunUi(Sub()
                  Dim m As New FEM2NLMenu : m.Show()
                  FileDialog(m.MenuFile0, Mat)
                  Dim d = Edit(m)
                  Assert.Equal("材料データ（手書き）鋼材の２直線近似", d.TextBox1.Text)
                  ' TextBox5 shows the curve as a point count followed by strain, stress pairs,
                  ' and its 200 and 400 match SigCurve(1, 1) and (1, 2).
                  Assert.Equal({"30", "0.001", "1"}, {d.TextBox2.Text, d.TextBox3.Text, d.TextBox4.Text})
                  Assert.False(d.CheckBox1.Checked)
                  Assert.Equal("2, 0.001, 200, 0.011, 400", d.TextBox5.Text)
                  ' Halving the first stress changes the curve, so the two calculations below must
                  ' differ.
                  d.TextBox5.Text = "2, 0.001, 100, 0.011, 400"
                  d.Button1.PerformClick()
                  Assert.Equal(1, KdataChange)
                  m.MenuFile2.PerformClick()
                  Assert.Equal("材料データファイルへの保存", Application.OpenForms.OfType(Of FEM2NLDat6)().Single().Label1.Text)
                  ' This first save dialog is checked only for its caption and then closed without
                  ' saving.
                  Application.OpenForms.OfType(Of FEM2NLDat6)().Single().Close()
                  FileDialog(m.MenuFile2, mat2)
                  Assert.Equal(0, KdataChange)
                  ' r1 still uses the untouched mat.dat, because Calc hands the file name itself
                  ' to the dialog.
                  Dim r1 = Calc(m, Mat)
                  FileDialog(m.MenuFile0, mat2)
                  Assert.Equal("2, 0.001, 100, 0.011, 400", Edit(m).TextBox5.Text)
                  Assert.NotEqual(r1, Calc(m, mat2))
              End Sub)
    End Sub

    <Fact>
    Public Sub SaveOverAFileKeepsABackupOnlyWhenChosen()
        Dim bak = Path.Combine(Dir, "mat.bak")
        Dim old = File.ReadAllText(Mat)
        RunUi(Sub()
                  Dim m As New FEM2NLMenu : m.Show()
                  ' MenuItem2 is forced on so that the first save over Mat leaves mat.bak holding
                  ' the old text.
                  If Not m.MenuItem2.Checked Then m.MenuItem2.PerformClick()
                  FileDialog(m.MenuFile0, Mat)
                  Dim d = Edit(m)
                  d.TextBox2.Text = "40" : d.Button1.PerformClick()
                  FileDialog(m.MenuFile2, Mat)
                  Assert.Equal(old, File.ReadAllText(bak))
                  Assert.Contains(", 40, ", File.ReadAllText(Mat))
                  File.Delete(bak)
                  ' Once the option is unchecked, saving over Mat again must leave no mat.bak
                  ' behind.
                  m.MenuItem2.PerformClick()
                  FileDialog(m.MenuFile2, Mat)
                  Assert.False(File.Exists(bak))
                  Assert.Empty(Messages)
              End Sub)
    End Sub

    <Fact>
    Public Sub EntryMistakeAndMissingFileGiveAMessageAndKeepTheFormOpen()
        RunUi(Sub()
                  Dim m As New FEM2NLMenu : m.Show()
                  FileDialog(m.MenuFile0, Mat)
                  Dim d = Edit(m)
                  ' An empty TextBox3 gives the first message, and a non-number in the curve gives
                  ' the second. Neither apply closes the form or sets KdataChange.
                  d.TextBox3.Text = "" : d.Button1.PerformClick()
                  d.TextBox3.Text = "0.001" : d.TextBox5.Text = "2, 0.001, abc, 0.011, 400"
                  d.Button1.PerformClick()
                  Assert.True(d.Visible)
                  Assert.Equal(0, KdataChange)
                  ' A missing file keeps the load dialog open with the third message, and SigCurve
                  ' still holds the 200 loaded earlier.
                  FileDialog(m.MenuFile0, Path.Combine(Dir, "none.dat"))
                  Assert.True(Application.OpenForms.OfType(Of FEM2NLDat6)().Single().Visible)
                  Assert.Equal({"データエラー|収束判定比を正の数値で入力してください！",
                                "データエラー|材料 1の応力－歪み曲線を数値で入力してください！",
                                "ファイルエラー|材料データファイルを読み込めません！"}, Messages)
                  Assert.Equal(200, SigCurve(1, 1))
              End Sub)
    End Sub
End Class

''' <summary>Reports of a plane and an axisymmetric stub run, made once by the calculation job.</summary>
Public Class PostReports
    Implements IDisposable
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    Public ReadOnly Plane, Axi As String

    Public Sub New()
        Directory.CreateDirectory(Dir)
        ' Both reports are made once and shared by every PostTests test. Each stub is first copied
        ' into Dir, so the report names the copy, which is the path the missing-file test
        ' rewrites.
        Plane = Make("plane.dat") : Axi = Make("axi.dat")
    End Sub

    Private Function Make(ByVal nm As String) As String
        Dim rep As String = ""
        Dim f = Path.Combine(Dir, nm)
        File.Copy(StubPath(nm), f)
        ' rep is declared outside the lambda so that the report name can be carried out of RunUi.
        RunUi(Sub() rep = CalcTests.RunCalc(f, StubPath("mat.dat")))
        Return rep
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Dir, True)
    End Sub
End Class

Public Class PostTests
    Implements IClassFixture(Of PostReports)
    Private ReadOnly R As PostReports

    Public Sub New(ByVal r As PostReports)
        Me.R = r
    End Sub

    '      Opens FEM2NLPost through the menu item of the job, on the report rep, checks that the window holds
    '      every control it shows, and presses 設定.
    Private Function Post(ByVal item As Integer, ByVal rep As String) As FEM2NLPost
        Dim m As New FEM2NLMenu : m.Show()
        Fy = rep
        ' Item 1 to 4 picks one of the four menu jobs, and all four open the same FEM2NLPost
        ' window.
        Dim items = {m.menuContour, m.menuDisp, m.MenuPostM, m.MenuPostKD}
        items(item - 1).PerformClick()
        Dim p = Application.OpenForms.OfType(Of FEM2NLPost)().Single()
        For Each c As Control In p.Controls
            If c.Visible Then Assert.True(p.ClientRectangle.Contains(c.Bounds), c.Name)
        Next
        ' Button1 is pressed here, so every caller starts with the job's first result or its first
        ' error message.
        p.Button1.PerformClick()
        Return p
    End Function

    <Fact>
    Public Sub ContourLegendRunsFromTheColumnMinimumToItsMaximum()
        For Each rep In {R.Plane, R.Axi}
            RunUi(Sub()
                      Dim p = Post(1, rep)
                      Dim a = File.ReadAllLines(rep)
                      ' The line after the heading lists the column names between ＜ and ＞,
                      ' separated by 、. Data rows follow up to a line starting with -.
                      Dim h = Array.IndexOf(a, "＊＊ 節点応力の出力 ＊＊") + 1
                      Dim names = a(h).Trim("＜"c, "＞"c).Split("、"c)
                      ' Each selected column must set Vmin and Vmax to that column's own minimum
                      ' and maximum and leave an image behind.
                      For Each nm In {"σmises", names(1)}
                          p.ComboBox1.SelectedItem = nm
                          Dim col = Array.IndexOf(names, nm)
                          Dim v = a.Skip(h + 1).TakeWhile(Function(s) Not s.StartsWith("-")).Select(Function(s) Val(s.Split(","c)(col)))
                          Assert.Equal(v.Min(), p.Vmin)
                          Assert.Equal(v.Max(), p.Vmax)
                          Assert.NotNull(p.PictureBox1.Image)
                      Next
                  End Sub)
        Next
    End Sub

    <Fact>
    Public Sub LargerFactorMovesTheLoadedEndFurtherDown()
        RunUi(Sub()
                  Dim p = Post(2, R.Plane)
                  Assert.True(Val(p.TextBox2.Text) > 0)
                  p.TextBox2.Text = "10"
                  ' YD is read straight after each TextBox2 assignment, so a new factor must take
                  ' effect without pressing Button1 again.
                  Dim y1 = p.YD(23)
                  p.TextBox2.Text = "100"
                  Assert.True(p.YD(23) < y1 AndAlso y1 < 10)
              End Sub)
    End Sub

    <Fact>
    Public Sub RoundingWritesTheReportWithThreeSignificantDigits()
        RunUi(Sub()
                  Dim p = Post(3, R.Plane)
                  Dim outp = Path.Combine(R.Dir, "planeNLR.rep")
                  Assert.Contains("端数処理|" & outp, Messages.Single())
                  Dim a = File.ReadAllLines(R.Plane), b = File.ReadAllLines(outp)
                  Assert.Equal(a.Length, b.Length)
                  For i = 0 To a.Length - 1
                      Dim wa = a(i).Split(","c), wb = b(i).Split(","c)
                      For j = 0 To wa.Length - 1
                          ' Only fields of multi-field lines that are numeric and contain a point
                          ' get rounded. E2 keeps three significant digits, so 0.0123456 becomes
                          ' 1.23E-002, that is 0.0123. All other fields must match exactly.
                          If wa.Length > 1 AndAlso IsNumeric(wa(j)) AndAlso wa(j).Contains(".") Then
                              Assert.Equal(CDbl(CDbl(wa(j)).ToString("E2")), CDbl(wb(j)))
                          Else
                              Assert.Equal(wa(j), wb(j))
                          End If
                      Next
                  Next
              End Sub)
    End Sub

    <Fact>
    Public Sub KeyValuesShowTheReportLines()
        RunUi(Sub()
                  Dim p = Post(4, R.Axi)
                  Dim a = File.ReadAllLines(R.Axi)
                  Dim k = Array.IndexOf(a, "＜最大値データ＞")
                  ' The maxima block up to END and the iteration-count line must each appear
                  ' verbatim in TextBox5.
                  For Each s In a.Skip(k).TakeWhile(Function(x) Not x.StartsWith("END")).Concat(a.Where(Function(x) x.StartsWith("収束計算回数")))
                      Assert.Contains(s, p.TextBox5.Text)
                  Next
              End Sub)
    End Sub

    <Fact>
    Public Sub MissingReportOrFem2dFileGivesAMessageAndNoDrawing()
        Dim bad = Path.Combine(R.Dir, "bad.rep")
        File.WriteAllText(bad, File.ReadAllText(R.Plane).Replace(Path.Combine(R.Dir, "plane.dat"), Path.Combine(R.Dir, "gone.dat")))
        RunUi(Sub()
                  ' Post's own press on none.rep gives the first message, and the second press on
                  ' bad.rep, whose FEM2D path points at gone.dat, gives the second. Neither may
                  ' produce a picture.
                  Dim p = Post(1, Path.Combine(R.Dir, "none.rep"))
                  p.TextBox1.Text = bad
                  p.Button1.PerformClick()
                  Assert.Equal({"ファイルエラー|計算結果ファイルが見つかりません！", "ファイルエラー|計算結果ファイルのFEM2Dファイルが見つかりません！"}, Messages)
                  Assert.Null(p.PictureBox1.Image)
              End Sub)
    End Sub
End Class

''' <summary>
''' Drives the calculation dialog end to end. RunCalc opens it from a fresh menu, fills in the
''' structure, material and optional thermal file names, presses its button and returns the report
''' name. Column then reads one field from each row under a report heading. The tests write their
''' own input into a per-instance temporary folder: Bar builds a meshed bar, and other tests patch
''' stub files by text replacement. Each report is checked against hand-worked linear, secant,
''' thermal, load-position and error cases. Every run sits in its own RunUi, so each
''' Messages.Single() check sees only that run's message.
''' </summary>
Public Class CalcTests
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())

    Public Sub New()
        Directory.CreateDirectory(Dir)
    End Sub

    ''' <summary>Opens 計算 from the menu, fills the dialog, presses 設定 and returns the report name.</summary>
    Friend Shared Function RunCalc(ByVal fstr As String, ByVal fmt As String, Optional ByVal fhs As String = Nothing) As String
        Dim m As New FEM2NLMenu : m.Show()
        ' Fstruct and KindHSt are set before the menu click because the dialog takes its defaults
        ' from them when it opens. Single() fails the test unless exactly one dialog opened.
        KindHSt = 0 : Fstruct = fstr
        m.menuCal0.PerformClick()
        Dim c = Application.OpenForms.OfType(Of FEM2NLCalc)().Single()
        ' RadioButton2 is chosen before the thermal name is typed, because choosing it fills
        ' TextBox3 with a name derived from the structure file. Passing Nothing runs without
        ' thermal load.
        If fhs IsNot Nothing Then c.RadioButton2.PerformClick() : c.TextBox3.Text = fhs
        c.TextBox1.Text = fstr : c.TextBox6.Text = fmt
        c.Button1.PerformClick()
        Return c.TextBox2.Text
    End Function

    ''' <summary>Plane-stress bar 100 x 10 (E 200000, ν 0.3, t 1), x fixed at x = 0, edge tension p at x = 100.</summary>
    Private Function Bar(ByVal p As Double) As String
        Dim f = Path.Combine(Dir, "bar.dat")
        Dim s As New List(Of String) From {"bar", "1, 23, 4, 1"}
        For k = 1 To 23
            ' j is the row: nodes 1–9 lie at y = 0, 10–14 at y = 5 and 15–23 at y = 10. The mid
            ' row holds only corner columns, so i = 2·(k − 10) gives 0, 2, …, 8. In the outer rows
            ' the subtracted offset is 0 for j = 0 and 14 for j = 2, so k = 15 gives i = 0 and k =
            ' 23 gives i = 8. In every row x = 12.5·i therefore runs from 0 to 100.
            Dim j = If(k <= 9, 0, If(k <= 14, 1, 2)), i = If(j = 1, 2 * (k - 10), (k - 1 - 9 * j \ 2 - 5 * (j \ 2)) Mod 9)
            s.Add(k & ", " & 12.5 * i & ", " & 5 * j)
        Next
        For e = 1 To 4
            ' Element e spans x = 25(e − 1) to 25e. For e = 1 the nodes are 1, 2, 3 along the
            ' bottom, 11 at mid height on x = 25, then 17, 16, 15 along the top and 10 at mid
            ' height on x = 0, going once round the element.
            Dim a = 2 * e - 1
            s.Add(e & ", " & a & ", " & a + 1 & ", " & a + 2 & ", " & 10 + e & ", " & a + 16 & ", " & a + 15 & ", " & a + 14 & ", " & 9 + e & ", 1")
        Next
        ' The three restraint lines are for nodes 1, 10 and 15, the nodes at x = 0. The load line
        ' names element 4, the only element with nodes at x = 100.
        s.AddRange({"1, 200000, 0.3, 1, 0", "3", "1, 1, 1, 0, 0", "10, 1, 0, 0, 0", "15, 1, 0, 0, 0", "0", "0", "0", "0", "1", "4, 2, " & p & ", 0", "0, 0, 0, 0", "0, 0"})
        File.WriteAllLines(f, s)
        Return f
    End Function

    Private Function Column(ByVal rep As String, ByVal head As String, ByVal col As Integer) As Double()
        ' Skip(2) drops the heading and the column-name line after it, and rows stop at the next
        ' line starting with ---. Val reads the field's leading number, so result i belongs to the
        ' i-th printed row, which the tests index as node i + 1.
        Dim w = File.ReadAllLines(rep).SkipWhile(Function(l) Not l.StartsWith(head)).Skip(2).TakeWhile(Function(l) Not l.StartsWith("---"))
        Return w.Select(Function(l) Val(l.Split(","c)(col))).ToArray()
    End Function

    <Fact>
    Public Sub BarGivesTheClosedFormLinearAndSecantResults()
        Dim mat = Path.Combine(Dir, "m.dat")
        RunUi(Sub()
                  ' Linear case: σ = 100 over length 100 gives an end displacement of
                  ' 100·100/200000 = 0.05, and every nodal σx must equal the applied 100.
                  File.WriteAllLines(mat, {"linear", "1, 1, 0.001, 0", "1, 0"})
                  Dim rep = RunCalc(Bar(100), mat)
                  Assert.Equal(100 * 100 / 200000, Column(rep, "＊＊ 変位等の出力", 1).Max(), 5)
                  Assert.All(Column(rep, "＊＊ 節点応力の出力", 1), Sub(v) Assert.Equal(100, v, 2))
              End Sub)
        ' Bilinear curve: 200000 up to 0.0005, then 50000. Each pass takes the secant modulus at the
        ' equivalent strain (2/3)·εx·√(1+ν+ν²) of the previous one.
        RunUi(Sub()
                  File.WriteAllLines(mat, {"bilinear", "1, 50, 0.0001, 0", "1, 2, 0.0005, 100, 0.0105, 600"})
                  Dim rep = RunCalc(Bar(150), mat)
                  Dim n = CInt(Val(File.ReadAllLines(rep).First(Function(l) l.StartsWith("収束計算回数")).Split(","c)(1)))
                  ' c = (2/3)·√1.39 ≈ 0.786, and ex starts at the first pass's linear strain,
                  ' 150/200000 = 0.00075.
                  Dim ex = 150 / 200000.0, c = 2 / 3 * Math.Sqrt(1.3 + 0.09)
                  For k = 2 To n
                      Dim eq = c * ex
                      ' The loop replays the passes after the first. In the second pass eq ≈
                      ' 0.000589, the secant modulus is (100 + 50000·0.000089)/0.000589 ≈ 177000,
                      ' and so ex ≈ 0.00085.
                      ex = 150 / ((100 + 50000 * (eq - 0.0005)) / eq)
                  Next
                  Assert.True(n > 3)
                  ' σx stays 150 whatever the modulus, because the axial force in the bar equals
                  ' the applied load.
                  Assert.Equal(ex * 100, Column(rep, "＊＊ 変位等の出力", 1).Max(), 4)
                  Assert.All(Column(rep, "＊＊ 節点応力の出力", 1), Sub(v) Assert.Equal(150, v, 1))
              End Sub)
    End Sub

    <Fact>
    Public Sub EveryStubRunsToAFullReport()
        For Each s In {"plane", "strain", "plate", "axi"}
            RunUi(Sub()
                      Dim rep = RunCalc(StubPath(s & ".dat"), StubPath("mat.dat"))
                      Assert.StartsWith("計算確認|計算が終了しました。", Messages.Single())
                      Dim txt = File.ReadAllText(rep)
                      File.Delete(rep)
                      For Each h In {"＊＊ 変位等の出力 ＊＊", "＊＊ 節点応力の出力 ＊＊", "＊＊ 拘束節点の反力 ＊＊", "＜最大値データ＞", "END"}
                          Assert.Contains(h, txt)
                      Next
                  End Sub)
        Next
    End Sub

    <Fact>
    Public Sub ThermalRunUsesTheThermalFile()
        Dim plain = "", hot = ""
        RunUi(Sub() plain = RunCalc(StubPath("axi.dat"), StubPath("mat.dat")))
        RunUi(Sub() hot = RunCalc(StubPath("axi.dat"), StubPath("mat.dat"), StubPath("axiH.dat")))
        Assert.Contains("熱応力条件データ（手書き）厚肉円筒の半径方向温度勾配", File.ReadAllText(hot))
        Assert.NotEqual(Column(plain, "＊＊ 節点応力の出力", 3), Column(hot, "＊＊ 節点応力の出力", 3))
        File.Delete(plain) : File.Delete(hot)
    End Sub

    <Fact>
    Public Sub LoadedColumnKeepsItsThermalExpansion()
        ' Column 10 x 50 (E 70000, ν 0.33, t 2) under 1400 on its top nodes (σy 70), heated by 100 (α 1e-5).
        Dim fem = Path.Combine(Dir, "col.dat"), mat = Path.Combine(Dir, "m.dat"), hst = Path.Combine(Dir, "colH.dat")
        ' The nodes lie on x = 0, 5, 10 at y steps of 12.5. Node 1 is fixed in both directions and
        ' nodes 2 and 3 only vertically, so the column can spread freely. The top loads are split
        ' 1 : 4 : 1 and add up to 1400.
        File.WriteAllLines(fem, {"column", "1, 13, 2, 1", "1, 0, 0", "2, 5, 0", "3, 10, 0", "4, 0, 12.5", "5, 10, 12.5", "6, 0, 25", "7, 5, 25",
                                 "8, 10, 25", "9, 0, 37.5", "10, 10, 37.5", "11, 0, 50", "12, 5, 50", "13, 10, 50", "1, 1, 2, 3, 5, 8, 7, 6, 4, 1",
                                 "2, 6, 7, 8, 10, 13, 12, 11, 9, 1", "1, 70000, 0.33, 2, 0", "3", "1, 1, 1, 0, 0", "2, 0, 1, 0, 0", "3, 0, 1, 0, 0",
                                 "0", "0", "3", "11, 0, 233.333333", "12, 0, 933.333333", "13, 0, 233.333333", "0", "0", "0, 0, 0, 0", "0, 0"})
        File.WriteAllLines(mat, {"linear", "1, 20, 0.001, 0", "1, 0"})
        ' With α = 1e-5, the rise of 100 from 20 to 120 gives a free thermal strain of 0.001.
        File.WriteAllLines(hst, {"heated", "col.dat", "1, 1, 1", "1, 1E-05", "1, 120, 20"})
        RunUi(Sub()
                  Dim rep = RunCalc(fem, mat, hst)
                  Dim dx = Column(rep, "＊＊ 変位等の出力", 1), dy = Column(rep, "＊＊ 変位等の出力", 2)
                  For Each n In {11, 12, 13}
                      ' (σy/E + αΔT)·50 = (0.001 + 0.001)·50 = 0.1 at each top node. Each
                      ' displacement is indexed by node number − 1.
                      Assert.Equal((70 / 70000 + 0.001) * 50, dy(n - 1), 5)
                  Next
                  For Each n In {3, 5, 8, 10, 13}
                      ' For the nodes on x = 10: (−0.33·0.001 + 0.001)·10 = 0.0067.
                      Assert.Equal((-0.33 * 70 / 70000 + 0.001) * 10, dx(n - 1), 5)
                  Next
                  ' Free expansion adds no stress, so σx stays 0 and σy keeps the mechanical 70.
                  Assert.All(Column(rep, "＊＊ 節点応力の出力", 1), Sub(v) Assert.Equal(0, v, 2))
                  Assert.All(Column(rep, "＊＊ 節点応力の出力", 2), Sub(v) Assert.Equal(70, v, 2))
              End Sub)
    End Sub

    <Fact>
    Public Sub LoadJustOffTheTopEdgeGoesToItsElement()
        ' strain.dat's coordinate load moved to (7.5, 10) on the top edge, and to 0.01 above it.
        Dim dy As New List(Of Double())
        For Each top In {"10", "10.01"}
            Dim f = Path.Combine(Dir, "edge.dat")
            ' Only the load line changes, to a point on the top edge and then to one 0.01 above
            ' it. Node 10 must move the same in both runs, while the far case in BadData shows
            ' that (30, 10) is rejected.
            File.WriteAllText(f, File.ReadAllText(StubPath("strain.dat")).Replace("10, 10, 0, -2000", "7.5, " & top & ", 0, -2000"))
            RunUi(Sub()
                      Dim rep = RunCalc(f, StubPath("mat.dat"))
                      Assert.StartsWith("計算確認|計算が終了しました。", Messages.Single())
                      dy.Add(Column(rep, "＊＊ 変位等の出力", 2))
                  End Sub)
        Next
        Assert.Equal(dy(0)(9), dy(1)(9), 4)
    End Sub

    <Fact>
    Public Sub MaximaCoverEveryMaterialBlock()
        ' strain.dat with its two elements as materials 2 and 1, so node 1 is printed in the second block.
        Dim fem = Path.Combine(Dir, "mats.dat"), mat = Path.Combine(Dir, "m2.dat")
        ' The header's last field becomes 2, the element line ending "6, 1" takes material 2, and
        ' a second, identical material line is added. The two-material mat file matches that
        ' count.
        File.WriteAllText(fem, File.ReadAllText(StubPath("strain.dat")).Replace("2, 13, 2, 1", "2, 13, 2, 2").Replace("6, 1" & vbLf, "6, 2" & vbLf) _
                          .Replace("1, 200000, 0.3, 1, 7.85e-05", "1, 200000, 0.3, 1, 7.85e-05" & vbLf & "2, 200000, 0.3, 1, 7.85e-05"))
        File.WriteAllLines(mat, {"two", "2, 1, 0.001, 0", "1, 0", "2, 0"})
        RunUi(Sub()
                  Dim txt = File.ReadAllLines(RunCalc(fem, mat))
                  Dim rows = txt.SkipWhile(Function(l) Not l.StartsWith("＊＊ 節点応力の出力")).TakeWhile(Function(l) Not l.StartsWith("＊＊ 拘束節点の反力")) _
                                .Where(Function(l) Char.IsDigit(l.Trim()(0))).Select(Function(l) l.Split(","c).Select(Function(v) Val(v)).ToArray()).ToArray()
                  Dim maxima = txt.SkipWhile(Function(l) Not l.StartsWith("＜最大値データ＞")).Where(Function(l) l.StartsWith("σ") OrElse l.StartsWith("τ")).ToArray()
                  Assert.Equal(8, maxima.Length)
                  For i = 1 To 8
                      Dim k = i, v = rows.Select(Function(r) r(k)), m = Val(maxima(i - 1).Split(","c)(1))
                      ' Column 6 is checked against its minimum and column 5 against its maximum.
                      ' Every other column is checked against its largest-magnitude value with its
                      ' sign kept, so between −3 and 2 the expected value is −3.
                      Assert.Equal(If(i = 6, v.Min(), If(i = 5, v.Max(), v.OrderBy(Function(a) -Math.Abs(a)).First())), m, 2)
                  Next
              End Sub)
    End Sub

    <Fact>
    Public Sub BadDataIsReportedAndNotRun()
        Dim bad = Path.Combine(Dir, "bad.dat"), two = Path.Combine(Dir, "two.dat"), fem = Path.Combine(Dir, "f.dat"), far = Path.Combine(Dir, "far.dat")
        File.WriteAllText(bad, "title" & vbLf & "x, y" & vbLf)
        File.WriteAllLines(two, {"two", "2, 1, 0.001, 0", "1, 0", "2, 0"})
        ' This file carries two faults at once, a load on element 9 and E = 0, and the expected
        ' text lists both, each followed by a line break.
        File.WriteAllText(fem, File.ReadAllText(StubPath("plane.dat")).Replace("4, 2, 100, 0", "9, 2, 100, 0").Replace("1, 200000, 0.3, 1,", "1, 0, 0.3, 1,"))
        File.WriteAllText(far, File.ReadAllText(StubPath("strain.dat")).Replace("10, 10, 0, -2000", "30, 10, 0, -2000"))
        ' Each case is structure, material, thermal file or Nothing, plus the expected message.
        ' axiH.dat names axi.dat, so pairing it with plane.dat is a mismatch.
        Dim cases = {({Path.Combine(Dir, "none.dat"), StubPath("mat.dat"), Nothing}, "オープンエラー|FEM2Dファイルが開けません！"),
                     ({StubPath("plane.dat"), bad, Nothing}, "ファイルエラー|材料データファイルを読み込めません！"),
                     ({StubPath("plane.dat"), two, Nothing}, "入力エラー|FEM2Dファイルと材料ファイルで材料データ数が違います！"),
                     ({StubPath("plane.dat"), StubPath("mat.dat"), StubPath("axiH.dat")}, "ファイルエラー|熱応力条件ファイルのFEM2Dファイルが違います！"),
                     ({StubPath("plate.dat"), StubPath("mat.dat"), StubPath("axiH.dat")}, "ファイルエラー|板の曲げでは熱応力解析はできません！"),
                     ({fem, StubPath("mat.dat"), Nothing}, "データエラー|面荷重の要素番号 9が範囲外" & vbCrLf & "材料 1のヤング係数が0以下" & vbCrLf),
                     ({far, StubPath("mat.dat"), Nothing}, "データエラー|座標位置荷重の座標が構造外にあります！")}
        For Each c In cases
            RunUi(Sub()
                      Dim rep = RunCalc(c.Item1(0), c.Item1(1), c.Item1(2))
                      Assert.Equal(c.Item2, Messages.Single())
                      ' Only the stopped run leaves a report: its header, written out on closing, without END.
                      Assert.Equal(c.Item1(0) = far, File.Exists(rep))
                      If File.Exists(rep) Then Assert.StartsWith("＜＜２Ｄ非線形弾性解析の計算結果＞＞", File.ReadAllText(rep)) : Assert.DoesNotContain("END", File.ReadAllText(rep))
                      Assert.Single(Application.OpenForms.OfType(Of FEM2NLMenu)())
                      Assert.All(Application.OpenForms.OfType(Of FEM2NLCal3)(), Sub(f) Assert.True(f.IsDisposed))
                  End Sub)
        Next
    End Sub
End Class

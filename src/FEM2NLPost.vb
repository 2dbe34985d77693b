''' <summary>
''' Post-processing of a report written by FEM2NLCal3. KindPost selects the job: 1 stress contour
''' plot, 2 displaced shape, 3 copy of the report with rounded numbers, 4 key values.
''' </summary>
Public Class FEM2NLPost
    Inherits System.Windows.Forms.Form

    '      計算結果ファイルから読んだデータ
    '   Disp(n,j)  節点nの変位（j=1～Ndim）、Ndisp  変位の行数
    '   Sval(k,n,j)  材料k、節点nの応力（見出しのj番目）、Shas(k,n)  1:値あり
    '   Sname(j)  節点応力の見出し（0:節点番号）
    '   KeyTxt  主要値の表示文
    '   Kread  1:読み込み済み（コンボボックス、倍率の変更で再作画）
    Private Disp(,) As Double
    ''' <summary>
    ''' The third dimension is 0 until the first stress heading is read in ResRead.
    ''' </summary>
    Private Sval(,,) As Double
    Private Shas(,) As Integer
    Private Sname() As String
    ''' <summary>
    ''' Ndisp counts displacement lines; Button1 compares it with Npoint.
    ''' </summary>
    Private Ndisp, Kread As Integer
    Private KeyTxt As String
    '      作画の座標変換（px = Ox + Sc*x、py = Oy - Sc*y）
    Private Sc, Ox, Oy As Single
    '      作画結果
    '   Vmin,Vmax  凡例の最小値、最大値
    '   XD(),YD()  変位後の節点座標
    Friend Vmin, Vmax As Double
    ''' <summary>
    ''' XD and YD are filled by DispDraw.
    ''' </summary>
    Friend XD(), YD() As Single

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Private Sub FEM2NLPost_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fy2 As String
        fy2 = ""
        TextBox1.Text = Fy
        FileName((Fy), fy2)
        ' The offered output name is the report name without its extension plus "R.rep".
        TextBox4.Text = fy2 & "R.rep"
        ' Only the controls of the selected job are shown.
        Select Case KindPost
            Case 1
                Label1.Text = "等高線図の作画"
            Case 2
                Label1.Text = "変位図の作画"
            Case 3
                Label1.Text = "解析結果の端数処理"
            Case Else
                Label1.Text = "解析結果の主要値表示"
        End Select
        Label2.Visible = (KindPost = 1)
        ComboBox1.Visible = (KindPost = 1)
        Label3.Visible = (KindPost = 2)
        TextBox2.Visible = (KindPost = 2)
        Label4.Visible = (KindPost = 3)
        TextBox3.Visible = (KindPost = 3)
        Button4.Visible = (KindPost = 3)
        TextBox4.Visible = (KindPost = 3)
        TextBox5.Visible = (KindPost = 4)
        PictureBox1.Visible = (KindPost < 3)
        ' The rounding job shows no picture, so the form is cut to end 12 pixels below TextBox4.
        If KindPost = 3 Then Me.ClientSize = New System.Drawing.Size(Me.ClientSize.Width, TextBox4.Bottom + 12)
    End Sub

    ''' <summary>
    ''' Reads the report and the FEM2D file named in it, then runs the job of KindPost. A missing
    ''' file leaves the picture and the key values empty.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i, j As Integer
        Dim fd, s As String
        Dim buf() As String
        ' Kread is cleared first, so change events raised while controls are refilled do not draw
        ' with old data.
        Kread = 0
        PictureBox1.Image = Nothing
        TextBox5.Text = ""
        Fy = TextBox1.Text
        '******** 計算結果ファイルの確認 *********
        If System.IO.File.Exists(Fy) = False Then
            MsgBox("計算結果ファイルが見つかりません！", , "ファイルエラー")
            Exit Sub
        End If
        ' The whole report is held in memory, and both ResRead and RoundOut work from these lines.
        buf = System.IO.File.ReadAllLines(Fy)
        fd = ""
        For i = 0 To UBound(buf)
            If buf(i).StartsWith("［FEM2Dデータファイル］,") Then
                ' The FEM2D path is everything after the first comma of the marker line.
                fd = Mid(buf(i), InStr(buf(i), ",") + 1)
                Exit For
            End If
        Next
        '******** FEM2Dファイルの読み込み *********
        If fd = "" Or System.IO.File.Exists(fd) = False Then
            MsgBox("計算結果ファイルのFEM2Dファイルが見つかりません！", , "ファイルエラー")
            Exit Sub
        End If
        Try
            ' The structure file is read first because ResRead sizes its arrays from Npoint and
            ' Nmat.
            FEM2FileU(fd)
        Catch ex As Exception
            MsgBox("FEM2Dファイルを読み込めません！", , "ファイルエラー")
            Exit Sub
        End Try
        Try
            ResRead(buf)
        Catch ex As Exception
            MsgBox("計算結果ファイルを読み込めません！", , "ファイルエラー")
            Exit Sub
        End Try
        If KindPost = 3 Then
            ' Rounding needs no displacements, so it runs before the checks below.
            RoundOut(buf)
            Exit Sub
        End If
        ' A run that did not converge writes no displacements and no stresses.
        If Ndisp = 0 Then
            MsgBox("計算結果ファイルに変位・応力の出力がありません！", , "データエラー")
            Exit Sub
        End If
        ' Disp is indexed by node number, so the report must cover exactly the mesh's nodes.
        If Ndisp <> Npoint Then
            MsgBox("計算結果ファイルとFEM2Dファイルの節点数が違います！", , "データエラー")
            Exit Sub
        End If
        Select Case KindPost
            Case 1
                '      見出しの応力成分（節点番号、θpsを除く）、前の選択を残す
                s = ComboBox1.Text
                ComboBox1.Items.Clear()
                For j = 1 To UBound(Sname)
                    If Sname(j) <> "θps" Then ComboBox1.Items.Add(Sname(j))
                Next
                If ComboBox1.Items.Contains(s) Then
                    ComboBox1.SelectedItem = s
                Else
                    ' Selecting an item raises SelectedIndexChanged, but Kread is still 0, so the
                    ' plot is drawn only by the ContourDraw call below.
                    ComboBox1.SelectedIndex = 0
                End If
                Kread = 1
                ContourDraw()
            Case 2
                Kread = 1
                ' A plate in bending has no in-plane shape to scale, so the factor box is
                ' disabled.
                TextBox2.Enabled = (Ntype <> 3)
                ' Kread is already 1 here, so setting the text can also redraw through
                ' TextBox2_TextChanged.
                TextBox2.Text = LTrim(Str(DispFactor()))
                DispDraw()
            Case Else
                TextBox5.Text = KeyTxt
                ' A selection length of 0 leaves the copied text unselected.
                TextBox5.SelectionLength = 0
        End Select
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim fy2 As String
        fy2 = ""
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|計算結果ファイル(*.rep)|*.rep"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fy
        OpenFileDialog1.ShowDialog()
        If (KfileOK > 0) Then
            ' Fy changes only when the dialog ends with OK.
            Fy = OpenFileDialog1.FileName
            TextBox1.Text = Fy
            ' The rounded copy is offered as "beamNLR.rep" beside "beamNL.rep".
            FileName((Fy), fy2)
            TextBox4.Text = fy2 & "R.rep"
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        KfileOK = 0
        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|計算結果ファイル(*.rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = TextBox4.Text
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        If (KfileOK > 0) Then
            TextBox4.Text = SaveFileDialog1.FileName
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        If Kread = 1 And KindPost = 1 Then ContourDraw()
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        ' An empty entry, 0 or text Val cannot read gives 0 or less, so no redraw happens.
        If Kread = 1 And KindPost = 2 And Val(TextBox2.Text) > 0 Then DispDraw()
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub

#Region "計算結果ファイルの読み込み"
    '      計算結果ファイル（FEM2NLCal3の出力）の読み込み
    'input   buf  ファイルの各行
    'output  Disp,Ndisp,Sval,Shas,Sname,KeyTxt（読めない場合は例外）
    Private Sub ResRead(ByVal buf() As String)
        Dim i, j, n, km, kblock As Integer
        Dim w() As String
        ' The second dimension of Disp, 3, covers Ndim up to 3. Sval starts with no stress
        ' columns.
        ReDim Disp(Npoint, 3), Shas(Nmat, Npoint), Sval(Nmat, Npoint, 0)
        Ndisp = 0 : km = 1 : kblock = 0
        ' Sname is reset to the node-number heading alone, so a report without a stress block
        ' offers no contour columns.
        Sname = New String() {"節点番号"}
        KeyTxt = ""
        ' kblock: 1 displacement lines, 2 nodal stress lines, 3 maximum-value lines.
        i = 0
        Do While i <= UBound(buf)
            ' These lines are copied to the key values wherever they appear.
            If buf(i).StartsWith("収束計算回数") Or buf(i).StartsWith("非収束計算回数") _
                Or buf(i).StartsWith("最大の相当歪み") Then
                KeyTxt = KeyTxt & buf(i) & vbCrLf
            ElseIf buf(i) = "＊＊ 変位等の出力 ＊＊" Then
                ' The extra step skips the column heading of the displacement block.
                kblock = 1 : i = i + 1
            ElseIf buf(i) = "＊＊ 節点応力の出力 ＊＊" Then
                '      見出し「＜節点番号、σx、…、θps＞」
                i = i + 1
                ' Sname(0) is the node-number heading, so Sname(j) names column j of each stress
                ' line.
                Sname = buf(i).Trim("＜"c, "＞"c).Split("、"c)
                ' The array is resized only at the first heading, and each later material block
                ' fills the same columns.
                If UBound(Sval, 3) = 0 Then ReDim Sval(Nmat, Npoint, UBound(Sname))
                kblock = 2
            ElseIf buf(i).StartsWith("材料番号,") Then
                ' The number after the comma selects the material for the stress lines that
                ' follow; km starts at 1.
                km = Val(Mid(buf(i), InStr(buf(i), ",") + 1))
            ElseIf buf(i) = "＜最大値データ＞" Then
                kblock = 3
                KeyTxt = KeyTxt & vbCrLf & buf(i) & vbCrLf
            ElseIf kblock = 3 Then
                If buf(i).StartsWith("END") Then
                    kblock = 0
                Else
                    KeyTxt = KeyTxt & buf(i) & vbCrLf
                End If
            ElseIf kblock > 0 Then
                '      「節点番号, 値, …」の行、それ以外で区切り終わり
                w = buf(i).Split(","c)
                ' A line whose first field is not a number, such as a blank line, ends the current
                ' block.
                If IsNumeric(w(0)) = False Then
                    kblock = 0
                Else
                    ' Values are stored by the node number in the line, while Ndisp counts lines.
                    n = Val(w(0))
                    If kblock = 1 Then
                        Ndisp = Ndisp + 1
                        For j = 1 To UBound(w)
                            Disp(n, j) = Val(w(j))
                        Next
                    Else
                        ' Shas marks which nodes appear in material km's block. ContourDraw takes
                        ' its minimum and maximum only over marked entries.
                        Shas(km, n) = 1
                        For j = 1 To UBound(w)
                            Sval(km, n, j) = Val(w(j))
                        Next
                    End If
                End If
            End If
            i = i + 1
        Loop
    End Sub
#End Region

#Region "端数処理"
    '      有効桁数での丸め
    'input   v  値、nd  有効桁数
    Private Function SigRound(ByVal v As Double, ByVal nd As Integer) As Double
        Dim ci As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
        ' The "E" format with nd-1 decimals keeps nd significant digits: 123.456 with nd 3 gives
        ' "1.23E+002", read back as 123.
        Return Double.Parse(v.ToString("E" & (nd - 1), ci), ci)
    End Function

    '      端数処理した計算結果ファイルの出力
    '      カンマ区切りの数値（小数点か指数のあるもの）だけを丸め、節点番号、回数、文字の行はそのまま
    'input   buf  計算結果ファイルの各行
    'output  none
    Private Sub RoundOut(ByVal buf() As String)
        Dim i, j, nd As Integer
        Dim fout, s As String
        Dim w() As String
        Dim obuf(UBound(buf)) As String
        nd = Val(TextBox3.Text)
        If nd < 1 Or nd > 15 Then
            MsgBox("有効桁数は1～15で指定してください！", , "データエラー")
            Exit Sub
        End If
        fout = TextBox4.Text
        ' The output may not be the report that is being read.
        If fout = "" Or fout = Fy Then
            MsgBox("端数処理の出力ファイル名が正しくありません！", , "データエラー")
            Exit Sub
        End If
        For i = 0 To UBound(buf)
            w = buf(i).Split(","c)
            For j = 0 To UBound(w)
                s = Trim(w(j))
                ' Only lines with a comma are changed, and only fields with a point or an
                ' exponent. Whole numbers such as node numbers and counts stay as they are, while
                ' 1.23456 with nd 3 becomes 1.23.
                If UBound(w) > 0 And IsNumeric(s) And (InStr(s, ".") > 0 Or InStr(UCase(s), "E") > 0) Then
                    ' The spaces around the number are kept, so the columns stay where they were.
                    w(j) = w(j).Replace(s, LTrim(Str(SigRound(Val(s), nd))))
                End If
            Next
            ' The fields are joined with the commas removed by Split, so the line keeps its
            ' layout.
            obuf(i) = String.Join(",", w)
        Next
        Try
            System.IO.File.WriteAllLines(fout, obuf)
        Catch ex As Exception
            MsgBox(fout & "に書き込めません！", , "ファイルエラー")
            Exit Sub
        End Try
        MsgBox(fout & vbCrLf & "に有効桁数" & Str(nd) & "桁で出力しました。", , "端数処理")
        Me.Close()
    End Sub
#End Region

#Region "作画"
    '      作画範囲から座標変換を設定（上端の表題欄30を除く）
    'input   xmin,xmax,ymin,ymax  作画範囲、w,h  作画領域の幅と高さ
    Private Sub ScaleSet(ByVal xmin As Single, ByVal xmax As Single, ByVal ymin As Single, _
    ByVal ymax As Single, ByVal w As Integer, ByVal h As Integer)
        ' The smaller of the two ratios makes the whole range fit. The 1e-30 floor avoids dividing
        ' by zero for a flat range. The top 30 pixels are left for the title.
        Sc = Math.Min(w / Math.Max(xmax - xmin, 1.0E-30), (h - 30) / Math.Max(ymax - ymin, 1.0E-30))
        ' The drawing is centred horizontally: with w 400, range 0..10 and Sc 30, Ox = (400-300)/2
        ' = 50.
        Ox = (w - Sc * (xmax - xmin)) / 2 - Sc * xmin
        ' Screen y grows downward, hence the minus in PtF. With h 330, Sc 30 and range 0..5, Oy =
        ' 255, so y=5 maps to 105 and the band 105..255 is centred in 30..330.
        Oy = 30 + (h - 30 + Sc * (ymax - ymin)) / 2 + Sc * ymin
    End Sub

    Private Function PtF(ByVal x As Double, ByVal y As Double) As System.Drawing.PointF
        Return New System.Drawing.PointF(Ox + Sc * x, Oy - Sc * y)
    End Function

    '      ８節点要素の形状関数（節点1(-1,-1)から反時計回り、奇数が角、偶数が辺中央）
    'input   s,t  自然座標
    'output  sn(1)～sn(8)
    Private Sub ShapeN(ByVal s As Double, ByVal t As Double, ByVal sn() As Double)
        Dim i As Integer
        Dim si() As Double = {0, -1, 0, 1, 1, 1, 0, -1, -1}
        Dim ti() As Double = {0, -1, -1, -1, 0, 1, 1, 1, 0}
        For i = 1 To 8
            ' Nodes 2 and 6 lie on s=0 and nodes 4 and 8 on t=0, and the corners use the third
            ' formula. At s=t=0, each corner weight is -1/4 and each mid-side weight is 1/2, which
            ' sum to 1.
            If si(i) = 0 Then
                sn(i) = (1 - s * s) * (1 + t * ti(i)) / 2
            ElseIf ti(i) = 0 Then
                sn(i) = (1 + s * si(i)) * (1 - t * t) / 2
            Else
                sn(i) = (1 + s * si(i)) * (1 + t * ti(i)) * (s * si(i) + t * ti(i) - 1) / 4
            End If
        Next
    End Sub

    '      等高線の帯の色（0:青～9:赤）
    Private Function BandColor(ByVal k As Integer) As System.Drawing.Color
        ' h falls from 4 for band 0 to 0 for band 9, running blue, cyan, green, yellow, red. Band
        ' 5 gives h ≈ 1.778 and the colour (57, 255, 0).
        Dim h As Single = 4 * (1 - k / 9)
        If h <= 1 Then
            Return System.Drawing.Color.FromArgb(255, CInt(255 * h), 0)
        ElseIf h <= 2 Then
            Return System.Drawing.Color.FromArgb(CInt(255 * (2 - h)), 255, 0)
        ElseIf h <= 3 Then
            Return System.Drawing.Color.FromArgb(0, 255, CInt(255 * (h - 2)))
        Else
            Return System.Drawing.Color.FromArgb(0, CInt(255 * (4 - h)), 255)
        End If
    End Function

    '      要素の外形（節点1～8）
    Private Sub ElemLine(ByVal g As System.Drawing.Graphics, ByVal p As System.Drawing.Pen, _
    ByVal x() As Single, ByVal y() As Single)
        Dim ie, j As Integer
        Dim pt(7) As System.Drawing.PointF
        For ie = 1 To Nelem
            For j = 1 To 8
                ' The polygon runs through nodes 1 to 8 in order, so each curved side is drawn as
                ' two straight segments.
                pt(j - 1) = PtF(x(NNelem(ie, j)), y(NNelem(ie, j)))
            Next
            g.DrawPolygon(p, pt)
        Next
    End Sub

    ''' <summary>
    ''' Contour plot of the stress column chosen in ComboBox1. Each element takes the values of its
    ''' own material's block, is cut into Ndiv×Ndiv small quadrilaterals in natural coordinates, and
    ''' each is filled with the band of the value interpolated at its centre. The legend runs from the
    ''' column's minimum to its maximum in 10 bands.
    ''' </summary>
    Private Sub ContourDraw()
        Const Ndiv As Integer = 8
        Dim i, j, k, ie, km, ks, kt, nc, wd As Integer
        Dim xmin, xmax, ymin, ymax As Single
        Dim v, xp, yp As Double
        Dim ve(8), xe(8), ye(8), sn(8) As Double
        Dim ss(4), tt(4) As Double
        Dim pt(3) As System.Drawing.PointF
        nc = Array.IndexOf(Sname, ComboBox1.Text)
        ' IndexOf returns -1 for an unknown name and 0 for the node-number heading, and neither is
        ' a stress column.
        If nc < 1 Then Exit Sub
        '      列の最小値、最大値
        k = 0
        For km = 1 To Nmat
            For i = 1 To Npoint
                If Shas(km, i) = 1 Then
                    v = Sval(km, i, nc)
                    If k = 0 Then
                        Vmin = v : Vmax = v : k = 1
                    End If
                    Vmin = Math.Min(Vmin, v) : Vmax = Math.Max(Vmax, v)
                End If
            Next
        Next
        Dim bmp As New System.Drawing.Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
        Dim f As New System.Drawing.Font("ＭＳ ゴシック", 9)
        g.Clear(System.Drawing.Color.White)
        ' The right 150 pixels are kept for the legend.
        wd = bmp.Width - 150
        ' Marking every element makes the AxisCheck that follows span the whole mesh.
        Elem2DPrep()
        AxisCheck(i, 1, Nelem, 1.05, xmin, xmax, ymin, ymax, X, Y)
        ScaleSet(xmin, xmax, ymin, ymax, wd, bmp.Height)
        For ie = 1 To Nelem
            km = NumMat(ie)
            For j = 1 To 8
                ' Values come from the element's own material block, so a node shared by two
                ' materials can show different values on each side.
                ve(j) = Sval(km, NNelem(ie, j), nc)
                xe(j) = X(NNelem(ie, j)) : ye(j) = Y(NNelem(ie, j))
            Next
            For ks = 1 To Ndiv
                For kt = 1 To Ndiv
                    ' Corners of the small quadrilateral counterclockwise, then its centre.
                    ss(0) = -1 + 2 * (ks - 1) / Ndiv : tt(0) = -1 + 2 * (kt - 1) / Ndiv
                    ss(1) = ss(0) + 2 / Ndiv : tt(1) = tt(0)
                    ss(2) = ss(1) : tt(2) = tt(0) + 2 / Ndiv
                    ss(3) = ss(0) : tt(3) = tt(2)
                    ss(4) = ss(0) + 1 / Ndiv : tt(4) = tt(0) + 1 / Ndiv
                    For i = 0 To 4
                        ShapeN(ss(i), tt(i), sn)
                        xp = 0 : yp = 0 : v = 0
                        For j = 1 To 8
                            xp = xp + sn(j) * xe(j) : yp = yp + sn(j) * ye(j) : v = v + sn(j) * ve(j)
                        Next
                        ' Only the four corners are mapped to screen points. After the loop, v
                        ' holds the value at the centre (i=4), and that value picks the band.
                        If i < 4 Then pt(i) = PtF(xp, yp)
                    Next
                    g.FillPolygon(New System.Drawing.SolidBrush(BandColor(BandNum(v))), pt)
                Next
            Next
        Next
        ElemLine(g, System.Drawing.Pens.Black, X, Y)
        '      凡例（上が最大値）
        For k = 0 To 9
            ' Band k is drawn at y = 40+36(9-k), so band 9 is on top at 40 and band 0 ends at 400.
            g.FillRectangle(New System.Drawing.SolidBrush(BandColor(k)), wd + 20, 40 + 36 * (9 - k), 30, 36)
            g.DrawRectangle(System.Drawing.Pens.Black, wd + 20, 40 + 36 * (9 - k), 30, 36)
        Next
        For k = 0 To 10
            v = Vmin + (Vmax - Vmin) * k / 10
            ' The top label is set to Vmax exactly, without the error that the sum above could
            ' add.
            If k = 10 Then v = Vmax
            ' Label k sits 6 pixels above the line y = 40+36(10-k), the edge between bands k-1 and
            ' k.
            g.DrawString(LTrim(Str(CSng(v))), f, System.Drawing.Brushes.Black, wd + 56, 34 + 36 * (10 - k))
        Next
        g.DrawString(ComboBox1.Text, f, System.Drawing.Brushes.Black, wd + 20, 20)
        g.DrawString("等高線図  " & ComboBox1.Text & "  " & Title, f, System.Drawing.Brushes.Black, 4, 4)
        g.Dispose()
        PictureBox1.Image = bmp
    End Sub

    '      値の帯番号（最小値から最大値を10等分、0～9）
    Private Function BandNum(ByVal v As Double) As Integer
        Dim k As Integer
        ' A constant column puts every point in band 0.
        If Vmax <= Vmin Then Return 0
        ' With Vmin 0 and Vmax 100, v 37 gives band 3; v equal to Vmax gives 10, which is clamped
        ' to 9.
        k = Int(10 * (v - Vmin) / (Vmax - Vmin))
        Return Math.Max(0, Math.Min(9, k))
    End Function

    '      既定の変位倍率（最大変位が構造寸法の約10%、有効数字2桁）
    Private Function DispFactor() As Double
        Dim i As Integer
        Dim xmin, xmax, ymin, ymax As Single
        Dim d, dmax As Double
        dmax = 0
        For i = 1 To Npoint
            ' Only the first two components, the in-plane displacement, are measured.
            d = Math.Sqrt(Disp(i, 1) ^ 2 + Disp(i, 2) ^ 2)
            If d > dmax Then dmax = d
        Next
        ' A plate in bending, or a model with no displacement, gets factor 1.
        If Ntype = 3 Or dmax = 0 Then Return 1
        Elem2DPrep()
        AxisCheck(i, 1, Nelem, 1, xmin, xmax, ymin, ymax, X, Y)
        ' A structure 200 wide with dmax 0.37 gives 0.1 × 200 / 0.37 = 54.05, rounded to 54.
        Return SigRound(0.1 * Math.Max(xmax - xmin, ymax - ymin) / dmax, 2)
    End Function

    ''' <summary>
    ''' The mesh in grey and the displaced mesh (node + factor × (d1, d2)) in red. A plate in
    ''' bending (Ntype 3) has no in-plane displacement, so only its mesh is drawn.
    ''' </summary>
    Private Sub DispDraw()
        Dim i As Integer
        Dim fac As Double
        Dim xmin, xmax, ymin, ymax, x1, x2, y1, y2 As Single
        Dim txt As String
        fac = Val(TextBox2.Text)
        ReDim XD(Npoint), YD(Npoint)
        For i = 1 To Npoint
            ' The plate in bending keeps the original coordinates, so its displaced mesh equals
            ' its mesh.
            XD(i) = X(i) : YD(i) = Y(i)
            If Ntype <> 3 Then
                XD(i) = X(i) + fac * Disp(i, 1) : YD(i) = Y(i) + fac * Disp(i, 2)
            End If
        Next
        Dim bmp As New System.Drawing.Bitmap(PictureBox1.Width, PictureBox1.Height)
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
        Dim f As New System.Drawing.Font("ＭＳ ゴシック", 9)
        Dim p As New System.Drawing.Pen(System.Drawing.Color.Red, 2)
        g.Clear(System.Drawing.Color.White)
        Elem2DPrep()
        AxisCheck(i, 1, Nelem, 1.05, xmin, xmax, ymin, ymax, X, Y)
        ' The ranges of the original and displaced meshes are merged, so both fit in the picture.
        AxisCheck(i, 1, Nelem, 1.05, x1, x2, y1, y2, XD, YD)
        ScaleSet(Math.Min(xmin, x1), Math.Max(xmax, x2), Math.Min(ymin, y1), Math.Max(ymax, y2), _
            bmp.Width, bmp.Height)
        ElemLine(g, System.Drawing.Pens.Gray, X, Y)
        If Ntype = 3 Then
            txt = "変位図  板の曲げは面外変位のため変形図なし  " & Title
        Else
            ElemLine(g, p, XD, YD)
            txt = "変位図  倍率" & Str(fac) & "  " & Title
        End If
        g.DrawString(txt, f, System.Drawing.Brushes.Black, 4, 4)
        g.Dispose()
        PictureBox1.Image = bmp
    End Sub
#End Region
End Class

''' <summary>
''' Form for entering or changing the material data: title, iteration settings and each
''' material's stress–strain curve, one line a material.
''' </summary>
Public Class FEM2NLDat1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    '      数値１個の読み取り（材料データファイルの読み込みと同じ書式）
    'input   txt  入力文字列
    'output  v  数値、戻り値  True:数値
    Private Function NumVal(ByVal txt As String, ByRef v As Double) As Boolean
        Return Double.TryParse(Trim(txt), System.Globalization.NumberStyles.Float, _
            System.Globalization.CultureInfo.InvariantCulture, v)
    End Function

    '      数値の表記（材料データファイルと同じ書式）
    Private Function NumTxt(ByVal v As Single) As String
        Return v.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub FEM2NLDat1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i, j, nm As Integer
        Dim txt As String
        If (Ncurve Is Nothing) Then
            '      データなし：空の入力
            TextBox1.Text = ""
            TextBox2.Text = "1"
            TextBox3.Text = "0.001"
            CheckBox1.Checked = False
            TextBox4.Text = "1"
            TextBox5.Text = ""
            Exit Sub
        End If
        ' The number of curves is taken from the arrays, since a FEM2D file read later also sets
        ' Nmat.
        nm = UBound(Ncurve)
        TextBox1.Text = TitleM
        TextBox2.Text = LTrim(Str(NKmax))
        TextBox3.Text = NumTxt(EpsCalc)
        CheckBox1.Checked = (KindDPL = 1)
        TextBox4.Text = LTrim(Str(nm))
        Dim lines(nm - 1) As String
        For i = 1 To nm
            txt = LTrim(Str(Ncurve(i)))
            For j = 1 To Ncurve(i)
                txt = txt & ", " & NumTxt(EpsCurve(i, j)) & ", " & NumTxt(SigCurve(i, j))
            Next
            lines(i - 1) = txt
        Next
        TextBox5.Lines = lines
    End Sub

    ''' <summary>
    ''' Every entry is checked before any shared value is changed, so a mistake leaves the data as
    ''' it was and the form open.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i, j, nk, nm, nmax As Integer
        Dim v, eps As Double
        Dim w() As String
        '******** Iteration settings *********
        If Not NumVal(TextBox2.Text, v) OrElse v < 1 OrElse v <> Int(v) Then
            MsgBox("収束計算の最大回数を１以上の整数で入力してください！", , "データエラー")
            Exit Sub
        End If
        nk = v
        If Not NumVal(TextBox3.Text, eps) OrElse eps <= 0 Then
            MsgBox("収束判定比を正の数値で入力してください！", , "データエラー")
            Exit Sub
        End If
        If Not NumVal(TextBox4.Text, v) OrElse v < 1 OrElse v <> Int(v) Then
            MsgBox("材料数を１以上の整数で入力してください！", , "データエラー")
            Exit Sub
        End If
        nm = v
        '******** Stress-strain curves, one line a material *********
        Dim lines As New List(Of String)(TextBox5.Lines)
        ' Blank lines after the last material are ignored.
        Do While lines.Count > 0 AndAlso Trim(lines(lines.Count - 1)) = ""
            lines.RemoveAt(lines.Count - 1)
        Loop
        If (lines.Count <> nm) Then
            MsgBox("材料数と応力－歪み曲線の行数が違います！", , "データエラー")
            Exit Sub
        End If
        Dim d(nm)() As Double
        nmax = 0
        For i = 1 To nm
            w = lines(i - 1).Split(","c)
            ReDim d(i)(w.Length)
            For j = 1 To w.Length
                If Not NumVal(w(j - 1), d(i)(j)) Then
                    MsgBox("材料" & Str(i) & "の応力－歪み曲線を数値で入力してください！", , "データエラー")
                    Exit Sub
                End If
            Next
            If d(i)(1) < 0 OrElse d(i)(1) <> Int(d(i)(1)) OrElse w.Length <> 2 * d(i)(1) + 1 Then
                MsgBox("材料" & Str(i) & "の点数と歪み・応力の数が合いません！", , "データエラー")
                Exit Sub
            End If
            If d(i)(1) > nmax Then nmax = d(i)(1)
        Next
        '******** Store *********
        TitleM = TextBox1.Text
        NKmax = nk
        EpsCalc = eps
        If CheckBox1.Checked Then
            KindDPL = 1
        Else
            KindDPL = 0
        End If
        Nmat = nm
        ReDim Ncurve(Nmat), EpsCurve(Nmat, nmax), SigCurve(Nmat, nmax)
        For i = 1 To Nmat
            Ncurve(i) = d(i)(1)
            For j = 1 To Ncurve(i)
                EpsCurve(i, j) = d(i)(2 * j)
                SigCurve(i, j) = d(i)(2 * j + 1)
            Next
        Next
        KdataChange = 1
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class

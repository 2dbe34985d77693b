''' <summary>
''' Form for entering or changing the thermal-condition data: title, FEM2D file, kind of temperature
''' data, expansion coefficients by material and temperatures with their initial values.
''' </summary>
Public Class HSt2Dat1
    Inherits System.Windows.Forms.Form
    '   FstructF  節点数、材料数を読み込んだFEM2Dファイル名
    '   NpointF,NmatF  そのFEM2Dファイルの節点数、材料数（-1:未読み込み）
    Private FstructF As String
    ''' <summary>
    ''' Cache of the last FEM2D file read by StructCount. FstructF keeps its name even when the read
    ''' fails, while NpointF and NmatF stay -1 until a read succeeds.
    ''' </summary>
    Private NpointF, NmatF As Integer

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Private Sub HSt2Dat1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i, ierr As Integer
        Dim txt As String
        TextBox1.Text = TitleH
        TextBox2.Text = Fstruct
        If (KindTemp = 0) Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If
        '      線膨張係数（材料番号, 線膨張係数）
        txt = ""
        If Not Alpha Is Nothing Then
            For i = 1 To UBound(Alpha)
                ' Each line is "material, coefficient"; Trim drops the blank that Str puts before
                ' non-negative numbers.
                txt = txt & Trim(Str(i)) & ", " & Trim(Str(Alpha(i))) & vbCrLf
            Next
        End If
        TextBox3.Text = txt
        '      温度（番号, 温度, 初期温度）
        txt = ""
        If Not Temp Is Nothing Then
            For i = 1 To UBound(Temp)
                ' Temp and TempInit share index i, since Button1_Click sizes both to n.
                txt = txt & Trim(Str(i)) & ", " & Trim(Str(Temp(i))) & ", " & Trim(Str(TempInit(i))) & vbCrLf
            Next
        End If
        TextBox4.Text = txt
        ' The cache is cleared before reading, so a failed read leaves counts of -1 and
        ' Button1_Click reads the file again; ierr is ignored because StructCount shows its own
        ' message.
        NpointF = -1 : NmatF = -1 : FstructF = ""
        If (TextBox2.Text <> "") Then StructCount(TextBox2.Text, ierr)
    End Sub

    ''' <summary>
    ''' Every entry is checked before anything is stored; on a fault the form stays open.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i, n, kind, ierr As Integer
        Dim cname As String
        Dim va(0, 0), vt(0, 0) As Single
        '******** FEM2Dファイルの節点数、材料数 *********
        If (TextBox2.Text = "") Then
            MsgBox("FEM2Dファイルが指定されていません！", , "データエラー")
            Exit Sub
        End If
        ' The file is read again only when its name differs from the cached one or the last read
        ' failed.
        If (TextBox2.Text <> FstructF Or NpointF < 0) Then
            StructCount(TextBox2.Text, ierr)
            If (ierr < 0) Then Exit Sub
        End If
        '******** 入力データのチェック *********
        If (RadioButton2.Checked = True) Then
            ' Radio button 2 takes temperatures per material, so the table needs NmatF lines;
            ' otherwise it needs one line per node. The coefficient table always needs NmatF
            ' lines.
            kind = 1 : n = NmatF : cname = "材料数"
        Else
            kind = 0 : n = NpointF : cname = "節点数"
        End If
        ' Both tables are parsed into local arrays first, so a fault in either leaves the shared
        ' data untouched.
        LineRead(TextBox3.Text, 2, NmatF, "線膨張係数", "材料数", va, ierr)
        If (ierr < 0) Then Exit Sub
        LineRead(TextBox4.Text, 3, n, "温度", cname, vt, ierr)
        If (ierr < 0) Then Exit Sub
        '******** データの設定 *********
        TitleH = TextBox1.Text
        Fstruct = TextBox2.Text
        KindTemp = kind
        ' Arrays run 0..n and are filled from 1. Column 1 of va and vt holds the row number and is
        ' not copied.
        ReDim Alpha(NmatF), Temp(n), TempInit(n)
        For i = 1 To NmatF
            Alpha(i) = va(i, 2)
        Next
        For i = 1 To n
            Temp(i) = vt(i, 2) : TempInit(i) = vt(i, 3)
        Next
        ' Hst2Dat6 sets this back to 0 after a load or save.
        KdataChangeH = 1
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim ierr As Integer
        ' KfileOK goes to 1 only in the FileOk handler, so after Cancel the name is kept.
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = TextBox2.Text
        OpenFileDialog1.ShowDialog()
        If (KfileOK > 0) Then
            TextBox2.Text = OpenFileDialog1.FileName
            StructCount(TextBox2.Text, ierr)
        End If
    End Sub

    Private Sub TextBox2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Leave
        Dim ierr As Integer
        ' A typed name is read once when the box is left.
        If (TextBox2.Text <> "" And TextBox2.Text <> FstructF) Then StructCount(TextBox2.Text, ierr)
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    '      FEM2Dファイルの節点数、材料数の読み込み
    'input   fname  FEM2Dファイル名
    'output  ierr  0:正常、-1:エラー
    Private Sub StructCount(ByVal fname As String, ByRef ierr As Integer)
        ierr = 0
        ' The name is cached before any check, so a failing name is not read again on every Leave;
        ' only the counts of -1 mark the failure.
        NpointF = -1 : NmatF = -1 : FstructF = fname
        Label3.Text = "節点数　　材料数"
        If (System.IO.File.Exists(fname) = False) Then
            ierr = -1
            MsgBox("構造ファイルが見つかりません！", , "データエラー")
            Exit Sub
        End If
        Try
            FEM2FileU(fname)
        Catch ex As Exception
            ierr = -1
            MsgBox("FEM2D構造ファイルを読み込めません！", , "ファイルエラー")
            Exit Sub
        End Try
        NpointF = Npoint : NmatF = Nmat
        Label3.Text = "節点数" & Str(Npoint) & "　　材料数" & Str(Nmat)
    End Sub

    '      複数行の入力の数値変換（１行に「番号, 数値, …」、番号は1～nで重複なし）
    'input   txt  入力文字列
    '       nv  １行の数値の数（番号を含む）
    '       n  FEM2Dファイルから決まる行数
    '       name,cname  データ名、行数の名称（メッセージ用）
    'output  v(k,j)  番号kの行のj番目の数値
    '       ierr  0:正常、-1:エラー
    Private Sub LineRead(ByVal txt As String, ByVal nv As Integer, ByVal n As Integer, ByVal name As String, _
    ByVal cname As String, ByRef v(,) As Single, ByRef ierr As Integer)
        Dim i, j, k As Integer
        Dim w() As String
        Dim lines As New List(Of String)
        ierr = -1
        ' Removing CR before splitting on LF handles both CRLF and LF endings.
        For Each buf As String In Split(Replace(txt, vbCr, ""), vbLf)
            If (Trim(buf) <> "") Then lines.Add(buf)
        Next
        For i = 1 To lines.Count
            w = Split(lines(i - 1), ",")
            For j = 0 To UBound(w)
                ' A trailing comma, as in "1, 2,", gives an empty field and fails here.
                If (Trim(w(j)) = "" Or IsNumeric(Trim(w(j))) = False) Then
                    MsgBox(name & "の" & Str(i) & "行目に空欄か数値でない入力があります！", , "データエラー")
                    Exit Sub
                End If
            Next
            If (UBound(w) + 1 <> nv) Then
                MsgBox(name & "の" & Str(i) & "行目の数値は" & Str(nv) & "個にしてください！", , "データエラー")
                Exit Sub
            End If
        Next
        If (lines.Count <> n) Then
            MsgBox(name & "のデータ数" & Str(lines.Count) & "がFEM2Dファイルの" & cname & Str(n) & "と違います！", , "データエラー")
            Exit Sub
        End If
        ' Rows are placed by their own number, not by their order in the text.
        ReDim v(n, nv)
        Dim used(n) As Boolean
        For i = 1 To n
            w = Split(lines(i - 1), ",")
            k = Val(w(0))
            ' Assigning Val to an Integer rounds, so comparing again rejects fractions: "2.5"
            ' gives k = 2, which differs from 2.5, and is reported as out of range.
            If (k <> Val(w(0)) Or k < 1 Or k > n) Then
                MsgBox(name & "の番号" & Trim(w(0)) & "が範囲外です！", , "データエラー")
                Exit Sub
            End If
            ' With exactly n lines numbered within 1..n and no duplicates, each number appears
            ' once, so no row of v stays empty.
            If (used(k) = True) Then
                MsgBox(name & "の番号" & Str(k) & "が重複しています！", , "データエラー")
                Exit Sub
            End If
            used(k) = True
            For j = 1 To nv
                v(k, j) = Val(w(j - 1))
            Next
        Next
        ' ierr was set to -1 on entry, so every earlier Exit Sub reports failure.
        ierr = 0
    End Sub
End Class

''' <summary>
''' Shared state of every form, and the file readers, writers and helpers they call.
''' </summary>
Module FEM2NLModule
#Region "共通変数"
    '   Fstruct,Fmat,Fhst,Fy  FEM2D構造、材料、熱応力条件、計算結果の各ファイル名
    '   DirOpen  プログラムのフォルダ（オプション、最近使用したファイル、一時ファイル）
    '   Title,TitleM,TitleH  FEM2D、材料、熱応力条件ファイルの表題
    '   UFileA,UFileH  最近使用した材料、熱応力条件ファイル（1～6）
    '   KnewUFileA,KnewUFileH  1:一覧変更あり
    '   InOut  0:読み込み、1:保存
    '   KdataBackup  1:保存前にバックアップファイル作成
    '   KdataChange,KdataChangeH  1:材料、熱応力条件データ変更後未保存
    '   KfileOK  1:ファイルダイアログでＯＫ
    '   KindPost  後処理 1:等高線図、2:変位図、3:端数処理、4:主要値
    '   KindHSt  0:熱応力なし、1:熱応力あり
    '   Ntype  1:平面応力、2:平面歪み、3:板の曲げ(Mindlin)、4:軸対称
    '   Ndim  節点自由度数
    '   DataMat(i,j)  1:ヤング係数、2:ポアソン比、3:厚さ（軸対称は単位体積重量）、4:単位体積重量
    '   Jdirect,Vdirect  拘束方向（0:自由、1:Vdirectに固定）と値
    '   Nsurf,KEsurf,KSsurf,Psurf  面荷重数、要素番号、辺番号（1:1-2-3、2:3-4-5、3:5-6-7、4:7-8-1）、
    '                   辺に垂直（外向き正）と辺に沿う成分（板の曲げは要素面の圧力のみ）
    '   Ncurve,EpsCurve,SigCurve  材料毎の応力－歪み曲線の点数、歪み、応力
    '   KindTemp  0:節点毎の温度、1:材料毎の温度
    '   Tr(i,kg)  ガウス点値から要素節点値への変換係数
    Public Fstruct, Fmat, Fhst, Fy As String
    Public DirOpen, Cr, CalcRes As String
    Public Title, TitleM, TitleH As String
    Public UFileA(6), UFileH(6) As String
    Public KnewUFileA, KnewUFileH As Integer
    Public InOut, KdataBackup, KdataChange, KdataChangeH, KfileOK, KindPost, KindHSt As Integer
    Public Timst As Date
    Public Ntype, Ndim, Npoint, Nelem, Nmat As Integer
    Public X(), Y() As Single
    Public NNelem(,), NumMat() As Integer
    Public DataMat(,) As Single
    Public Nbound, Nrest(), Jdirect(,) As Integer
    Public Vdirect(,) As Single
    Public Nslope, Nsrest() As Integer
    Public SAngle() As Single
    Public Nspring, KPspring(,) As Integer
    Public Cspring(,), Fspring(,) As Single
    Public Nforce, KPforce() As Integer
    Public Force(,) As Single
    Public NforceA As Integer
    Public XFA(), YFA(), ForceA(,) As Single
    Public Nsurf, KEsurf(), KSsurf() As Integer
    Public Psurf(,) As Single
    Public KindGrav As Integer
    Public GravMulti(2), AccGrav As Single
    Public KindRevF As Integer
    Public RevPS As Single
    Public NKmax As Integer
    Public EpsCalc As Single
    Public KindDPL As Integer
    Public Ncurve() As Integer
    Public EpsCurve(,), SigCurve(,) As Single
    Public KindTemp As Integer
    Public Temp(), TempInit(), Alpha() As Single
    Public Kcomp(), KRcomp(), NPrefer() As Integer
    Public Nvar, Nstress, Nall As Integer
    Public XE(8), YE(8) As Single
    Public Ngaus As Integer = 3
    Public PosGaus(3), WeightG(3) As Double
    Public Tr(8, 9) As Double
    Public KdrawElem() As Integer
    Public XaxisMin, YaxisMin As Single
#End Region

#Region "データ行の読み書き"
    '      カンマ区切りの１行を数値として読む
    'input   sr  ファイル
    'output  v(1)～v(n)  数値（数値でなければ例外）
    Private Function LineVal(ByVal sr As System.IO.StreamReader) As Double()
        ' ReadLine returns Nothing past the last line, so a short file raises an exception here as
        ' a read error instead of failing later on a Nothing split. Callers such as the load
        ' dialog and the post-processing form catch it as an unreadable file.
        Dim buf As String = sr.ReadLine()
        If buf Is Nothing Then Throw New System.IO.EndOfStreamException()
        Dim w() As String = buf.Split(","c)
        ' Slot 0 is left unused so that v(k) is the k-th field, matching the 1-based indexing used
        ' throughout. For example, "3, 10, 0.001, 1" gives v(1)=3, v(2)=10, v(3)=0.001, v(4)=1.
        Dim v(w.Length) As Double
        Dim i As Integer
        For i = 1 To w.Length
            ' Parsing uses the invariant culture, so a period is always the decimal point whatever
            ' the system settings. An empty or non-numeric field, including one after a trailing
            ' comma, throws a FormatException.
            v(i) = Double.Parse(w(i - 1).Trim(), System.Globalization.CultureInfo.InvariantCulture)
        Next
        Return v
    End Function

    '      数値をカンマ区切りの１行にする（読み戻して同じ値）
    Private Function LineTxt(ByVal ParamArray v() As Single) As String
        Dim i As Integer
        Dim txt As String = ""
        For i = 0 To UBound(v)
            If i > 0 Then txt = txt & ", "
            ' The "R" round-trip format writes enough digits that LineVal reads back the same
            ' Single. Integer arguments such as counts arrive widened to Single, so 3 is written
            ' as "3".
            txt = txt & v(i).ToString("R", System.Globalization.CultureInfo.InvariantCulture)
        Next
        Return txt
    End Function
#End Region

#Region "FEM2D構造ファイルの読み込み"
    '      FEM2D構造ファイルの読み込み
    'input   fname  ファイル名
    'output  none（読めない場合は例外）
    Public Sub FEM2FileU(ByVal fname As String)
        Dim i, j, n As Integer
        Dim v() As Double
        ' The Using block closes the file even when a LineVal call throws part way through.
        Using sr As New System.IO.StreamReader(fname)
            Title = sr.ReadLine()
            v = LineVal(sr)
            ' The second line holds the analysis type, node count, element count and material
            ' count. Because each Double is assigned to an Integer, each value is rounded.
            Ntype = v(1) : Npoint = v(2) : Nelem = v(3) : Nmat = v(4)
            ' Ndim is the number of values per node in the restraint, spring and force blocks
            ' below: 3 for the plate in bending (Ntype 3), otherwise 2.
            If Ntype = 3 Then
                Ndim = 3
            Else
                Ndim = 2
            End If
            ' These ReDim statements discard the previous model before its replacement is read, so
            ' shared arrays are filled while reading goes on.
            ReDim X(Npoint), Y(Npoint), NNelem(Nelem, 8), NumMat(Nelem), KdrawElem(Nelem)
            ReDim DataMat(Nmat, 4)
            For i = 1 To Npoint
                v = LineVal(sr)
                ' Each node line carries its own number n, so node lines may come in any order; a
                ' number outside 1..Npoint throws.
                n = v(1) : X(n) = v(2) : Y(n) = v(3)
            Next
            For i = 1 To Nelem
                v = LineVal(sr)
                n = v(1)
                For j = 1 To 8
                    ' An element line holds the element number, its eight node numbers in
                    ' v(2)..v(9), and its material number in v(10).
                    NNelem(n, j) = v(j + 1)
                Next
                NumMat(n) = v(10)
            Next
            For i = 1 To Nmat
                v = LineVal(sr)
                For j = 1 To 4
                    DataMat(v(1), j) = v(j + 1)
                Next
            Next
            '      拘束条件
            Nbound = LineVal(sr)(1)
            ' A restraint line has 1 + 2×Ndim fields: the node, Ndim direction flags, then Ndim
            ' values. With Ndim 2, "5, 1, 0, 0.0, 0.0" fixes direction 1 of node 5 at 0.
            ReDim Nrest(Nbound), Jdirect(Nbound, Ndim), Vdirect(Nbound, Ndim)
            For i = 1 To Nbound
                v = LineVal(sr)
                Nrest(i) = v(1)
                For j = 1 To Ndim
                    Jdirect(i, j) = v(j + 1)
                    Vdirect(i, j) = v(Ndim + j + 1)
                Next
            Next
            Nslope = LineVal(sr)(1)
            ReDim Nsrest(Nslope), SAngle(Nslope)
            For i = 1 To Nslope
                v = LineVal(sr)
                Nsrest(i) = v(1) : SAngle(i) = v(2)
            Next
            Nspring = LineVal(sr)(1)
            ' A spring line holds two node numbers, then Ndim values for Cspring and Ndim for
            ' Fspring. DataCheck accepts 0 as the second node, and BandWidth2 then skips the
            ' spring.
            ReDim KPspring(Nspring, 2), Cspring(Nspring, Ndim), Fspring(Nspring, Ndim)
            For i = 1 To Nspring
                v = LineVal(sr)
                KPspring(i, 1) = v(1) : KPspring(i, 2) = v(2)
                For j = 1 To Ndim
                    Cspring(i, j) = v(j + 2)
                    Fspring(i, j) = v(Ndim + j + 2)
                Next
            Next
            '      荷重条件
            Nforce = LineVal(sr)(1)
            ReDim KPforce(Nforce), Force(Nforce, Ndim)
            For i = 1 To Nforce
                v = LineVal(sr)
                KPforce(i) = v(1)
                For j = 1 To Ndim
                    Force(i, j) = v(j + 1)
                Next
            Next
            NforceA = LineVal(sr)(1)
            ' These loads are given at coordinates XFA, YFA rather than at node numbers.
            ReDim XFA(NforceA), YFA(NforceA), ForceA(NforceA, Ndim)
            For i = 1 To NforceA
                v = LineVal(sr)
                XFA(i) = v(1) : YFA(i) = v(2)
                For j = 1 To Ndim
                    ForceA(i, j) = v(j + 2)
                Next
            Next
            Nsurf = LineVal(sr)(1)
            ReDim KEsurf(Nsurf), KSsurf(Nsurf), Psurf(Nsurf, 2)
            For i = 1 To Nsurf
                v = LineVal(sr)
                KEsurf(i) = v(1) : KSsurf(i) = v(2)
                Psurf(i, 1) = v(3) : Psurf(i, 2) = v(4)
            Next
            v = LineVal(sr)
            ' The last two lines are fixed in order and each is always read. If either is missing,
            ' the read raises an exception even after all the blocks above were read.
            KindGrav = v(1) : GravMulti(1) = v(2) : GravMulti(2) = v(3) : AccGrav = v(4)
            v = LineVal(sr)
            KindRevF = v(1) : RevPS = v(2)
        End Using
    End Sub
#End Region

#Region "材料データファイルの読み書き"
    '      材料データファイルの読み込み
    'input   fname  ファイル名
    'output  none（読めない場合は例外）
    Public Sub DfileInput2U(ByVal fname As String)
        Dim i, j, km, nm, nmax As Integer
        Dim v() As Double
        Dim t As String
        ' Shared values change only once the whole file has been read.
        Using sr As New System.IO.StreamReader(fname)
            ' The title and all numbers go into locals first. This lets a file that breaks on any
            ' line leave the shared material data untouched.
            t = sr.ReadLine()
            v = LineVal(sr)
            ' The header holds the material count, NKmax, EpsCalc and KindDPL, which are stored
            ' below in that order.
            nm = v(1)
            Dim w(nm)() As Double
            nmax = 0
            For i = 1 To nm
                w(i) = LineVal(sr)
                ' Field 2 of each line is that material's point count. The largest count sizes the
                ' second dimension of both curve arrays.
                If w(i)(2) > nmax Then nmax = w(i)(2)
            Next
            TitleM = t : Nmat = nm : NKmax = v(2) : EpsCalc = v(3) : KindDPL = v(4)
            ReDim Ncurve(Nmat), EpsCurve(Nmat, nmax), SigCurve(Nmat, nmax)
            For i = 1 To Nmat
                ' Unlike the lines typed in the FEM2NLDat1 form, a file line starts with its
                ' material number, so lines may come in any order. "2, 2, 0.001, 200, 0.01, 250"
                ' sets curve 2 to the points (0.001, 200) and (0.01, 250).
                km = w(i)(1)
                Ncurve(km) = w(i)(2)
                For j = 1 To Ncurve(km)
                    EpsCurve(km, j) = w(i)(2 * j + 1)
                    SigCurve(km, j) = w(i)(2 * j + 2)
                Next
            Next
        End Using
    End Sub

    '      材料データファイルへの保存
    'input   fname  ファイル名
    'output  none
    Public Sub DfileOutput2U(ByVal fname As String)
        Dim i, j As Integer
        Dim txt As String
        ' StreamWriter replaces an existing file; FEM2NLDat6 makes the backup copy before calling
        ' this.
        Using sw As New System.IO.StreamWriter(fname)
            sw.WriteLine(TitleM)
            ' The count comes from the curves, since a FEM2D file read later also sets Nmat.
            sw.WriteLine(LineTxt(UBound(Ncurve), NKmax, EpsCalc, KindDPL))
            For i = 1 To UBound(Ncurve)
                ' Each line is the material number, the point count and then strain–stress pairs,
                ' the layout DfileInput2U reads back.
                txt = LineTxt(i, Ncurve(i))
                For j = 1 To Ncurve(i)
                    txt = txt & ", " & LineTxt(EpsCurve(i, j), SigCurve(i, j))
                Next
                sw.WriteLine(txt)
            Next
        End Using
    End Sub
#End Region

#Region "熱応力条件ファイルの読み書き"
    '      熱応力条件ファイルの読み込み
    'input   fname  ファイル名
    '       k  呼び出し区分（常に1）
    'output  none（読めない場合は例外）
    Public Sub HFileInputU(ByVal fname As String, ByVal k As Integer)
        Dim i, kt, nm, nt As Integer
        Dim v() As Double
        Dim buf, th As String
        ' Fstruct is set as soon as it is read, so a caller can compare it even when a later line
        ' fails; the other shared values change only once the whole file has been read.
        Using sr As New System.IO.StreamReader(fname)
            th = sr.ReadLine()
            ' The second line names the FEM2D structure file that the thermal conditions belong
            ' to.
            buf = Trim(sr.ReadLine())
            ' A bare name is taken from the folder of the thermal file.
            If Not System.IO.Path.IsPathRooted(buf) Then
                ' A relative name is resolved against the folder of the thermal file, so
                ' "plate.dat" points to plate.dat beside the thermal file.
                buf = System.IO.Path.GetFullPath(System.IO.Path.Combine( _
                    System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(fname)), buf))
            End If
            Fstruct = buf
            v = LineVal(sr)
            kt = v(1) : nm = v(2) : nt = v(3)
            ' Lines are stored by the number in their first field, not by their position, so a
            ' number above the header count throws.
            Dim a(nm), t(nt), ti(nt) As Single
            For i = 1 To nm
                v = LineVal(sr)
                a(v(1)) = v(2)
            Next
            For i = 1 To nt
                v = LineVal(sr)
                t(v(1)) = v(2) : ti(v(1)) = v(3)
            Next
            TitleH = th : KindTemp = kt
            ' The arrays are replaced as a whole only after every line has been parsed.
            Alpha = a : Temp = t : TempInit = ti
        End Using
    End Sub

    '      熱応力条件ファイルへの保存
    'input   fname  ファイル名
    'output  none
    Public Sub HFileOutputU(ByVal fname As String)
        Dim i As Integer
        Using sw As New System.IO.StreamWriter(fname)
            sw.WriteLine(TitleH)
            sw.WriteLine(Fstruct)
            ' The counts written come from the array bounds, and each following line starts with
            ' its index, the layout HFileInputU expects.
            sw.WriteLine(LineTxt(KindTemp, UBound(Alpha), UBound(Temp)))
            For i = 1 To UBound(Alpha)
                sw.WriteLine(LineTxt(i, Alpha(i)))
            Next
            For i = 1 To UBound(Temp)
                sw.WriteLine(LineTxt(i, Temp(i), TempInit(i)))
            Next
        End Using
    End Sub
#End Region

#Region "オプション、最近使用したファイル、一時ファイル"
    '      バックアップ指定の読み込み（ファイルがなければそのまま）
    Public Sub OptFileIn()
        Dim fname As String = System.IO.Path.Combine(DirOpen, "FEM2NLopt.dat")
        If System.IO.File.Exists(fname) Then
            ' Val reads the leading number and ignores the leading space that Str writes, so " 1"
            ' gives 1; text that is not a number gives 0.
            KdataBackup = Val(System.IO.File.ReadAllText(fname))
        End If
    End Sub

    '      バックアップ指定の保存
    Public Sub OptFileOut()
        System.IO.File.WriteAllText(System.IO.Path.Combine(DirOpen, "FEM2NLopt.dat"), Str(KdataBackup))
    End Sub

    '      最近使用したファイル一覧の読み込み
    'input   fname  一覧ファイル名
    'output  ufile(1)～ufile(6)
    Private Sub UseFileIn(ByVal fname As String, ByVal ufile() As String)
        Dim i As Integer
        ' Starting from an empty array lets a missing list file yield six empty entries.
        Dim w() As String = {}
        fname = System.IO.Path.Combine(DirOpen, fname)
        If System.IO.File.Exists(fname) Then w = System.IO.File.ReadAllLines(fname)
        For i = 1 To 6
            ufile(i) = ""
            ' Lines beyond the sixth are ignored. The array is filled in place, so UFileA or
            ' UFileH itself changes.
            If i <= w.Length Then ufile(i) = Trim(w(i - 1))
        Next
    End Sub

    Public Sub UseFileAIn()
        UseFileIn("FEM2NLUseA.dat", UFileA)
    End Sub

    Public Sub UseFileHIn()
        UseFileIn("FEM2NLUseH.dat", UFileH)
    End Sub

    '      ファイルを一覧の先頭に置き、以前の位置を除いて６件まで保存
    'input   fname  一覧ファイル名
    '       fpath  使用したファイル
    'output  ufile(1)～ufile(6)
    Private Sub UseFileOut(ByVal fname As String, ByVal ufile() As String, ByVal fpath As String)
        Dim i, k As Integer
        Dim w(6) As String
        ' The file just used goes first, and older entries follow without it. For the list (A, B,
        ' C) and use of B, the result is (B, A, C) with k=3.
        w(1) = fpath
        k = 1
        For i = 1 To 6
            ' The k < 6 test caps the list at six entries.
            If k < 6 And ufile(i) <> "" And ufile(i) <> fpath Then
                k = k + 1
                w(k) = ufile(i)
            End If
        Next
        For i = 1 To 6
            ufile(i) = w(i)
        Next
        ' Skip(1) drops the unused slot 0 and Take(k) writes only the filled entries, so no blank
        ' lines are stored.
        System.IO.File.WriteAllLines(System.IO.Path.Combine(DirOpen, fname), w.Skip(1).Take(k).ToArray())
    End Sub

    Public Sub UseFileAOut(ByVal fpath As String)
        UseFileOut("FEM2NLUseA.dat", UFileA, fpath)
        ' KnewUFileA tells other code that the recent-file list must be rebuilt.
        KnewUFileA = 1
    End Sub

    Public Sub UseFileHOut(ByVal fpath As String)
        UseFileOut("FEM2NLUseH.dat", UFileH, fpath)
        KnewUFileH = 1
    End Sub

    '      計算ファイル名の保存、読み込み
    Public Sub TmpFileOut()
        ' The three lines are read back by position in TmpFileIn: structure file, material file,
        ' then KindHSt.
        System.IO.File.WriteAllLines(System.IO.Path.Combine(DirOpen, "FEM2NLtmp.dat"), _
            {Fstruct, Fmat, Str(KindHSt)})
    End Sub

    Public Sub TmpFileIn()
        Dim fname As String = System.IO.Path.Combine(DirOpen, "FEM2NLtmp.dat")
        If System.IO.File.Exists(fname) Then
            Dim w() As String = System.IO.File.ReadAllLines(fname)
            ' At least three lines are needed; a shorter file makes the w(2) index throw.
            Fstruct = w(0) : Fmat = w(1) : KindHSt = Val(w(2))
        End If
    End Sub
#End Region

#Region "データ変更の確認"
    '      未保存のデータがあれば保存なしでよいか確認
    'output  i  MsgBoxResult.No:いいえ（処理中止）
    Public Sub DataStoreCheck(ByRef i As Integer)
        ' If nothing has changed, i is left as the caller set it. If the answer for the material
        ' data is No, the thermal data is not asked about.
        If KdataChange > 0 Then
            i = MsgBox(Fmat + "ファイルが変更されていますが、保存なしでよいですか？", MsgBoxStyle.YesNo, "データ変更の警告")
            If i = MsgBoxResult.No Then Exit Sub
        End If
        If KdataChangeH > 0 Then
            ' This second answer overwrites the first, so the caller sees only the last reply.
            i = MsgBox(Fhst + "ファイルが変更されていますが、保存なしでよいですか？", MsgBoxStyle.YesNo, "データ変更の警告")
        End If
    End Sub

    '      拡張子を除いたファイル名
    'input   fpath  ファイル名
    'output  fstem  拡張子を除いたファイル名
    Public Sub FileName(ByVal fpath As String, ByRef fstem As String)
        ' InStrRev returns 0 when a character is missing. A dot therefore counts only when it
        ' comes after the last separator: "beam.dat" gives "beam", while "run.1\beam" is returned
        ' whole.
        Dim i As Integer = InStrRev(fpath, ".")
        If i > InStrRev(fpath, "\") And i > InStrRev(fpath, "/") Then
            fstem = Left(fpath, i - 1)
        Else
            fstem = fpath
        End If
    End Sub

    '      計算時間の計測
    'input   k  0:開始時刻設定、1:経過時間
    'output  txt  経過時間の表記
    Public Sub TimCal(ByVal k As Integer, ByRef txt As String)
        If k = 0 Then
            ' Call with 0 before a run and with 1 after it; txt is not touched when k is 0.
            Timst = Now
        Else
            txt = "経過" & Format((Now - Timst).TotalSeconds, "0.0") & "秒"
        End If
    End Sub
#End Region

#Region "データチェック"
    ''' <summary>
    ''' The lines are read from abuf(1) to abuf(num), and num 0 gives an empty message. A kind above
    ''' 0 adds the notice that checking was stopped.
    ''' </summary>
    Private Sub ErrorDisp(ByVal kind As Integer, ByVal num As Integer, ByRef abuf() As String)
        Dim i As Integer, crlf As String, buf As String

        crlf = vbCrLf
        buf = ""
        For i = 1 To num
            buf = buf & abuf(i) & crlf
        Next
        If kind > 0 Then buf = buf + "データチェックを打切りました！！"
        MsgBox(buf, MsgBoxStyle.OkOnly, "データエラー")

    End Sub

    '      計算前のデータチェック
    'input   k  呼び出し区分（常に0）
    'output  iw  エラー数（0:計算可）
    Public Sub DataCheck(ByVal k As Integer, ByRef iw As Integer)
        Dim i, j, kind As Integer
        ' Slots 1 to 20 hold messages, and slot 0 is unused.
        Dim abuf(20) As String
        iw = 0 : kind = 0
        Dim n As Integer = 0
        ' The lambda updates n and kind through closure. A 21st or later message is dropped and
        ' only sets kind to 1, so at most 20 errors are reported.
        Dim add = Sub(txt As String)
                      If n < 20 Then
                          n = n + 1 : abuf(n) = txt
                      Else
                          kind = 1
                      End If
                  End Sub
        For i = 1 To Nelem
            For j = 1 To 8
                If NNelem(i, j) < 1 Or NNelem(i, j) > Npoint Then add("要素" & Str(i) & "の節点番号" & Str(NNelem(i, j)) & "が範囲外")
            Next
            If NumMat(i) < 1 Or NumMat(i) > Nmat Then add("要素" & Str(i) & "の材料番号" & Str(NumMat(i)) & "が範囲外")
        Next
        ' The check requires at least one restrained node.
        If Nbound < 1 Then add("拘束節点がありません")
        For i = 1 To Nbound
            If Nrest(i) < 1 Or Nrest(i) > Npoint Then add("拘束節点番号" & Str(Nrest(i)) & "が範囲外")
        Next
        For i = 1 To Nslope
            If Nsrest(i) < 1 Or Nsrest(i) > Npoint Then add("傾斜拘束節点番号" & Str(Nsrest(i)) & "が範囲外")
        Next
        For i = 1 To Nspring
            ' The first spring node must be a node; the second may also be 0.
            If KPspring(i, 1) < 1 Or KPspring(i, 1) > Npoint Or KPspring(i, 2) < 0 Or KPspring(i, 2) > Npoint Then
                add("バネ" & Str(i) & "の節点番号が範囲外")
            End If
        Next
        For i = 1 To Nforce
            If KPforce(i) < 1 Or KPforce(i) > Npoint Then add("荷重節点番号" & Str(KPforce(i)) & "が範囲外")
        Next
        For i = 1 To Nsurf
            If KEsurf(i) < 1 Or KEsurf(i) > Nelem Then add("面荷重の要素番号" & Str(KEsurf(i)) & "が範囲外")
        Next
        For i = 1 To Nmat
            If DataMat(i, 1) <= 0 Then add("材料" & Str(i) & "のヤング係数が0以下")
            ' Thickness is not checked for the axisymmetric type (Ntype 4), whose third material
            ' value is a unit weight.
            If Ntype < 4 And DataMat(i, 3) <= 0 Then add("材料" & Str(i) & "の厚さが0以下")
            ' Index 0 of EpsCurve is never written, so it stays 0 and the first strain must be
            ' above 0. The strains 0.001, 0.001 are reported at j=2.
            For j = 1 To Ncurve(i)
                If EpsCurve(i, j) <= EpsCurve(i, j - 1) Then add("材料" & Str(i) & "の応力－歪み曲線の歪みが増加していない")
            Next
        Next
        ' iw is the number of stored messages, never more than 20.
        iw = n
        If iw > 0 Then ErrorDisp(kind, iw, abuf)
    End Sub
#End Region

#Region "座標値、バンド幅、作画範囲"
    '      最小座標からの座標値を最小要素寸法による単位の整数倍に丸める
    'output  xa,ya  丸めた座標値
    Public Sub AxisValueTreat(ByRef xa() As Single, ByRef ya() As Single)
        Dim i, j, n1, n2 As Integer
        Dim xmin, ymin, dmin, d, unit As Single
        xmin = X(1) : ymin = Y(1)
        For i = 2 To Npoint
            If X(i) < xmin Then xmin = X(i)
            If Y(i) < ymin Then ymin = Y(i)
        Next
        dmin = -1
        For i = 1 To Nelem
            For j = 1 To 8
                ' The index j Mod 8 + 1 wraps node 8 back to node 1, so all eight perimeter
                ' segments are measured.
                n1 = NNelem(i, j) : n2 = NNelem(i, j Mod 8 + 1)
                d = Math.Sqrt((X(n2) - X(n1)) ^ 2 + (Y(n2) - Y(n1)) ^ 2)
                If dmin < 0 Or d < dmin Then dmin = d
            Next
        Next
        ' The unit is one hundredth of the shortest segment. With a shortest segment of 0.5 the
        ' unit is 0.005, and an offset of 1.2374 becomes 247 × 0.005 = 1.235. Math.Round sends
        ' exact halves to the even integer.
        unit = dmin / 100
        For i = 1 To Npoint
            xa(i) = Math.Round((X(i) - xmin) / unit) * unit
            ya(i) = Math.Round((Y(i) - ymin) / unit) * unit
        Next
    End Sub

    '      節点番号kcでのバンド幅（自由度単位）
    'output  mb  バンド幅
    Public Sub BandWidth2(ByRef mb As Integer, ByVal kc() As Integer)
        Dim i, j, kmin, kmax, md As Integer
        md = 0
        For i = 1 To Nelem
            ' kc maps each node number to its position in the equation order. The element's span
            ' is its largest minus its smallest position.
            kmin = kc(NNelem(i, 1)) : kmax = kmin
            For j = 2 To 8
                kmin = Math.Min(kmin, kc(NNelem(i, j)))
                kmax = Math.Max(kmax, kc(NNelem(i, j)))
            Next
            md = Math.Max(md, kmax - kmin)
        Next
        For i = 1 To Nspring
            If KPspring(i, 2) > 0 Then md = Math.Max(md, Math.Abs(kc(KPspring(i, 1)) - kc(KPspring(i, 2))))
        Next
        ' The bandwidth is counted in degrees of freedom: a node span of 10 with Ndim 2 gives 2 ×
        ' 11 = 22.
        mb = Ndim * (md + 1)
    End Sub

    '      作画対象要素（KdrawElem=1）の作画範囲
    'input   ik,n  対象要素番号の始めと終わり
    '       rate  拡大率
    '       x,y  節点座標
    'output  i  対象要素数
    '       xmin,xmax,ymin,ymax  作画範囲
    Public Sub AxisCheck(ByRef i As Integer, ByVal ik As Integer, ByVal n As Integer, ByVal rate As Single, _
    ByRef xmin As Single, ByRef xmax As Single, ByRef ymin As Single, ByRef ymax As Single, _
    ByVal x() As Single, ByVal y() As Single)
        Dim ie, j, k As Integer
        Dim c, h As Single
        i = 0
        For ie = ik To n
            If KdrawElem(ie) = 1 Then
                For j = 1 To 8
                    k = NNelem(ie, j)
                    ' The first node of the first marked element seeds the range. If no element is
                    ' marked, the range keeps the values passed in and i returns 0.
                    If i = 0 And j = 1 Then
                        xmin = x(k) : xmax = x(k) : ymin = y(k) : ymax = y(k)
                    End If
                    xmin = Math.Min(xmin, x(k)) : xmax = Math.Max(xmax, x(k))
                    ymin = Math.Min(ymin, y(k)) : ymax = Math.Max(ymax, y(k))
                Next
                i = i + 1
            End If
        Next
        ' The range is scaled about its centre: 0..10 with rate 1.2 becomes -1..11.
        c = (xmin + xmax) / 2 : h = rate * (xmax - xmin) / 2
        xmin = c - h : xmax = c + h
        c = (ymin + ymax) / 2 : h = rate * (ymax - ymin) / 2
        ymin = c - h : ymax = c + h
    End Sub

    '      構造作画の準備（全要素を作画対象とし作画範囲を設定）
    Public Sub Elem2DPrep()
        Dim i As Integer
        Dim xmax, ymax As Single
        For i = 1 To Nelem
            ' Every element is marked, so any earlier partial selection is lost.
            KdrawElem(i) = 1
        Next
        ' Only the lower-left corner is kept, in XaxisMin and YaxisMin; the upper bounds are
        ' discarded.
        AxisCheck(i, 1, Nelem, 1.2, XaxisMin, xmax, YaxisMin, ymax, X, Y)
    End Sub

    '      三角形の符号付き面積（反時計回りで正）
    Public Sub AreaCalc(ByRef area As Single, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, _
    ByVal y2 As Single, ByVal x3 As Single, ByVal y3 As Single)
        ' Half the cross product gives the area: (0,0), (1,0), (0,1) gives 0.5, and the clockwise
        ' order gives -0.5.
        area = ((x2 - x1) * (y3 - y1) - (x3 - x1) * (y2 - y1)) / 2
    End Sub
#End Region

#Region "応力の節点変換と割線ヤング係数"
    '      3×3ガウス点値から要素節点値への２次ラグランジュ外挿係数
    Public Sub TrSet()
        Dim i, kx, ky As Integer
        ' The natural coordinates of nodes 1 to 8 start at (-1,-1) and run counterclockwise; index
        ' 0 is padding.
        Dim sn() As Double = {0, -1, 0, 1, 1, 1, 0, -1, -1}
        Dim tn() As Double = {0, -1, -1, -1, 0, 1, 1, 1, 0}
        ' The 3-point Gauss abscissae are -a, 0 and a.
        Dim a As Double = Math.Sqrt(0.6)
        ' lg(k, s) is the quadratic through the three Gauss points that is 1 at point k and 0 at
        ' the other two. For example, lg(1, -a) = (-a)(-2a)/(2a²) = 1.
        Dim lg = Function(k As Integer, s As Double) As Double
                     Select Case k
                         Case 1 : Return s * (s - a) / (2 * a * a)
                         Case 2 : Return (a * a - s * s) / (a * a)
                         Case Else : Return s * (s + a) / (2 * a * a)
                     End Select
                 End Function
        For i = 1 To 8
            For kx = 1 To 3
                For ky = 1 To 3
                    ' Column 3(kx-1)+ky pairs Gauss position kx along s with ky along t. Nodes lie
                    ' beyond the Gauss points, so values are extrapolated: lg(3, 1) = (1+a)/1.2 ≈
                    ' 1.479.
                    Tr(i, 3 * (kx - 1) + ky) = lg(kx, sn(i)) * lg(ky, tn(i))
                Next
            Next
        Next
    End Sub

    '      相当歪みでの応力－歪み曲線の割線ヤング係数
    'input   km  材料番号
    '       eeq  相当歪み
    'output  ej  ヤング係数
    Public Sub StateCalc(ByVal km As Integer, ByRef ej As Single, ByVal eeq As Double)
        Dim j, n As Integer
        n = Ncurve(km)
        If n = 0 Then
            ' A material without a curve keeps its elastic Young's modulus.
            ej = DataMat(km, 1)
            Exit Sub
        End If
        If eeq <= 0 Then
            ' For zero or negative strain, the slope of the first curve point from the origin is
            ' used.
            ej = SigCurve(km, 1) / EpsCurve(km, 1)
            Exit Sub
        End If
        ' The segment holding eeq, or the last one extended past the final point.
        j = 1
        ' The loop stops at the first point whose strain is at least eeq, or at point n.
        Do While j < n And eeq > EpsCurve(km, j)
            j = j + 1
        Loop
        ' When j is 1, index 0 holds zeros, so the first segment starts at the origin. The
        ' interpolated stress is divided by eeq to give the secant modulus. With points (0.001,
        ' 200) and (0.011, 300), eeq 0.006 gives 250/0.006 ≈ 41667, and eeq 0.021 gives 400/0.021
        ' ≈ 19048.
        ej = (SigCurve(km, j - 1) + (SigCurve(km, j) - SigCurve(km, j - 1)) * _
            (eeq - EpsCurve(km, j - 1)) / (EpsCurve(km, j) - EpsCurve(km, j - 1))) / eeq
    End Sub
#End Region
End Module

#Region "要素データやガウスポイントデータの設定後の処理"
''' <summary>
''' The form runs the whole analysis from its Load event and closes itself at the end. The work
''' arrays are fields shared by every step, so the steps must run in the order FEM2NLCal3_Load sets.
''' </summary>
Public Class FEM2NLCal3
#Region "変数"
    '   SwK  結果ファイル用ストリーム
    '   NumEff  拘束条件を考慮した圧縮保存でのインデックス数
    '   CInc,CRed 関数の極小値計算の未定係数法での拡大、縮少率
    '   EpsMax  最大相当歪み
    '   Fw1,Fw2 グローデータ
    '   Idiag  対角項の圧縮保存結果前からのインデックス数配列
    '   KDispMax(i)  iの変位等が最大となる節点番号
    '   KStMax(i)  iの応力等が最大となる節点番号
    '   Nw  平均応力、歪み計算での節点集中要素数残し
    '   B(i,j)  応力等＝B(i,j)*節点変位
    '   D(i,j)  応力等＝D(i,j)*歪み
    '   Db(i,j)  Db(i,j)=D(i,k)*B(k,j)
    '   DispMax(i)  iの変位等の最大値
    '   Dratio(i)  ＨＫ法の極小値の未定係数の計算に用いる
    '   Ds,Dt  各々ｄＮｉ／ｄｓ、ｄＮｉ／ｄｔ
    '   Dx,Dy  各々ｄＮｉ／ｄｘ、ｄＮｉ／ｄｙ
    '   Ek  要素剛性マトリックス
    '   EpsG  ガウスポイントでの歪み成分
    '   EpsX  ＨＫ法の極小値の未定係数の計算に用いる
    '   Eu  要素節点での未知量
    '   Eyb  ヤング係数（降伏応力度）
    '   Shape  Ｎｉ値（ShapeFuncで設定）
    '   Sgaus(i,j)  ガウスポイント内引っ張り応力が+になる向き
    '   Spoint(i,j)  節点位置における応力等（ガウスポイントの値から計算）
    '   StMax(i)  iの応力等の最大値
    '   TempE,TempIE  要素節点の温度及び初期温度
    '   TempG,TempIG  ガウスポイントでの温度及び初期温度
    '   Tf(i)  節点荷重、反力
    '   Tk(i)  剛性マトリックスの圧縮保存値
    '   Tp(i,j)  節点応力等（要素節点位置のSpointからの転記後）
    '   XEI,YEI  初期要素座標（大変形の場合）
    '   XGI,YGI  初期ガウスポイント座標（大変形の場合）
    '   Xvar  ＨＫ法の極小値の未定係数の計算に用いる

    Private SwK As System.IO.StreamWriter
    ''' <summary>
    ''' Number of stiffness values kept in Tk. The first pass of InitialSet2 counts it; it sizes Tk
    ''' and bounds the clearing of Tk between iterations.
    ''' </summary>
    Private NumEff As Integer
    ''' <summary>
    ''' Growth and shrink factors for KHSolver's step ratios. FALoadSet sets them before its first
    ''' KHSolver call, and nothing else in this class assigns them.
    ''' </summary>
    Private CInc, CRed As Single
    ''' <summary>
    ''' EpsMax only rises: EJoungCalc raises it to each larger equivalent strain over all
    ''' iterations, and ResFile3 prints it. Fw1 and Fw2 are the progress bar's start and end values,
    ''' set to 0 and 100 in FEM2NLCal3_Load.
    ''' </summary>
    Private EpsMax, Fw1, Fw2 As Single
    ''' <summary>
    ''' Idiag(j) is the Tk position of the diagonal entry of equation j. Column j occupies
    ''' Tk(Idiag(j-1)+1) to Tk(Idiag(j)), top row first, so entry (i,j) with i ≤ j is at
    ''' Idiag(j)-(j-i) when that index exceeds Idiag(j-1). The solver loops read Idiag(0), which is
    ''' the array default 0.
    ''' </summary>
    Private Idiag() As Integer
    ''' <summary>
    ''' Node numbers, in input numbering, where DispMax and StMax were found. KStMax(1) = 0 tells
    ''' StressOut2 that no node has been recorded yet.
    ''' </summary>
    Private KDispMax(3), KStMax(9) As Integer
    ''' <summary>
    ''' Per node, indexed by the Kcomp number, the count of elements that added extrapolated
    ''' stresses to Tp in StressCalc; it is the divisor for the average.
    ''' </summary>
    Private Nw() As Integer
    ''' <summary>
    ''' B is Nstress by Nvar and D is Nstress by Nstress, both sized from index 0 in InitialSet1.
    ''' D(0,0) holds the thermal coefficient that DMatrix sets and the temperature load and stress
    ''' code reads.
    ''' </summary>
    Private B(,), D(,), Db(,) As Double
    Private DispMax(3), Dratio(2) As Single
    ''' <summary>
    ''' Shape-function derivatives at the current point: Ds and Dt with respect to s and t come from
    ''' ShapeFunc, Dx and Dy with respect to x and y from JacobElem. Ek holds only its upper
    ''' triangle until a caller mirrors it.
    ''' </summary>
    Private Ds(8), Dt(8), Dx(8), Dy(8), Ek(,) As Double
    ''' <summary>
    ''' Strain components at one Gauss point, in the row order of B. EpsElem or ElemMatrixPL fills
    ''' them and EJoungCalc reads them.
    ''' </summary>
    Private EpsG(6) As Double
    Private EpsX(2) As Single
    ''' <summary>
    ''' Element displacement vector ordered node by node, Ndim values per node. The caller copies it
    ''' from Tfx or Tf before strains or stresses are computed.
    ''' </summary>
    Private Eu() As Double
    ''' <summary>
    ''' Eyb(element, Gauss point) is the modulus passed to DMatrix at that point. InitialSet1 seeds
    ''' every point with DataMat(material,1), and EJoungCalc's result replaces it after each solve.
    ''' </summary>
    Private Eyb(,) As Single
    ''' <summary>
    ''' Sgaus(Gauss point, component) holds the stress results at the 9 Gauss points of the current
    ''' element. Spoint holds the same components at the 8 element nodes after StressCalc
    ''' extrapolates them.
    ''' </summary>
    Private Sgaus(,), Shape(8), Spoint(,) As Double
    Private StMax(9) As Single
    ''' <summary>
    ''' Tf is indexed by global equation number. It is assembled as the load vector and Solver2
    ''' overwrites it in place with the displacements. Tfx keeps the previous iteration's
    ''' displacements for the convergence test, GausCalc and large-deformation coordinates.
    ''' </summary>
    Private TempE(8), TempIE(8), TempG(9), TempIG(9), Tf() As Double
    Private Tfx() As Single
    ''' <summary>
    ''' Symmetric global stiffness in skyline storage (upper triangle by columns), addressed through
    ''' Idiag. Solver1 replaces it in place with its factors.
    ''' </summary>
    Private Tk() As Double
    ''' <summary>
    ''' Tp(node, component) sums extrapolated nodal stresses in StressCalc before the division by
    ''' Nw.
    ''' </summary>
    Private Tp(,) As Double
    ''' <summary>
    ''' Undeformed element node coordinates. They are allocated only when KindDPL &gt; 0, filled by
    ''' ElemMatrix and read by GausInit.
    ''' </summary>
    Private XEI(), YEI() As Single
    ''' <summary>
    ''' Gauss point coordinates of the current element, written by JacobElem. In the axisymmetric
    ''' case (Ntype 4) XG is the radius used for weights, for the hoop-strain row of B and for
    ''' centrifugal load.
    ''' </summary>
    Private XG(9), YG(9) As Double
    Private XGI(), YGI() As Single
    ''' <summary>
    ''' Current (s,t) trial point of KHSolver. Dratio is each step as a fraction of its coordinate,
    ''' and EpsX is the smallest step allowed.
    ''' </summary>
    Private Xvar(2) As Single
#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "Ｆデータによる節点荷重設定"
    '      座標位置荷重の場合の要素探索とその場所の形状関数値の算定とTf設定
    'input   none
    'output  none
    Private Sub FALoadSet()
        ' KHSolver reads these factors, so they must be set before the first search. After a
        ' successful trial the step ratio is multiplied by 3, after a failed one by 0.2.
        CInc = 3
        CRed = 0.2
        Dim i, j, k, KE, KN, n, NP As Integer
        Dim X0, Y0, s, t, sf, sfm As Single
        '      評価ループ
        For i = 1 To NforceA
            ' Each coordinate load is located independently. Its components ForceA(i,1..Ndim) are
            ' spread over the 8 nodes of the element that contains the point.
            X0 = XFA(i) : Y0 = YFA(i)
            '      座標(X0,Y0)を含む要素を計算
            ElemFA(KE, X0, Y0)
            ' ElemFA leaves KE at 0 when the point lies in no element even after its tolerance
            ' pass. The form is then closed and no further loads are applied.
            If KE = 0 Then
                MsgBox("座標位置荷重の座標が構造外にあります！", MsgBoxStyle.OkOnly, _
                    "データエラー")
                Me.Close()  '計算中止
                Exit Sub
            End If
            ' XE and YE must be reloaded with the found element, because ElemFA leaves them
            ' holding the last element it examined. CalFunc inside KHSolver interpolates from
            ' them.
            For j = 1 To 8
                XE(j) = X(NNelem(KE, j))
                YE(j) = Y(NNelem(KE, j))
            Next
            ' KHSolver's step is a fraction of the current coordinate, so 0.1 of 0.2 gives 0.02; a
            ' start at 0 would shrink the first steps to the 0.0001 floor. KN only receives the
            ' iteration count and is reused below as an equation index. The distances returned in
            ' sf and sfm are not read afterwards.
            s = 0.2 : t = 0.2
            '      未定係数法で座標(x0,y0)からの距離最小となる内部自然座標値(s,t)の計算
            KHSolver(KN, 100, sf, sfm, s, t, X0, Y0)
            '      形状関数計算
            ShapeFuncS(s, t)
            '      節点荷重Tf(N)設定
            For j = 1 To 8
                ' Shape now holds the eight quadratic shape-function values at the found (s,t).
                ' They sum to 1, so the node forces add up to the applied load.
                n = NNelem(KE, j)
                ' Equation numbers follow the renumbered node order: node n's components are
                ' Ndim*(Kcomp(n)-1)+1 to +Ndim. With Ndim 2 and Kcomp(n) 5 they are 9 and 10.
                NP = Ndim * (Kcomp(n) - 1)
                For k = 1 To Ndim
                    KN = NP + k
                    ' Adds to Tf, so several coordinate loads, and concentrated loads set earlier
                    ' by FLoadSet on the same node, combine.
                    Tf(KN) = Tf(KN) + Shape(j) * ForceA(i, k)
                Next
            Next
        Next
    End Sub

#End Region

#Region "面荷重による節点荷重設定"
    '      辺の分布荷重（平面応力、平面歪み、軸対称）による節点荷重の設定
    '      Psurf(i,1)は辺に垂直（外向き正）、Psurf(i,2)は辺に沿う（反時計回り正）単位長さ当たりの荷重
    'input   none
    'output  none
    Private Sub HLoadSet()
        Dim i, j, k, ig, NP As Integer
        Dim b1, b2, b3, fx, fy As Double
        Dim ns(3) As Integer
        ' Each entry puts a distributed load on side KSsurf(i) of element KEsurf(i). Psurf(i,1)
        ' and Psurf(i,2) are used as constant along that side.
        For i = 1 To Nsurf
            '      辺の３節点（辺1:1-2-3、辺2:3-4-5、辺3:5-6-7、辺4:7-8-1）
            For j = 1 To 3
                ' Side s maps to element nodes 2s-1, 2s and 2s+1. Side 2 gives nodes 3, 4 and 5;
                ' side 4 gives 7, 8 and 9, which wraps to 1.
                k = 2 * KSsurf(i) - 2 + j
                If k > 8 Then k = 1
                ns(j) = NNelem(KEsurf(i), k)
                ' Only XE(1..3) and YE(1..3) are overwritten, with the side's three nodes in side
                ' order, because SideJacob interpolates the side from these three slots.
                XE(j) = X(ns(j)) : YE(j) = Y(ns(j))
            Next
            ' (b2,-b1) is the outward normal and (b1,b2) the tangent, each as long as dl/dg.
            For ig = 1 To Ngaus
                ' SideJacob sets Shape(1..3) to the one-dimensional quadratic weights at Gauss
                ' point ig. It returns b3 as the Gauss weight, multiplied by 2π times the radius
                ' when Ntype is 3 or more.
                SideJacob(ig, b1, b2, b3)
                fx = (Psurf(i, 1) * b2 + Psurf(i, 2) * b1) * b3
                fy = (Psurf(i, 2) * b2 - Psurf(i, 1) * b1) * b3
                For j = 1 To 3
                    NP = Ndim * (Kcomp(ns(j)) - 1)
                    ' Each side node receives its share Shape(j) of this Gauss point's force in
                    ' its first two equations. Contributions from several sides and Gauss points
                    ' add.
                    Tf(NP + 1) = Tf(NP + 1) + Shape(j) * fx
                    Tf(NP + 2) = Tf(NP + 2) + Shape(j) * fy
                Next
            Next
        Next
    End Sub

    '      板の曲げの要素面圧力による節点荷重（Ｗ方向）の設定
    'input   none
    'output  none
    Private Sub HLoadSetB()
        Dim i, j, kx, ky, KG, ie, NP As Integer
        Dim DetJ, Wt As Double
        ' For the plate (Ntype 3), Psurf(i,1) is a pressure over the whole face of element
        ' KEsurf(i), integrated with the element's 3 by 3 Gauss rule.
        For i = 1 To Nsurf
            ie = KEsurf(i)
            For j = 1 To 8
                XE(j) = X(NNelem(ie, j)) : YE(j) = Y(NNelem(ie, j))
            Next
            ' KG counts Gauss points in the same kx-outer, ky-inner order CoeffMatrix uses, so
            ' JacobElem writes the same XG slot for the same point.
            KG = 0
            For kx = 1 To Ngaus
                For ky = 1 To Ngaus
                    KG = KG + 1
                    ShapeFunc(PosGaus(kx), PosGaus(ky))
                    JacobElem(ie, KG, DetJ)
                    ' Pressure times the area this Gauss point represents: DetJ times the product
                    ' of the two weights.
                    Wt = Psurf(i, 1) * DetJ * WeightG(kx) * WeightG(ky)
                    For j = 1 To 8
                        ' The +1 picks the first of the node's Ndim components, the transverse
                        ' displacement W, so pressure loads only that direction.
                        NP = Ndim * (Kcomp(NNelem(ie, j)) - 1) + 1
                        Tf(NP) = Tf(NP) + Shape(j) * Wt
                    Next
                Next
            Next
        Next
    End Sub
#End Region

#Region "大変形の初期ガウスポイント座標"
    '      初期要素座標からのガウスポイント座標
    'input   kg  ガウスポイント番号
    'output  none
    Private Sub GausInit(ByVal kg As Integer)
        ' Interpolates the undeformed Gauss point position from XEI and YEI. Shape must already
        ' hold the values at the same point; CoeffMatrix calls ShapeFunc just before.
        Dim i As Integer
        XGI(kg) = 0 : YGI(kg) = 0
        For i = 1 To 8
            XGI(kg) = XGI(kg) + Shape(i) * XEI(i)
            YGI(kg) = YGI(kg) + Shape(i) * YEI(i)
        Next
    End Sub
#End Region

#Region "Ｆデータによる節点荷重設定"
    '      Ｆデータによる節点荷重の設定
    '      Kcomp配列に粗密番号化済のため、その番号を活用する
    'input   none
    'output  none
    Private Sub FLoadSet()
        Dim i, j, K, KP, NP As Integer
        ' Concentrated loads are assigned, not added. A later entry for the same node replaces an
        ' earlier one, and whatever Tf held at those components is lost, so LoadSet calls this
        ' before the other load routines.
        For j = 1 To Nforce
            KP = KPforce(j)
            NP = Ndim * (Kcomp(KP) - 1)
            For i = 1 To Ndim
                K = NP + i
                Tf(K) = Force(j, i)
            Next
        Next
    End Sub
#End Region

#Region "荷重データの設定"
    '      荷重設定サブルーチンを呼び出す。
    '   FALoadsetは座標位置荷重データがある場合のみ
    'input   none
    'output  none
    Private Sub LoadSet()
        '      x方向に集中荷重データがある場合
        If Nforce > 0 Then
            FLoadSet()
        End If
        '      x方向で座標位置荷重データがある場合
        If NforceA > 0 Then
            FALoadSet()
        End If
        '      面荷重データがある場合
        If Nsurf > 0 Then
            ' Surface loads go to the face-pressure routine for the plate (Ntype 3) and to the
            ' side-load routine for the plane and axisymmetric cases.
            If Ntype = 3 Then
                HLoadSetB()
            Else
                HLoadSet()
            End If
        End If
    End Sub
#End Region

#Region "反力の算定"
    '      反力の算定（要素残留応力等から算定）
    'input   none
    'output  none
    Private Sub BForceCalc()
        Dim ADof, APhrase, APhras2 As String
        Dim i, j, K, N, NE, NP, KL, KP, KE, NUM As Integer
        Dim Qf, SAng, CosA, SinA, F2(2) As Single
        Dim ELoad1(Ndim), ELoad2(Nvar), ELoad3(Nvar) As Single
        Dim th, rnu As Double
        '      拘束条件内容出力
        Select Case Ntype
            Case Is = 3
                APhrase = "＜節点番号、Ｗ、Ｍθx、Ｍθy＞"
            Case Is = 4
                APhrase = "＜節点番号、Ｆr、Ｆz＞"
            Case Else
                APhrase = "＜節点番号、Ｆx、Ｆy＞"
        End Select
        '      内容出力
        SwK.WriteLine("-----------------------------------------------")
        SwK.WriteLine("＊＊ 拘束節点の反力 ＊＊")
        SwK.WriteLine(APhrase)
        '      Ｆ（節点反力）の算定
        NUM = 0
        ' NUM is ElemMatrix3's cached material number; 0 forces a read for the first element, and
        ' th and rnu receive that material's data. The reaction at a restrained node is the sum,
        ' over every element using the node, of element stiffness times the element's solved
        ' displacements, taken at the node's rows.
        For i = 1 To Nbound
            '      ＫpRcompの節点の周りの要素の作用力の積算
            For j = 1 To Ndim
                ELoad1(j) = 0
            Next
            KP = Nrest(i)
            ' Every element is scanned for the node, so the cost grows with Nbound times Nelem.
            For NE = 1 To Nelem
                KL = 0
                For N = 1 To 8
                    If NNelem(NE, N) = KP Then
                        KL = N : Exit For
                    End If
                Next
                If KL > 0 Then
                    KE = 0
                    For N = 1 To 8
                        K = NNelem(NE, N)
                        NP = Ndim * (Kcomp(K) - 1)
                        For j = 1 To Ndim
                            KE = KE + 1
                            ' Tf holds the solved displacements by now, so ELoad2 becomes the
                            ' element displacement vector in node order.
                            ELoad2(KE) = Tf(NP + j)
                        Next
                    Next
                    ' ElemMatrix3 rebuilds the element stiffness. With large deformation it also
                    ' shifts node coordinates by ELoad2.
                    ElemMatrix3(NE, NUM, th, rnu, ELoad2)
                    ' The element stiffness routines fill only the upper triangle, so it is
                    ' mirrored here before the full matrix-vector product.
                    For j = 2 To Nvar
                        For K = 1 To j - 1
                            Ek(j, K) = Ek(K, j)
                        Next
                    Next
                    '      要素節点の作用力
                    For j = 1 To Nvar
                        Qf = 0
                        For K = 1 To Nvar
                            Qf = Qf + Ek(j, K) * ELoad2(K)
                        Next
                        ELoad3(j) = Qf
                    Next
                    For j = 1 To Ndim
                        ' Picks the node's rows within the element vector. With Ndim 2 and the
                        ' node in element position KL = 3, these are rows 5 and 6.
                        N = Ndim * (KL - 1) + j
                        ELoad1(j) = ELoad1(j) + ELoad3(N)
                    Next
                End If
            Next
            '      出力
            ADof = Str(KP)
            ' For a direction not restrained at this node the summed value is not a reaction, so 0
            ' is printed there.
            For j = 1 To Ndim
                '   Jdirect(i,j)=0の場合の処理（方向荷重）
                If Jdirect(i, j) = 0 Then ELoad1(j) = 0
                ADof = ADof & ",  " & Str(ELoad1(j))
            Next
            SwK.WriteLine(ADof)
        Next
        '      傾斜拘束があればその反力（傾斜に垂直成分）
        If Ntype <> 3 And Nslope > 0 Then
            ' Degrees-to-radians factor, about π/180.
            Dim Rad As Single = 0.017453294F
            APhras2 = "＜節点番号、傾斜に垂直の力＞"
            SwK.WriteLine("-----------------------------------------------")
            SwK.WriteLine("＊＊ 傾斜拘束節点の反力 ＊＊")
            SwK.WriteLine(APhras2)
            For i = 1 To Nslope
                For j = 1 To Ndim
                    ELoad1(j) = 0
                Next
                KP = Nsrest(i)
                '       ＫpRcompを含む要素を見つけ、その作用力の積算
                For NE = 1 To Nelem
                    KL = 0
                    For N = 1 To 8
                        If NNelem(NE, N) = KP Then
                            KL = N : Exit For
                        End If
                    Next
                    If KL > 0 Then
                        KE = 0
                        For N = 1 To 8
                            K = NNelem(NE, N)
                            NP = Ndim * (Kcomp(K) - 1)
                            For j = 1 To Ndim
                                KE = KE + 1
                                ELoad2(KE) = Tf(NP + j)
                            Next
                        Next
                        ElemMatrix3(NE, NUM, th, rnu, ELoad2)
                        For j = 2 To Nvar
                            For K = 1 To j - 1
                                Ek(j, K) = Ek(K, j)
                            Next
                        Next
                        '      要素節点の作用力
                        For j = 1 To Nvar
                            Qf = 0
                            For K = 1 To Nvar
                                Qf = Qf + Ek(j, K) * ELoad2(K)
                            Next
                            ELoad3(j) = Qf
                        Next
                        For j = 1 To Ndim
                            N = Ndim * (KL - 1) + j
                            ELoad1(j) = ELoad1(j) + ELoad3(N)
                        Next
                    End If
                Next
                '      出力
                SAng = SAngle(i) * Rad '角度のラジアン
                ' The summed force is rotated into the slope's frame. F2(1) lies along the slope
                ' angle and F2(2) is perpendicular to it; only the perpendicular force is printed.
                CosA = Math.Cos(SAng) : SinA = Math.Sin(SAng)
                '      r、zの反力（要素からの算定値）（半径、垂直方向力＝zに垂直方向力）
                F2(1) = CosA * ELoad1(1) + SinA * ELoad1(2)
                F2(2) = CosA * ELoad1(2) - SinA * ELoad1(1)
                ADof = Str(KP) & ",  " & Str(F2(2))
                SwK.WriteLine(ADof)
            Next
        End If
    End Sub
#End Region

#Region "Ｂマトリックス"
    '      ガウスポイントでのＢマトリックスの設定
    'input   kg  ガウスポイント番号
    'output  none
    Private Sub BMatrix(ByVal kg As Integer)
        Dim i, j, K, M As Integer
        ' B is cleared first because each case fills only its own nonzero entries.
        For i = 1 To Nstress
            For j = 1 To Nvar
                B(i, j) = 0
            Next
        Next
        ' M carries the last column used by the previous node, so j = M+1 advances by Ndim per
        ' node. For Ntype ≤ 2, node K uses columns 2K-1 and 2K.
        M = 0
        For K = 1 To 8
            j = M + 1
            Select Case Ntype
                ' Plane stress and plane strain: rows are εx, εy and γxy from the node's x and y
                ' displacements.
                Case Is <= 2
                    M = j + 1
                    B(1, j) = Dx(K)
                    B(2, M) = Dy(K)
                    B(3, j) = Dy(K)
                    B(3, M) = Dx(K)
                ' Plate, three columns per node. The first (j) is the transverse displacement,
                ' which enters only shear rows 4 and 5. The next two are the rotations; they enter
                ' bending rows 1 to 3 with negative sign and the shear rows through -Shape(K).
                Case Is = 3
                    B(4, j) = Dy(K)
                    B(5, j) = Dx(K)
                    j = j + 1
                    M = j + 1
                    B(1, j) = -Dy(K)
                    B(2, M) = -Dx(K)
                    B(3, j) = -Dx(K)
                    B(3, M) = -Dy(K)
                    B(4, j) = -Shape(K)
                    B(5, M) = -Shape(K)
                ' Axisymmetric: row 3 is the hoop strain, radial displacement over the radius
                ' XG(kg). JacobElem must have set XG(kg) for this point first.
                Case Is = 4
                    M = j + 1
                    B(1, j) = Dx(K)
                    B(2, M) = Dy(K)
                    B(3, j) = Shape(K) / XG(kg)
                    B(4, j) = Dy(K)
                    B(4, M) = Dx(K)
            End Select
        Next
    End Sub
#End Region

#Region "距離関数の計算"
    '      内部自然座標(s,t)の点と座標(xc,yc)との距離の２乗
    'input   s,t  内部自然座標の値
    '       xc,yc  対象座標
    'output  sf  距離の２乗
    Private Sub CalFunc(ByRef sf As Single, ByVal s As Single, ByVal t As Single, _
    ByVal xc As Single, ByVal yc As Single)
        ' Maps (s,t) to x and y through the current element's XE and YE, and overwrites Shape. The
        ' squared distance is returned because its minimum lies at the same point as the
        ' distance's, and it needs no square root.
        ShapeFuncS(s, t)
        Dim i As Integer
        Dim dx1, dy1 As Single
        Dim xs As Single = 0
        Dim ys As Single = 0
        For i = 1 To 8
            xs = xs + Shape(i) * XE(i)
            ys = ys + Shape(i) * YE(i)
        Next
        dx1 = xs - xc
        dy1 = ys - yc
        sf = dx1 * dx1 + dy1 * dy1
    End Sub
#End Region

#Region "要素係数マトリックス"
    '      要素剛性マトリックス、ガウスポイント応力等の計算
    'input   ie  要素番号
    '       istage  0:剛性、正:応力、負:初期歪み
    '       h  板の厚さ
    '       rnu  ポアソン比
    '       ud  単位体積重量
    'output  none
    Private Sub CoeffMatrix(ByVal ie As Integer, ByVal istage As Integer, ByVal h As Double, _
    ByRef rnu As Double, ByVal ud As Double)
        Dim Ja, Jb As Integer
        Dim DetJ, Omega2, Mass As Double
        Dim i, kx, ky, KG, L, M, NP, KP, NS, NV, NG As Integer
        Dim Ey As Single
        Dim r, s, t, Wt, XCO, YCO, Sa, Sb, Sc, Qa, Qb As Double
        Dim Zm As Single
        Dim Grav(2) As Double
        '      自重の方向と係数
        If KindGrav > 0 Then
            ' Ja..Jb selects which node components receive self-weight. These are the plate's W
            ' component only, the axisymmetric z component only, or both x and y, scaled by
            ' GravMulti(1) and GravMulti(2).
            Select Case Ntype
                Case Is = 3
                    Ja = 1 : Jb = 1
                    Grav(1) = GravMulti(1)
                Case Is = 4
                    Ja = 2 : Jb = 2
                    Grav(2) = GravMulti(1)
                Case Else
                    Ja = 1 : Jb = 2
                    Grav(1) = GravMulti(1)
                    Grav(2) = GravMulti(2)
            End Select
        End If
        '      回転による遠心力
        If Ntype = 4 And KindRevF > 0 Then
            ' Mass per unit volume is ud divided by AccGrav. r is 2π times RevPS, the angular
            ' speed, so Omega2 is its square.
            Mass = ud / AccGrav
            r = 6.283185F * RevPS
            Omega2 = r * r
        End If
        ' NG is how many leading stress components have the thermal stress removed: σx and σy in
        ' the plane cases, three components for the plate and axisymmetric cases.
        If Ntype < 3 Then
            NG = 2
        Else
            NG = 3
        End If
        KG = 0
        For kx = 1 To Ngaus
            XCO = PosGaus(kx)
            For ky = 1 To Ngaus
                YCO = PosGaus(ky)
                KG = KG + 1
                '   形状関数値、誘導関数値及びJacobianの計算
                ShapeFunc(XCO, YCO)
                JacobElem(ie, KG, DetJ)
                ' The undeformed Gauss point is needed only in the stress stage of a
                ' large-deformation run; XGI and YGI exist only then.
                If istage > 0 And KindDPL > 0 Then
                    GausInit(KG)
                End If
                ' Integration weight at this point. Plane cases multiply by the thickness and the
                ' axisymmetric case by 2πr; the plate's thickness is already inside DMatrix's
                ' rigidities.
                Wt = DetJ * WeightG(kx) * WeightG(ky)
                Select Case Ntype
                    Case Is < 3
                        Wt = Wt * h
                    Case Is = 4
                        Wt = Wt * 6.283185F * XG(KG)
                End Select
                If istage = 0 Then
                    '      自重による節点荷重
                    If KindGrav > 0 Then
                        s = ud * Wt
                        ' For the plate the weight carries no thickness, so self-weight is
                        ' multiplied by h here.
                        If Ntype = 3 Then s = s * h
                        For L = 1 To 8
                            i = NNelem(ie, L)
                            NP = Ndim * (Kcomp(i) - 1)
                            r = s * Shape(L)
                            For M = Ja To Jb
                                KP = NP + M
                                Tf(KP) = Tf(KP) + r * Grav(M)
                            Next
                        Next
                    End If
                    '      遠心力による節点荷重
                    If Ntype = 4 And KindRevF > 0 Then
                        For L = 1 To 8
                            i = NNelem(ie, L)
                            NP = Ndim * (Kcomp(i) - 1) + 1
                            r = Mass * Shape(L) * Wt
                            ' Centrifugal force per unit volume is mass times ω² times radius. It
                            ' is applied only to the radial, first, component.
                            Tf(NP) = Tf(NP) + r * Omega2 * XG(KG)
                        Next
                    End If
                End If
                ' BMatrix needs Dx, Dy and XG from the JacobElem call above for the same KG.
                BMatrix(KG)
                For i = 1 To Nstress
                    For M = 1 To Nstress
                        D(i, M) = 0
                    Next
                Next
                ' Each Gauss point uses its own current modulus from Eyb, so stiffness and
                ' stresses follow the latest EJoungCalc update.
                Ey = Eyb(ie, KG)
                DMatrix(ie, Ey)
                ' Negative istage computes only the equivalent nodal loads of thermal strain; no
                ' stiffness or stresses are formed.
                If istage < 0 Then
                    '      温度による初期歪みの節点荷重
                    NP = NumMat(ie)
                    r = Alpha(NP)
                    If KindTemp = 0 Then
                        ' With KindTemp 0 the temperature change is interpolated at this Gauss
                        ' point from node temperatures. Otherwise Temp and TempInit are indexed by
                        ' the material number.
                        s = r * (TempG(KG) - TempIG(KG))
                    Else
                        s = r * (Temp(NP) - TempInit(NP))
                    End If
                    ' Free thermal strain αΔT in both normal directions, times D, gives an equal
                    ' stress D(0,0)·αΔT in each. Through Bᵀ this becomes Dx·t and Dy·t at each
                    ' node, plus the hoop term B(3,·)·t in the axisymmetric case.
                    t = D(0, 0) * s * Wt
                    For i = 1 To 8
                        NP = Ndim * (i - 1)
                        ' NPrefer, filled by ElemMatrix, maps element component positions to
                        ' global equation numbers.
                        Ja = NPrefer(NP + 1)
                        Jb = NPrefer(NP + 2)
                        Tf(Ja) = Tf(Ja) + Dx(i) * t
                        Tf(Jb) = Tf(Jb) + Dy(i) * t
                        If Ntype = 4 Then
                            L = 2 * i - 1
                            Tf(Ja) = Tf(Ja) + B(3, L) * t
                        End If
                    Next
                Else
                    ' Db = D·B serves both the stiffness Bᵀ·Db·Wt and the stresses Db·Eu.
                    For NS = 1 To Nstress
                        For i = 1 To Nvar
                            Db(NS, i) = 0
                            For M = 1 To Nstress
                                Db(NS, i) = Db(NS, i) + D(NS, M) * B(M, i)
                            Next
                        Next
                        ' In the stress stage Sgaus receives D·B·Eu for this Gauss point, so Eu
                        ' must hold the element's displacements before the call.
                        If istage > 0 Then
                            Sgaus(KG, NS) = 0
                            NV = 0
                            For L = 1 To 8
                                For M = 1 To Ndim
                                    NV = NV + 1
                                    Sgaus(KG, NS) = Sgaus(KG, NS) + Db(NS, NV) * Eu(NV)
                                Next
                            Next
                        End If
                    Next
                    If istage = 0 Then
                        '      要素剛性マトリックス（上三角）
                        For i = 1 To Nvar
                            ' Only the upper triangle M ≥ i is accumulated. ElemMatrix cleared
                            ' exactly that part, and Store reads only it.
                            For M = i To Nvar
                                For NS = 1 To Nstress
                                    Ek(i, M) = Ek(i, M) + B(NS, i) * Db(NS, M) * Wt
                                Next
                            Next
                        Next
                    Else
                        ' Subtracts the thermal stress D(0,0)·αΔT from the first NG components, so
                        ' reported stresses exclude free thermal expansion.
                        If KindHSt > 0 Then
                            NP = NumMat(ie)
                            r = Alpha(NP)
                            If KindTemp = 0 Then
                                s = r * (TempG(KG) - TempIG(KG))
                            Else
                                s = r * (Temp(NP) - TempInit(NP))
                            End If
                            t = D(0, 0) * s
                            For NS = 1 To NG
                                Sgaus(KG, NS) = Sgaus(KG, NS) - t
                            Next
                        End If
                        If Ntype = 2 Then
                            ' Plane strain adds σz = ν(σx+σy) in the extra column Nstress+1 that
                            ' InitialSet1 allocated for Ntype 2.
                            Sgaus(KG, Nstress + 1) = rnu * (Sgaus(KG, 1) + Sgaus(KG, 2))
                        ElseIf Ntype = 3 And KindHSt = 0 Then
                            '      板の曲げモーメント、せん断力から応力度への換算
                            Zm = -h * h / 6
                            ' Plate results are moments and shear forces per unit width. Dividing
                            ' by -h²/6 gives surface bending stress, and 1.5/h gives peak shear
                            ' stress: h = 0.1 gives Zm ≈ -0.001667, so a moment of 1 becomes -600.
                            ' Components 1 with 2 and 4 with 5 are then exchanged.
                            Sa = Sgaus(KG, 1) / Zm
                            Sb = Sgaus(KG, 2) / Zm
                            Sc = Sgaus(KG, 3) / Zm
                            Qa = Sgaus(KG, 4) * 1.5 / h
                            Qb = Sgaus(KG, 5) * 1.5 / h
                            Sgaus(KG, 1) = Sb
                            Sgaus(KG, 2) = Sa
                            Sgaus(KG, 3) = Sc
                            Sgaus(KG, 4) = Qb
                            Sgaus(KG, 5) = Qa
                        End If
                    End If
                End If
            Next
        Next
    End Sub
#End Region

#Region "要素係数マトリックス（反力計算用）"
    '      要素剛性マトリックスの計算
    'input   ie  要素番号
    '       h  板の厚さ
    '       rnu  ポアソン比
    'output  none
    Private Sub CoeffMatrix2(ByVal ie As Integer, ByVal h As Double, ByRef rnu As Double)
        ' Same stiffness integration as the istage 0 path of CoeffMatrix, but without loads,
        ' thermal terms or stresses. ElemMatrix3 sets XE and YE and clears Ek before calling it.
        Dim i, kx, M, NS, ky As Integer
        Dim KG As Integer = 0
        Dim Wt, DetJ As Double
        Dim Ey, XCO, YCO As Double
        For kx = 1 To Ngaus
            XCO = PosGaus(kx)
            For ky = 1 To Ngaus
                YCO = PosGaus(ky)
                KG = KG + 1
                ShapeFunc(XCO, YCO)
                JacobElem(ie, KG, DetJ)
                Wt = DetJ * WeightG(kx) * WeightG(ky)
                Select Case Ntype
                    Case Is < 3
                        Wt = Wt * h
                    Case Is = 4
                        Wt = Wt * 6.283185F * XG(KG)
                End Select
                BMatrix(KG)
                Ey = Eyb(ie, KG)
                DMatrix(ie, Ey)
                For NS = 1 To Nstress
                    For i = 1 To Nvar
                        Db(NS, i) = 0
                        For M = 1 To Nstress
                            Db(NS, i) = Db(NS, i) + D(NS, M) * B(M, i)
                        Next
                    Next
                Next
                For i = 1 To Nvar
                    For M = i To Nvar
                        For NS = 1 To Nstress
                            Ek(i, M) = Ek(i, M) + B(NS, i) * Db(NS, M) * Wt
                        Next
                    Next
                Next
            Next
        Next
    End Sub
#End Region

#Region "方向余弦の計算"
    '      ２点間の方向余弦
    'input   aval1,aval2  始点、終点座標
    'output  acos  方向余弦
    Private Sub CosCalc2(ByVal aval1() As Single, ByVal aval2() As Single, ByRef acos() As Single)
        ' Returns the unit vector from aval1 to aval2 in acos(1..2); from (0,0) to (3,4) it gives
        ' 0.6 and 0.8. The two points must differ, since their distance is the divisor.
        Dim i As Integer
        Dim s As Single
        Dim dl(2) As Single
        For i = 1 To 2
            dl(i) = aval2(i) - aval1(i)
        Next
        s = 0
        For i = 1 To 2
            s = s + dl(i) * dl(i)
        Next
        s = Math.Sqrt(s)
        For i = 1 To 2
            acos(i) = dl(i) / s
        Next
    End Sub
#End Region

#Region "デバッグ出力"
    '      全体マトリックスのファイル出力
    'input   mh  バンド幅
    '       nx  行数
    'output  none
    Private Sub Debug1(ByVal mh As Integer, ByVal nx As Integer)
        ' Writes each row i of the skyline matrix, from column i to i+mh-1, five nonzero entries
        ' per line, then halts in the debugger with Stop.
        Dim txt, fname As String
        Dim i, k As Integer
        Dim fno As Integer = FreeFile()
        fname = DirOpen & "\FEM2NLdebug1.dat"
        FileOpen(fno, fname, OpenMode.Output)
        txt = "＜＜全体マトリックスデータ＞＞"
        WriteLine(fno, txt)
        Dim j, L, Ip As Integer
        Dim tv As Single
        For i = 1 To nx
            txt = "行" & Str(i)
            WriteLine(fno, txt)
            L = i + mh - 1
            If L > nx Then L = nx
            k = 0
            For j = i To L
                ' Position of entry (i,j) within column j of the skyline.
                Ip = Idiag(j) - (j - i)
                tv = Tk(Ip)
                If tv <> 0 Then
                    If k = 0 Then
                        txt = Str(j) & ",  " & Str(tv)
                    Else
                        txt = txt & ",    " & Str(j) & ",  " & Str(tv)
                    End If
                    If k = 4 Then
                        PrintLine(fno, txt)
                        k = 0
                    Else
                        k = k + 1
                    End If
                End If
            Next
            If k > 0 Then
                PrintLine(fno, txt)
            End If
        Next
        FileClose(fno)
        Stop
    End Sub

    '      要素剛性マトリックスのファイル出力
    'input   none
    'output  none
    Private Sub Debug2()
        ' Writes the first 8 rows and columns of Ek, which is upper triangular unless a caller has
        ' mirrored it.
        Dim txt As String
        Dim fname As String = DirOpen & "\FEM2NLDebug2.dat"
        Dim i, j As Integer
        Dim tv As Single
        Dim fno As Integer = FreeFile()
        FileOpen(fno, fname, OpenMode.Output)
        For i = 1 To 8
            WriteLine(fno, "行番号", i)
            tv = Ek(i, 1)
            txt = Str(tv)
            For j = 2 To 8
                tv = Ek(i, j)
                txt = txt & ",  " & Str(tv)
            Next
            PrintLine(fno, txt)
        Next
        FileClose(fno)
        Stop
    End Sub

    '      右辺ベクトルのファイル出力
    'input   none
    'output  none
    Private Sub Debug5()
        ' Writes every Tf value by equation number.
        Dim txt, fname As String
        Dim i As Integer
        Dim fno As Integer = FreeFile()
        fname = DirOpen & "\FEM2NLDebug5.dat"
        FileOpen(fno, fname, OpenMode.Output)
        txt = "右辺ベクトル"
        WriteLine(fno, txt)
        WriteLine(fno, "行番号、右辺値")
        For i = 1 To Nall
            txt = Str(i)
            txt = txt & ",  " & Str(Tf(i))
            PrintLine(fno, txt)
        Next
        FileClose(fno)
        Stop
    End Sub
#End Region

#Region "Ｄマトリックス"
    '      応力―歪み関係のＤマトリックスの設定
    'input   ie  要素番号
    '       e  ヤング係数
    'output  none
    Private Sub DMatrix(ByVal ie As Integer, ByVal e As Single)
        ' Sets D for the current Ntype with modulus e. Only rows and columns 1 to Nstress are
        ' cleared; D(0,0) is assigned in the plane and axisymmetric cases.
        Dim i, j, KM As Integer
        Dim th, rnu, ud As Single
        Dim g1, g2 As Double
        For i = 1 To Nstress
            For j = 1 To Nstress
                D(i, j) = 0
            Next
        Next
        KM = NumMat(ie)
        rnu = DataMat(KM, 2)
        If Ntype < 4 Then
            th = DataMat(KM, 3)
            ud = DataMat(KM, 4)
        Else
            ud = DataMat(KM, 3)
        End If
        Select Case Ntype
            Case Is = 1
                ' Plane stress. D(0,0) = E/(1-ν) is the stress produced per unit of equal thermal
                ' strain in both directions.
                D(0, 0) = e / (1 - rnu)
                g1 = e / (1 - rnu * rnu)
                D(1, 1) = g1
                D(2, 2) = g1
                D(1, 2) = g1 * rnu
                D(2, 1) = g1 * rnu
                D(3, 3) = g1 * (1 - rnu) / 2
            Case Is = 2
                ' Plane strain. D(0,0) = E/(1-2ν) plays the same role with the out-of-plane strain
                ' restrained.
                D(0, 0) = e / (1 - 2 * rnu)
                g1 = e * (1 - rnu) / ((1 + rnu) * (1 - 2 * rnu))
                D(1, 1) = g1
                D(2, 2) = g1
                D(1, 2) = g1 * rnu / (1 - rnu)
                D(2, 1) = D(1, 2)
                D(3, 3) = g1 * (1 - 2 * rnu) / (2 * (1 - rnu))
            Case Is = 3
                ' Plate bending rigidity is E·t³/(12(1-ν²)), with t from DataMat column 3. Shear
                ' rigidity E·t/(2.4(1+ν)) equals 5/6 of G·t, where G = E/(2(1+ν)).
                D(1, 1) = e * th ^ 3 / (12 * (1 - rnu * rnu))
                D(1, 2) = rnu * D(1, 1)
                D(2, 1) = D(1, 2)
                D(3, 3) = (1 - rnu) * D(1, 1) / 2
                D(4, 4) = e * th / (2.4 * (1 + rnu))
                D(2, 2) = D(1, 1)
                D(5, 5) = D(4, 4)
            Case Is = 4
                ' Axisymmetric: a full isotropic normal block over r, z and θ, plus the rz shear
                ' term.
                D(0, 0) = e / (1 - 2 * rnu)
                g1 = e * (1 - rnu) / ((1 + rnu) * (1 - 2 * rnu))
                g2 = g1 * rnu / (1 - rnu)
                D(1, 1) = g1
                D(2, 2) = g1
                D(3, 3) = g1
                D(1, 2) = g2
                D(2, 1) = g2
                D(1, 3) = g2
                D(3, 1) = g2
                D(2, 3) = g2
                D(3, 2) = g2
                D(4, 4) = g1 * (1 - 2 * rnu) / (2 * (1 - rnu))
        End Select
    End Sub
#End Region

#Region "相当歪みからのヤング係数算定"
    '      ガウスポイントの相当歪みからヤング係数を算定
    'input   ie  要素番号
    'output  ej  ヤング係数
    Private Sub EJoungCalc(ByVal ie As Integer, ByRef ej As Single)
        ' Computes an equivalent strain from EpsG and passes it with the material number to
        ' StateCalc, which returns the modulus ej. EpsG must already hold the current Gauss
        ' point's strains.
        Dim KM As Integer = NumMat(ie)
        Dim s1, s2, Eeq, e3 As Double
        Dim rnu As Double = DataMat(KM, 2)
        Select Case Ntype
            Case Is = 1
                ' Plane stress: s1 = (ε1-ε2)² + ε1² + ε2², the three squared differences taken
                ' with a third normal strain of 0.
                s1 = 2 * (EpsG(1) ^ 2 - EpsG(1) * EpsG(2) + EpsG(2) ^ 2)
                s2 = 1.5 * EpsG(3) ^ 2
            Case Is = 2
                ' Plane strain: the third normal strain used is e3 = ν(ε1+ε2).
                e3 = rnu * (EpsG(1) + EpsG(2))
                s1 = (EpsG(1) - EpsG(2)) ^ 2 + (EpsG(1) - e3) ^ 2 + (EpsG(2) - e3) ^ 2
                s2 = 1.5 * EpsG(3) ^ 2
            Case Is = 3
                s1 = 2 * (EpsG(1) ^ 2 - EpsG(1) * EpsG(2) + EpsG(2) ^ 2)
                s2 = 1.5 * (EpsG(3) ^ 2 + EpsG(4) ^ 2 + EpsG(5) ^ 2)
            Case Is = 4
                s1 = (EpsG(1) - EpsG(2)) ^ 2 + (EpsG(2) - EpsG(3)) ^ 2 + (EpsG(3) - EpsG(1)) ^ 2
                s2 = 1.5 * EpsG(4) ^ 2
        End Select
        '      相当歪み
        Eeq = Math.Sqrt((s1 + s2) * 2 / 9)
        ' Eeq = √(2/9·(s1+s2)). In plane stress with ε1 = 0.001 and the rest 0, s1 = 2e-6 and Eeq
        ' ≈ 0.000667.
        If Eeq > EpsMax Then
            EpsMax = Eeq
        End If
        StateCalc(KM, ej, Eeq)
    End Sub
#End Region

#Region "座標位置を含む要素の探索"
    '      座標(xb,yb)を含む要素番号を求める
    'input   xb,yb  対象座標
    'output  ke  要素番号（見つからない場合0）
    Private Sub ElemFA(ByRef ke As Integer, ByVal xb As Single, ByVal yb As Single)
        Dim i, iflg, c, nd, e1, n1, n2 As Integer
        Dim area, tol, xs, x1, x2, ys, y1, y2 As Single
        Dim px(3), py(3) As Single
        ' Each element is split into 8 triangles, each joining two consecutive boundary nodes (1
        ' to 8 in order) with the node average. The point is accepted when none of one triangle's
        ' three AreaCalc results is negative. The first accepted element wins, so a point on a
        ' shared edge goes to the lower element number.
        ke = 0
        For i = 1 To Nelem
            xs = 0 : ys = 0
            For e1 = 1 To 8
                XE(e1) = X(NNelem(i, e1))
                YE(e1) = Y(NNelem(i, e1))
                xs = xs + XE(e1)
                ys = ys + YE(e1)
            Next
            ' The node average is the common apex of all eight triangles.
            px(3) = xs / 8 : py(3) = ys / 8
            '      要素中心と各辺の三角形での判定
            For e1 = 1 To 8
                Select Case e1
                    Case 1 : n1 = 1 : n2 = 2
                    Case 2 : n1 = 2 : n2 = 3
                    Case 3 : n1 = 3 : n2 = 4
                    Case 4 : n1 = 4 : n2 = 5
                    Case 5 : n1 = 5 : n2 = 6
                    Case 6 : n1 = 6 : n2 = 7
                    Case 7 : n1 = 7 : n2 = 8
                    Case 8 : n1 = 8 : n2 = 1
                End Select
                px(1) = XE(n1) : py(1) = YE(n1)
                px(2) = XE(n2) : py(2) = YE(n2)
                iflg = 0
                For c = 1 To 3
                    x1 = px(c) : y1 = py(c)
                    nd = c + 1
                    If nd > 3 Then nd = 1
                    x2 = px(nd) : y2 = py(nd)
                    AreaCalc(area, x1, y1, x2, y2, xb, yb)
                    If area < 0 Then
                        iflg = -1 : Exit For
                    End If
                Next
                If iflg = 0 Then
                    ke = i : Exit Sub
                End If
            Next
        Next
        '      見つからない場合は許容誤差を考慮して再探索
        If ke = 0 Then
            ' The second pass accepts areas down to -tol, a tenth of the element's triangle on nodes
            ' 1, 2 and the centroid, so points on or just outside an edge still find an element; ke
            ' stays 0 if none does.
            For i = 1 To Nelem
                xs = 0 : ys = 0
                For e1 = 1 To 8
                    XE(e1) = X(NNelem(i, e1))
                    YE(e1) = Y(NNelem(i, e1))
                    xs = xs + XE(e1)
                    ys = ys + YE(e1)
                Next
                xs = xs / 8 : ys = ys / 8
                ' The tolerance is scaled from each element's own size, so the allowance does not
                ' depend on the units.
                AreaCalc(area, XE(1), YE(1), XE(2), YE(2), xs, ys)
                tol = 0.1 * area
                px(3) = xs : py(3) = ys
                For e1 = 1 To 8
                    Select Case e1
                        Case 1 : n1 = 1 : n2 = 2
                        Case 2 : n1 = 2 : n2 = 3
                        Case 3 : n1 = 3 : n2 = 4
                        Case 4 : n1 = 4 : n2 = 5
                        Case 5 : n1 = 5 : n2 = 6
                        Case 6 : n1 = 6 : n2 = 7
                        Case 7 : n1 = 7 : n2 = 8
                        Case 8 : n1 = 8 : n2 = 1
                    End Select
                    px(1) = XE(n1) : py(1) = YE(n1)
                    px(2) = XE(n2) : py(2) = YE(n2)
                    iflg = 0
                    For c = 1 To 3
                        x1 = px(c) : y1 = py(c)
                        nd = c + 1
                        If nd > 3 Then nd = 1
                        x2 = px(nd) : y2 = py(nd)
                        AreaCalc(area, x1, y1, x2, y2, xb, yb)
                        If area < -tol Then
                            iflg = -1 : Exit For
                        End If
                    Next
                    ' On success ke is this element and XE, YE hold its nodes; otherwise they hold
                    ' the last element examined.
                    If iflg = 0 Then
                        ke = i : Exit Sub
                    End If
                Next
            Next
        End If
    End Sub
#End Region

#Region "要素マトリックス"
    '      要素データ設定と要素剛性マトリックス等の計算
    'input   ie  要素番号
    '       istage  0:剛性、正:応力、負:初期歪み
    '       kb  前回の材料番号
    'output  kb 　その要素での材料番号
    '       h  板の厚さ
    '       rnu  ポアソン比
    '       ud  単位体積重量
    Private Sub ElemMatrix(ByVal ie As Integer, ByVal istage As Integer, ByRef kb As Integer, _
    ByRef h As Double, ByRef rnu As Double, ByRef ud As Double)
        Dim i, j, K, KM, NP, NV As Integer
        ' Material data are read only when the material number differs from kb; otherwise h, rnu
        ' and ud keep their earlier values. Callers must pass the same variables on every call and
        ' start kb at 0 to force the first read.
        KM = NumMat(ie)
        If KM <> kb Then
            kb = KM
            rnu = DataMat(KM, 2)
            If Ntype < 4 Then
                h = DataMat(KM, 3)
                ud = DataMat(KM, 4)
            Else
                ud = DataMat(KM, 3)
            End If
        End If
        ' Only the upper triangle is cleared, matching what CoeffMatrix adds.
        For i = 1 To Nvar
            For j = i To Nvar
                Ek(i, j) = 0
            Next
        Next
        NV = 0
        For K = 1 To 8
            i = NNelem(ie, K)
            XE(K) = X(i)
            YE(K) = Y(i)
            ' Undeformed coordinates are kept only in the stress stage of a large-deformation run,
            ' for GausInit.
            If istage > 0 And KindDPL > 0 Then
                XEI(K) = X(i)
                YEI(K) = Y(i)
            End If
            If KindHSt > 0 And KindTemp = 0 Then
                TempE(K) = Temp(i)
                TempIE(K) = TempInit(i)
            End If
            ' NPrefer(NV) records the global equation for element position NV. Store and the
            ' thermal load loop rely on it.
            NP = Ndim * (Kcomp(i) - 1)
            For j = 1 To Ndim
                NV = NV + 1
                NP = NP + 1
                NPrefer(NV) = NP
                '      大変形の場合は変位後の座標
                If KindDPL > 0 Then
                    ' With large deformation the element is formed on coordinates moved by the
                    ' previous solution Tfx. Only the first two components shift x and y.
                    Select Case j
                        Case 1
                            XE(K) = XE(K) + Tfx(NP)
                        Case 2
                            YE(K) = YE(K) + Tfx(NP)
                    End Select
                End If
            Next
        Next
        CoeffMatrix(ie, istage, h, rnu, ud)
    End Sub

    '      要素データ設定と要素歪みの計算
    'input   ie  要素番号
    'output  none
    Private Sub ElemMatrix2(ByVal ie As Integer)
        ' Prepares geometry and NPrefer like ElemMatrix, without reading material data, then
        ' computes Gauss point strains and moduli from Eu, which GausCalc fills.
        Dim i, j, K, NP, NV As Integer
        For i = 1 To Nvar
            For j = i To Nvar
                Ek(i, j) = 0
            Next
        Next
        NV = 0
        For K = 1 To 8
            i = NNelem(ie, K)
            XE(K) = X(i)
            YE(K) = Y(i)
            NP = Ndim * (Kcomp(i) - 1)
            For j = 1 To Ndim
                NV = NV + 1
                NP = NP + 1
                NPrefer(NV) = NP
                If KindDPL > 0 Then
                    Select Case j
                        Case 1
                            XE(K) = XE(K) + Tfx(NP)
                        Case 2
                            YE(K) = YE(K) + Tfx(NP)
                    End Select
                End If
            Next
        Next
        EpsElem(ie)
    End Sub

    '      反力計算用の要素剛性マトリックスの計算
    'input   ie  要素番号
    '       kb  前回の材料番号
    '       zbuf  要素節点変位
    'output  kb 　その要素での材料番号
    '       h  板の厚さ
    '       rnu  ポアソン比
    Private Sub ElemMatrix3(ByVal ie As Integer, ByRef kb As Integer, ByRef h As Double, _
    ByRef rnu As Double, ByVal zbuf() As Single)
        Dim i, j, K, KM, NV As Integer
        ' Cached material check as in ElemMatrix. D is cleared on a material change, and only rnu
        ' and h are read because no loads are formed here.
        KM = NumMat(ie)
        If KM <> kb Then
            For i = 1 To Nstress
                For j = 1 To Nstress
                    D(i, j) = 0
                Next
            Next
            kb = KM
            rnu = DataMat(KM, 2)
            If Ntype < 4 Then
                h = DataMat(KM, 3)
            End If
        End If
        For i = 1 To Nvar
            For j = i To Nvar
                Ek(i, j) = 0
            Next
        Next
        NV = 0
        For K = 1 To 8
            i = NNelem(ie, K)
            XE(K) = X(i)
            YE(K) = Y(i)
            For j = 1 To Ndim
                NV = NV + 1
                If KindDPL > 0 Then
                    Select Case j
                        Case 1
                            ' zbuf is the element displacement vector, so large-deformation
                            ' coordinates use the displacements passed in rather than Tfx.
                            XE(K) = XE(K) + zbuf(NV)
                        Case 2
                            YE(K) = YE(K) + zbuf(NV)
                    End Select
                End If
            Next
        Next
        CoeffMatrix2(ie, h, rnu)
    End Sub

    '      Mindlin板要素のガウスポイント応力からのヤング係数更新
    'input   ie  要素番号
    'output  none
    Private Sub ElemMatrixPL(ByVal ie As Integer)
        Dim i, j, K, KG, NV, NP, KB As Integer
        Dim Ey, Gs, th, rnu, ud As Double
        For i = 1 To Nvar
            For j = i To Nvar
                Ek(i, j) = 0
            Next
        Next
        NV = 0
        For K = 1 To 8
            i = NNelem(ie, K)
            XE(K) = X(i)
            YE(K) = Y(i)
            NP = Ndim * (Kcomp(i) - 1)
            For j = 1 To Ndim
                NV = NV + 1
                NP = NP + 1
                NPrefer(NV) = NP
                If KindDPL > 0 Then
                    Select Case j
                        Case 1
                            XE(K) = XE(K) + Tfx(NP)
                        Case 2
                            YE(K) = YE(K) + Tfx(NP)
                    End Select
                End If
            Next
        Next
        Dim NG As Integer = 9
        ' With istage 1, ElemMatrix fills Sgaus for this element's 9 Gauss points as CoeffMatrix's
        ' stress stage leaves them. KB is 0 here, so material data are always read.
        ElemMatrix(ie, 1, KB, th, rnu, ud)
        KB = NumMat(ie)
        rnu = DataMat(KB, 2)
        For KG = 1 To NG
            Ey = Eyb(ie, KG)
            ' Strains are recovered from these results: normal components are divided by Ey and
            ' shear components by G = Ey/(2(1+ν)). Ey = 200 and ν = 0.3 give G ≈ 76.9.
            Gs = 0.5 * Ey / (1 + rnu)
            EpsG(1) = Sgaus(KG, 1) / Ey
            EpsG(2) = Sgaus(KG, 2) / Ey
            EpsG(3) = Sgaus(KG, 3) / Gs
            EpsG(4) = Sgaus(KG, 4) / Gs
            EpsG(5) = Sgaus(KG, 5) / Gs
            ' EJoungCalc replaces Ey with the modulus for the recovered strains, which is stored
            ' for the next assembly.
            EJoungCalc(ie, Ey)
            Eyb(ie, KG) = Ey
        Next
    End Sub
#End Region

#Region "要素節点歪み"
    '      要素節点歪み成分の算定
    'input   IE  要素番号
    'output  none
    Private Sub EpsElem(ByVal IE As Integer)
        ' For each of the 9 Gauss points, in kx-outer order, strain is B·Eu and the new modulus
        ' goes to Eyb(IE,KG). ElemMatrix2 must have set XE and YE, and Eu must hold the element
        ' displacements.
        Dim i, j, K, KG, L, N, M As Integer
        Dim Ey As Single
        Dim Eom, DetJ, XCO, YCO As Double
        KG = 0
        For N = 1 To Ngaus
            XCO = PosGaus(N)
            For j = 1 To Ngaus
                YCO = PosGaus(j)
                KG = KG + 1
                '   形状関数値、誘導関数値の計算
                ShapeFunc(XCO, YCO)
                JacobElem(IE, KG, DetJ)
                BMatrix(KG)
                '   要素内各点歪み成分計算
                For i = 1 To Nstress
                    Eom = 0
                    L = 0
                    For K = 1 To 8
                        For M = 1 To Ndim
                            L = L + 1
                            Eom = Eom + B(i, L) * Eu(L)
                        Next
                    Next
                    EpsG(i) = Eom
                Next
                EJoungCalc(IE, Ey)
                Eyb(IE, KG) = Ey
            Next
        Next
    End Sub
#End Region

#Region "要素毎の歪み状態の計算"
    '      収束計算後の要素ガウスポイントでの歪み及びヤング係数の更新
    'input   none
    'output  none
    Private Sub GausCalc()
        Dim i, j, K, KM, NP As Integer
        ' Runs after Tfx has been set to the latest solution. Each element's displacements are
        ' copied from Tfx into Eu and its Gauss point moduli updated, so the next assembly uses
        ' them.
        For K = 1 To Nelem '要素ループ
            KM = 0
            '      各要素節点データ設定
            For i = 1 To 8
                j = NNelem(K, i)
                NP = Ndim * (Kcomp(j) - 1)
                For j = 1 To Ndim
                    KM = KM + 1
                    NP = NP + 1
                    Eu(KM) = Tfx(NP)
                Next
            Next
            ' The plate recovers strains from stresses in ElemMatrixPL; the other cases compute
            ' them directly from B in ElemMatrix2.
            If Ntype = 3 Then
                ElemMatrixPL(K)
            Else
                ElemMatrix2(K)
            End If
        Next

    End Sub

#End Region

#Region "初期応力定義"
    Private Sub InitialSet1()
        Dim K, i, j As Integer
        Dim Ys As Single
        '      Nstress  応力等の数
        '      Nvar  各要素の自由度数
        '       Nall  総節点数×各節点自由度数
        '      Eyb(IE,IP)  要素応力等判定用降伏応力度
        Select Case Ntype
            ' Stress components and element unknowns per type. The plate has 5 and 24 (8 nodes ×
            ' 3). The others have 16 (8 × 2), with 4 components for axisymmetric and 3 for the
            ' plane cases.
            Case Is = 3 'Mindlin板要素
                Nstress = 5 : Nvar = 24
            Case Is = 4 'Oaxis要素
                Nstress = 4 : Nvar = 16
            Case Else
                Nstress = 3 : Nvar = 16
        End Select
        ' K adds a column for σz in plane strain, so the stress arrays can hold it.
        If Ntype = 2 Then
            K = Nstress + 1
        Else
            K = Nstress
        End If
        Nall = Ndim * Npoint
        ' Sgaus and Eyb hold 9 Gauss points, the 3 by 3 rule set below. Tf and Tfx hold Nall
        ' equations.
        ReDim NPrefer(Nvar), Ek(Nvar, Nvar), B(Nstress, Nvar), _
        D(Nstress, Nstress), Db(Nstress, Nvar), Nw(Npoint), Eu(Nvar), _
        Sgaus(9, K), Spoint(8, K), Tp(Npoint, K), Eyb(Nelem, 9), _
        Tf(Nall), Tfx(Nall)
        If KindDPL > 0 Then
            ReDim XEI(8), YEI(8), XGI(9), YGI(9)
        End If
        '      ＝Gauss点の座標、荷重係数設定
        PosGaus(3) = 0.7745967
        ' Three-point Gauss rule: points 0 and ±√0.6 with weights 8/9 and 5/9.
        PosGaus(1) = -PosGaus(3)
        PosGaus(2) = 0
        WeightG(1) = 0.5555556
        WeightG(3) = WeightG(1)
        WeightG(2) = 0.8888889
        '      Eybの初期設定
        For K = 1 To Nelem
            ' Every Gauss point starts with DataMat(material,1) as its modulus for the first
            ' assembly.
            i = NumMat(K)
            Ys = DataMat(i, 1)
            For j = 1 To 9
                Eyb(K, j) = Ys
            Next
        Next
    End Sub
#End Region

#Region "剛性マトリックスの圧縮保存インデックス設定"
    '      スカイライン圧縮保存のインデックス数と対角項位置の設定
    'input   mb  バンド幅
    'output  none
    Private Sub InitialSet2(ByVal mb As Integer)
        Dim ia, K, KL, id, NE, N, KP, h, i0, KS, kk, n1, n2, nsub, ncol, ncount As Integer
        Dim Ichk(Npoint) As Integer
        ncount = 0
        ' nsub = Ndim(Ndim-1)/2 is the number of below-diagonal entries in a node's own Ndim by
        ' Ndim block, which are not stored: 1 for Ndim 2, 3 for Ndim 3.
        nsub = CInt(Ndim * (Ndim - 1) / 2)
        '      保存配列のインデックス数
        For ia = 1 To Npoint
            ' Node rows are taken in renumbered order, and only columns within the band window
            ' i0..ia are searched. KRcomp(ia) gives the input node whose new number is ia.
            i0 = ia - mb + 1
            If i0 < 0 Then i0 = 1
            For h = i0 To ia
                Ichk(h) = 0
            Next
            KP = KRcomp(ia)
            ' Ichk marks each renumbered node ≤ ia that shares an element or a spring with node
            ' ia. The lowest marked node in the window, KS, sets the height of this node's
            ' columns.
            For NE = 1 To Nelem
                KL = 0
                For N = 1 To 8
                    If NNelem(NE, N) = KP Then
                        KL = 1 : Exit For
                    End If
                Next
                If KL > 0 Then
                    For N = 1 To 8
                        K = Kcomp(NNelem(NE, N))
                        If K <= ia Then Ichk(K) = 1
                    Next
                End If
            Next
            If Nspring > 0 Then
                For h = 1 To Nspring
                    n1 = KPspring(h, 1)
                    n2 = KPspring(h, 2)
                    If n1 = KP Then
                        If n2 > 0 Then
                            K = Kcomp(n2)
                            If K <= ia Then Ichk(K) = 1
                        End If
                    ElseIf n2 = KP Then
                        K = Kcomp(n1)
                        If K <= ia Then Ichk(K) = 1
                    End If
                Next
            End If
            KS = 0
            For h = i0 To ia
                If Ichk(h) > 0 Then
                    KS = h : Exit For
                End If
            Next
            ' With no marked node in the window the skyline cannot be formed, and the program ends
            ' after the message.
            If KS = 0 Then
                MsgBox("対象列が見当たらないエラーが発生しました！", MsgBoxStyle.OkOnly, "計算エラー")
                End
            End If
            ncol = ia - KS + 1
            ' Each node contributes ncol·Ndim² values minus nsub; Ndim 2 and ncol 3 give 12 - 1 =
            ' 11.
            ncount = ncount + ncol * Ndim * Ndim - nsub
        Next
        NumEff = ncount
        ' Idiag has one entry per equation.
        ReDim Tk(NumEff), Idiag(Nall)
        '      対角項のインデックス
        ncount = 0
        nsub = 0
        For ia = 1 To Npoint
            i0 = ia - mb + 1
            If i0 < 0 Then i0 = 1
            For h = i0 To ia
                Ichk(h) = 0
            Next
            KP = KRcomp(ia)
            For NE = 1 To Nelem
                KL = 0
                For N = 1 To 8
                    If NNelem(NE, N) = KP Then
                        KL = 1 : Exit For
                    End If
                Next
                If KL > 0 Then
                    For N = 1 To 8
                        K = Kcomp(NNelem(NE, N))
                        If K <= ia Then Ichk(K) = 1
                    Next
                End If
            Next
            If Nspring > 0 Then
                For h = 1 To Nspring
                    n1 = KPspring(h, 1)
                    n2 = KPspring(h, 2)
                    If n1 = KP Then
                        If n2 > 0 Then
                            K = Kcomp(n2)
                            If K <= ia Then Ichk(K) = 1
                        End If
                    ElseIf n2 = KP Then
                        K = Kcomp(n1)
                        If K <= ia Then Ichk(K) = 1
                    End If
                Next
            End If
            KS = 0
            For h = i0 To ia
                If Ichk(h) > 0 Then
                    KS = h : Exit For
                End If
            Next
            ' For component id of node ia, the column holds Ndim values for each node KS..ia-1 and
            ' id values for node ia itself. Idiag(nsub) is therefore the running total at the
            ' diagonal; with Ndim 2 and KS = ia the two columns add 1 and 2 entries.
            For id = 1 To Ndim
                nsub = nsub + 1
                For h = KS To ia
                    If h = ia Then
                        n2 = id
                    Else
                        n2 = Ndim
                    End If
                    For kk = 1 To n2
                        ncount = ncount + 1
                    Next
                Next
                Idiag(nsub) = ncount
            Next
        Next
    End Sub
#End Region

#Region "初期歪みによる節点荷重"
    '      温度による初期歪みの節点荷重設定
    'input   none
    'output  none
    Private Sub InitStrain()
        Dim i1, ie As Integer
        ' NHH is ElemMatrix's material cache, and 0 forces the first read. istage -1 only adds
        ' thermal loads to Tf, with DoEvents every 100 elements to keep the form responsive.
        Dim NHH As Integer = 0
        Application.DoEvents()
        i1 = 0
        Dim th, rnu, ud As Double
        For ie = 1 To Nelem
            ElemMatrix(ie, -1, NHH, th, rnu, ud)
            If i1 < 99 Then
                i1 = i1 + 1
            Else
                Application.DoEvents()
                i1 = 0
            End If
        Next
    End Sub
#End Region

#Region "Jacobianの計算"
    '      ガウスポイント座標、温度及びJacobian、ｄＮｉ／ｄｘ、ｄＮｉ／ｄｙの計算
    'input   ie  要素番号
    '       kg  ガウスポイント番号
    'output  dj  Jacobian
    Private Sub JacobElem(ByVal ie As Integer, ByVal kg As Integer, ByRef dj As Double)
        ' Shape, Ds and Dt must already be set for this point. Its coordinates and temperatures go
        ' into slot kg, which later calls read by the same number.
        XG(kg) = 0
        YG(kg) = 0
        TempG(kg) = 0
        TempIG(kg) = 0
        Dim i As Integer
        Dim dxs As Double = 0
        Dim dys As Double = 0
        Dim dxt As Double = 0
        Dim dyt As Double = 0
        For i = 1 To 8
            XG(kg) = XG(kg) + XE(i) * Shape(i)
            YG(kg) = YG(kg) + YE(i) * Shape(i)
            TempG(kg) = TempG(kg) + TempE(i) * Shape(i)
            TempIG(kg) = TempIG(kg) + TempIE(i) * Shape(i)
            dxs = dxs + Ds(i) * XE(i)
            dys = dys + Ds(i) * YE(i)
            dxt = dxt + Dt(i) * XE(i)
            dyt = dyt + Dt(i) * YE(i)
        Next
        ' Determinant of [∂x/∂s ∂y/∂s; ∂x/∂t ∂y/∂t]. A zero or negative value, from an element
        ' whose shape or node order folds it, ends the program after naming the element and point.
        dj = dxs * dyt - dys * dxt
        If dj <= 0 Then
            MsgBox("要素" & LTrim(Str(ie)) & "（ガウス点" & LTrim(Str(kg)) & _
                "）でヤコビアン面積が負か０になりました。", MsgBoxStyle.OkOnly, "計算実行エラー")
            End
        End If
        ' c1..c4 form the inverse Jacobian, so Dx = (∂y/∂t·Ds - ∂y/∂s·Dt)/det. For a 2 by 2 square
        ' along the axes, det is 1 and Dx equals Ds.
        Dim c1 As Double = dyt / dj
        Dim c2, c3 As Double
        Dim c4 As Double = dxs / dj
        c2 = -dys / dj
        c3 = -dxt / dj
        For i = 1 To 8
            Dx(i) = c1 * Ds(i) + c2 * Dt(i)
            Dy(i) = c3 * Ds(i) + c4 * Dt(i)
        Next
    End Sub
#End Region

#Region "未定係数法による極小値計算"
    '      ＨＫ法で座標(xc,yc)からの距離最小となる内部自然座標値の計算
    'input   kmax  最大繰返し回数
    '       s,t  初期値
    '       xc,yc  対象座標
    'output  k  繰返し回数
    '       s0  初期の関数値
    '       sfm  最小の関数値
    '       s,t  極小となる内部自然座標値
    Private Sub KHSolver(ByRef k As Integer, ByVal kmax As Integer, ByRef s0 As Single, _
    ByRef sfm As Single, ByRef s As Single, ByRef t As Single, ByVal xc As Single, ByVal yc As Single)
        Dim i, ifl, jc, kc As Integer
        ' Coordinate search over nv = 2 variables. Each pass tries each variable at ±dx1 around
        ' its current value, keeps any lower squared distance, and adapts that variable's step
        ' ratio.
        Dim nv As Integer = 2
        Xvar(1) = s
        Xvar(2) = t
        Dim dold, dx1, sf, x0, xbest As Single
        Dim Xold(), DXold() As Single
        For i = 1 To nv
            Dratio(i) = 0.1
            EpsX(i) = 0.0001
        Next
        ReDim Xold(nv), DXold(nv)
        k = 0
        ' s0 is the starting value. sfm is the best value found so far, shared across both
        ' variables and all passes.
        CalFunc(s0, s, t, xc, yc)
        sfm = s0
        Do
            kc = 0
            k = k + 1
            For i = 1 To nv
                x0 = Xvar(i)
                xbest = x0
                ' The step is relative: 0.2 with ratio 0.1 gives 0.02. It never falls below EpsX =
                ' 0.0001 in size.
                dx1 = x0 * Dratio(i)
                If Math.Abs(dx1) < EpsX(i) Then dx1 = EpsX(i)
                ' kc stays 0 only when both variables start this pass with the same value and step
                ' as the previous pass. Nothing then moved or changed, and the loop ends.
                If k = 1 Or Not (xbest = Xold(i)) Or Not (dx1 = DXold(i)) Then
                    kc = 1
                End If
                Xold(i) = xbest
                DXold(i) = dx1
                ifl = 0
                For jc = 1 To 2
                    If jc = 1 Then
                        Xvar(i) = x0 - dx1
                    Else
                        Xvar(i) = x0 + dx1
                    End If
                    CalFunc(sf, Xvar(1), Xvar(2), xc, yc)
                    ' A trial replaces the best only when strictly lower, so ties keep the current
                    ' point. The plus side wins over a successful minus side only when it is lower
                    ' still.
                    If sf < sfm Then
                        ifl = 1
                        sfm = sf
                        xbest = Xvar(i)
                    End If
                Next
                Xvar(i) = xbest
                '      拡大、縮少率の調整
                If ifl > 0 Then
                    ' Success multiplies the ratio by CInc. Failure multiplies it by CRed unless
                    ' the step would fall below EpsX; the ratio then stays as it was, which lets
                    ' kc reach 0.
                    Dratio(i) = CInc * Dratio(i)
                Else
                    dold = Dratio(i)
                    Dratio(i) = CRed * dold
                    If Math.Abs(Xvar(i) * Dratio(i)) < EpsX(i) Then
                        Dratio(i) = dold
                    End If
                End If
            Next
        Loop While k < kmax And kc = 1
        ' Results return through s and t. k holds the passes used, at most kmax.
        s = Xvar(1)
        t = Xvar(2)
    End Sub
#End Region

#Region "同一値の並び替え"
    '      同一座標値の節点を他方の座標値で並び替え
    'input   kind  1:x座標順、2:y座標順
    '       work  並び替え済の座標値
    '       xbuf,ybuf  節点座標
    'output  nsort  並び替え後の節点番号
    Private Sub MiniSort2(ByVal kind As Integer, ByRef nsort() As Integer, ByVal work() As Single, _
    ByVal xbuf() As Single, ByVal ybuf() As Single)
        Dim i, j, k, m, n, i1, i2, nw As Integer
        Dim w0 As Single
        Dim ks(10) As Integer
        Dim ws(10) As Single
        i = 1
        Do
            ' work is already sorted, so equal values form one run starting at i, and i2 is its
            ' last position.
            If work(i) = work(i + 1) Then
                w0 = work(i)
                i1 = i
                For j = i + 1 To Npoint
                    If w0 <> work(j) Then Exit For
                    i2 = j
                Next
                nw = i2 - i1 + 1
                ' ks(1..nw) starts as positions in the run and ws as the other coordinate. After
                ' the sort, ks(j) is the position of the j-th smallest and is turned back into
                ' node numbers; with kind 1, nodes 5 and 2 with y values 3 and 1 become 2, 5.
                ReDim ks(nw), ws(nw)
                k = 0
                For j = i1 To i2
                    k = k + 1
                    ks(k) = k
                    n = nsort(j)
                    If kind = 1 Then
                        ws(k) = ybuf(n)
                    Else
                        ws(k) = xbuf(n)
                    End If
                Next
                ShellSortStd(nw, ks, ws)
                For j = 1 To nw
                    k = i1 + ks(j) - 1
                    ks(j) = nsort(k)
                Next
                For j = 1 To nw
                    m = i1 + j - 1
                    nsort(m) = ks(j)
                Next
                i = i2 + 1
            Else
                i = i + 1
            End If
        Loop While i < Npoint
    End Sub
#End Region

#Region "節点番号の粗密番号化"
    '      バンド幅が小さくなる節点番号の並び替え
    'input   mbx  元の節点番号でのバンド幅
    '       xbuf,ybuf  節点座標
    'output  mb  バンド幅
    Private Sub PnumImproveNew(ByRef mb As Integer, ByVal mbx As Integer, _
    ByVal xbuf() As Single, ByVal ybuf() As Single)
        Dim i, ip, k, kind, kbest, mbmin As Integer
        Dim xmax, ymax, rate As Single
        Dim kc(Npoint) As Integer
        For k = 1 To Nelem
            KdrawElem(k) = 1
        Next
        rate = 1.2
        i = 0
        AxisCheck(i, 1, Nelem, rate, XaxisMin, xmax, YaxisMin, ymax, X, Y)
        '      x、y座標順それぞれのバンド幅
        For kind = 1 To 2
            ShellSort2(kind, kc, xbuf, ybuf)
            BandWidth2(mb, kc)
            If kind = 1 Then
                kbest = 1
                mbmin = mb
            ElseIf mb < mbmin Then
                kbest = kind
                mbmin = mb
            End If
        Next
        ' The new numbering is adopted only when it beats the input numbering's bandwidth mbx. kc
        ' holds the last order tried, so the best one is rebuilt first; otherwise Kcomp stays as
        ' the caller set it.
        If mbmin < mbx Then
            ShellSort2(kbest, kc, xbuf, ybuf)
            BandWidth2(mb, kc)
            For i = 1 To Npoint
                Kcomp(i) = kc(i)
            Next
        Else
            mb = mbx
        End If
        ' KRcomp is the inverse map, from new number to input node, which InitialSet2 reads.
        For i = 1 To Npoint
            ip = Kcomp(i)
            KRcomp(ip) = i
        Next
    End Sub
#End Region

#Region "残り時間表示"
    '      残り計算時間の表示
    'input   crate  計算進捗率
    '       rmesh  残り率
    '       b1  経過秒数
    'output  none
    Private Sub ReqTime(ByVal crate As Single, ByVal rmesh As Single, ByVal b1 As Single)
        Dim g As System.Drawing.Graphics = PictureBox1.CreateGraphics()
        Dim txt As String
        Dim tim As String = ""
        ' A negative elapsed time is taken as crossing midnight, and 86400 seconds are added.
        If b1 < 0 Then
            b1 = b1 + 86400
        End If
        ' Remaining time scales elapsed time by the remaining fraction over the done fraction: 30
        ' s elapsed at 0.25 done gives 30·0.75/0.25 = 90 s.
        Dim rsec As Single = b1 * rmesh / crate
        TimConv(tim, rsec)
        txt = "残り " & tim
        g.Clear(System.Drawing.Color.White)
        Dim f As New System.Drawing.Font("ＭＳ ゴシック", 9)
        g.DrawString(txt, f, System.Drawing.Brushes.Black, 1, 1)
        g.Dispose() : f.Dispose()
    End Sub
#End Region

#Region "ファイル結果出力"
    '      ファイルへの結果出力
    '      ・ファイル宣言、表題等出力
    'input   none
    'output  none
    Private Sub ResFile1U()
        ' Opens the results file Fy. Every later result routine writes through SwK, and
        ' FEM2NLCal3_Load closes it.
        SwK = New System.IO.StreamWriter(Fy)
        SwK.WriteLine("＜＜２Ｄ非線形弾性解析の計算結果＞＞")
        Dim txt As String = "［FEM2Dデータファイル］,"

        txt = txt & Fstruct
        SwK.WriteLine(txt)
        SwK.WriteLine(Title)

        txt = "［材料データファイル］,"
        txt = txt & Fmat
        SwK.WriteLine(txt)
        SwK.WriteLine(TitleM)

        If KindHSt > 0 Then
            txt = "［熱応力条件データファイル］,"
            txt = txt & Fhst
            SwK.WriteLine(txt)
            SwK.WriteLine(TitleH)
        End If

        SwK.WriteLine("-----------------------------------------------")
    End Sub
#End Region

#Region "ファイル結果出力"
    '      ファイルへの結果出力
    'input   mb  バンド幅
    'output  none
    Private Sub ResFile2(ByVal mb As Integer)
        Dim txt As String
        SwK.WriteLine("＊＊＊ 計算結果 ＊＊＊")
        txt = "バンド幅," & Str(mb)
        SwK.WriteLine(txt)
        txt = "保存配列のインデックス数," & Str(NumEff)
        SwK.WriteLine(txt)
        SwK.WriteLine("----------------------------------------------")
    End Sub
#End Region


#Region "ファイル結果出力"
    '      ファイルへの結果出力
    '       ・収束計算回数及び誤差、変位等の最大値
    'input   iconv  収束有無
    '       nk  計算回数
    '       eps  誤差率
    'output  none
    Private Sub ResFile3(ByVal iconv As Integer, ByVal nk As Integer, _
    ByVal eps As Single)
        Dim k, ip, N As Integer
        Dim txt, APhrase As String
        Dim DofNode(3) As Single
        txt = "" : APhrase = "最大の相当歪み"
        If KindDPL > 0 Then
            SwK.WriteLine("大変形計算を適用")
        End If
        ' iconv 0 would label the count as non-converged, but FEM2NLCal3_Load calls this only
        ' after convergence, with IERS 1.
        If iconv = 0 Then
            txt = "非収束計算回数," & Str(nk)
        Else
            txt = "収束計算回数," & Str(nk)
        End If
        SwK.WriteLine(txt)
        txt = "誤差率," & Str(eps)
        SwK.WriteLine(txt)
        txt = APhrase & "," & Str(EpsMax)
        SwK.WriteLine(txt)
        SwK.WriteLine("----------------------------------------------")
        CalcRes = APhrase & Str(EpsMax) & vbCrLf
        '      節点の変位等結果の出力

        Select Case Ntype
            Case Is < 3
                txt = "＜節点番号、δX、δY＞"
            Case Is = 3
                txt = "＜節点番号、δZ、θX、θY＞"
            Case Is = 4
                txt = "＜節点番号、δR、δZ＞"
        End Select
        SwK.WriteLine("＊＊ 変位等の出力 ＊＊")
        SwK.WriteLine(txt)
        ' Nodes are listed in input numbering and read from Tf through Kcomp; Tf holds the solved
        ' displacements at this point.
        For k = 1 To Npoint
            ip = Ndim * (Kcomp(k) - 1)
            For N = 1 To Ndim
                DofNode(N) = Tf(ip + N)
                ' DispMax keeps the signed value of largest magnitude per component, and KDispMax
                ' its node. As fields, both start at 0.
                If Math.Abs(DofNode(N)) > Math.Abs(DispMax(N)) Then
                    DispMax(N) = DofNode(N)
                    KDispMax(N) = k
                End If
            Next
            txt = Str(k) & ",  " & Str(DofNode(1)) & _
            ",  " & Str(DofNode(2))
            If Ntype = 3 Then
                txt = txt & ",  " & Str(DofNode(3))
            End If
            SwK.WriteLine(txt)
        Next
    End Sub
#End Region

#Region "ファイル結果出力"
    '      ファイルへの結果出力
    '       最大値データ
    'input   none
    'output  none
    Private Sub ResFile4()
        Dim i, KM As Integer
        Dim APhrase() As String, str1, str2, str3 As String
        ReDim APhrase(9)

        '      応力度等の最大値データ及びそのときの座標出力
        str3 = "-------------------------------------------------------"
        str2 = "注）σmax、σminは正負込みの最大、最小。その他は絶対値の最大。"
        str1 = "変数項目、  最大値、        節点番号"
        SwK.WriteLine(str3)
        SwK.WriteLine("＜最大値データ＞")
        SwK.WriteLine(str2)
        SwK.WriteLine(str1)
        CalcRes = CalcRes & "＜最大値データ＞" & Cr & str2
        CalcRes = CalcRes & Cr & str1
        Dim KSminBack, KSmaxBack As Integer  '平板Sxmax用でそのため残す！
        '      KSminBack、KSmaxBackは平板裏面値調整用
        Dim SminBack, SmaxBack As Single  '　　　　〃　　（同上）
        '      DispMax()配列の内容出力
        Select Case Ntype
            Case Is = 3
                APhrase(1) = "δZ" : APhrase(2) = "θX"
                APhrase(3) = "θY" : KM = 3
            Case Is = 4
                APhrase(1) = "δR" : APhrase(2) = "δZ"
                KM = 2
            Case Else
                APhrase(1) = "δX" : APhrase(2) = "δY"
                KM = 2
        End Select
        For i = 1 To KM
            str2 = APhrase(i) & ",  "
            ' Pads to fixed columns: the value starts after 10 characters and the node number
            ' after 30.
            str2 = str2 & Space(10 - Len(str2)) & Str(DispMax(i)) & ",  "
            str2 = str2 & Space(30 - Len(str2)) & Str(KDispMax(i))
            SwK.WriteLine(str2)
            CalcRes = CalcRes & vbCrLf & str2
        Next
        Select Case Ntype
            Case Is = 1
                APhrase(1) = "σx" : APhrase(2) = "σy" : APhrase(3) = "τxy"
                APhrase(4) = "σmax" : APhrase(5) = "σmin" : APhrase(6) = "τmax"
                APhrase(7) = "σmises" : KM = 7
            Case Is = 2
                APhrase(1) = "σx" : APhrase(2) = "σy" : APhrase(3) = "σz"
                APhrase(4) = "τxy" : APhrase(5) = "σmax" : APhrase(6) = "σmin"
                APhrase(7) = "τmax" : APhrase(8) = "σmises" : KM = 8
            Case Is = 3
                APhrase(1) = "σx" : APhrase(2) = "σy" : APhrase(3) = "τxy"
                APhrase(4) = "τxz" : APhrase(5) = "τyz" : APhrase(6) = "σmax"
                APhrase(7) = "σmin" : APhrase(8) = "τmax"
                APhrase(9) = "σmises" : KM = 9
                '      板の表裏面の最大、最小応力度
                SminBack = -StMax(6)
                ' Plate back-face stresses are the front-face values with sign reversed, so the
                ' back maximum is -σmin and the back minimum is -σmax; the larger side is
                ' reported. With σmax 50 and σmin -80, the reported σmax becomes 80 at the σmin
                ' node.
                KSminBack = KStMax(6)
                SmaxBack = -StMax(7)
                KSmaxBack = KStMax(7)
                If SmaxBack > StMax(6) Then
                    StMax(6) = SmaxBack
                    KStMax(6) = KSmaxBack
                End If
                If SminBack < StMax(7) Then
                    StMax(7) = SminBack
                    KStMax(7) = KSminBack
                End If
            Case Is = 4
                APhrase(1) = "σr" : APhrase(2) = "σz" : APhrase(3) = "σθ"
                APhrase(4) = "τrz" : APhrase(5) = "σmax" : APhrase(6) = "σmin"
                APhrase(7) = "τmax"
                APhrase(8) = "σmises" : KM = 8
        End Select
        For i = 1 To KM
            str2 = APhrase(i) & ",  "
            str2 = str2 & Space(10 - Len(str2)) & Str(StMax(i)) & ",  "
            str2 = str2 & Space(30 - Len(str2)) & Str(KStMax(i))
            SwK.WriteLine(str2)
            CalcRes = CalcRes & vbCrLf & str2
        Next
    End Sub
#End Region

#Region "外部拘束要素に対する節点変位"
    '      外部拘束要素に対する節点変位の設定
    '   Kが行番号に対応
    'input   K  行位置
    '       mb  バンド幅
    '       ub  設定変位値
    'output  none
    Private Sub RestCond(ByVal k As Integer, ByVal mb As Integer, _
    ByVal ub As Double)
        Dim ib, i, ip, m, Ks As Integer
        ' Imposes value ub on equation k. Known terms K(i,k)·ub move to the right side, row and
        ' column k of the stored upper triangle are cleared, and the diagonal becomes 1 with Tf(k)
        ' = ub, so the solve returns exactly ub there. Any load already at Tf(k) is replaced.
        If k > 1 Then
            '   バックプロパゲーション時の処理
            Ks = k - mb + 1
            If Ks < 1 Then Ks = 1
            ' Column k: entries (m,k) for rows m from k-mb+1 to k-1 that lie within the column's
            ' height.
            For m = Ks To k - 1
                ib = k - m
                ip = Idiag(k) - ib
                If ip > Idiag(k - 1) Then 'バンド内
                    If ub <> 0 Then  '強制変位が0でない場合
                        Tf(m) = Tf(m) - Tk(ip) * ub
                    End If
                    Tk(ip) = 0 '該当剛性値の０定義
                End If
            Next
        End If
        '      フォワードリダクションの実行
        If k < Nall Then
            ' Row k: entry (k, k+m-1) lies in the later columns. With k 5 and mb 3, columns 6 and
            ' 7 are visited, where row k lies within each column's height.
            ib = mb
            If k + mb - 1 > Nall Then ib = Nall - k + 1
            For m = 2 To ib
                ip = Idiag(k + m - 1) - m + 1
                If ip > Idiag(k + m - 2) Then 'バンド内
                    If ub <> 0 Then '強制変位が0でない場合
                        i = k + m - 1
                        Tf(i) = Tf(i) - Tk(ip) * ub '右辺に移項
                    End If
                    Tk(ip) = 0
                End If
            Next
        End If
        '       prepare for finding the L component in the diagonalised matrix.
        Tk(Idiag(k)) = 1
        '      定義した変位量の右辺への代入
        Tf(k) = ub
    End Sub
#End Region

#Region "外部拘束節点の取扱"
    '      外部拘束を考慮した全体剛性マトリックスの符号変更と
    '      外部拘束位置への強制変位課す処理
    'input   mb  バンド幅
    'output  none
    Private Sub RestRTreat(ByVal mb As Integer)
        Dim i, K As Integer
        Dim dEPS, rmax As Single
        Dim ub As Single
        ' Nodes within 1e-6 times the largest |X| of the axis get their radial component set to 0;
        ' rmax 100 gives a tolerance of 0.0001.
        RMaxCalc(rmax)
        dEPS = 0.000001 * rmax
        ub = 0
        For i = 1 To Npoint
            If Math.Abs(X(i)) < dEPS Then
                K = Ndim * (Kcomp(i) - 1) + 1
                RestCond(K, mb, ub)
            End If
        Next
    End Sub
#End Region

#Region "Ｒ＝０での最大極座標要素節点を見つけその節点座標Ｘを求める"
    'input   none
    'output  rmax  中心軸距離最大値
    Private Sub RMaxCalc(ByRef rmax As Single)
        Dim ie, i, j As Integer
        Dim r As Single

        ' Largest |X| over all element nodes, or 0 with no elements.
        rmax = 0
        For ie = 1 To Nelem
            For i = 1 To 8
                j = NNelem(ie, i)
                r = Math.Abs(X(j))
                '       rmaxの最大値捜し
                If r > rmax Then
                    rmax = r
                End If
            Next
        Next
    End Sub
#End Region

#Region "形状関数値計算"
    '      形状関数値（低減積分）及び誘導関数の計算
    'input   s,t  内部自然座標の値
    'output  none
    Private Sub ShapeFunc(ByVal s As Double, ByVal t As Double)
        ' Eight-node quadratic element. Odd nodes are corners and even nodes midsides: 1 (-1,-1),
        ' 2 (0,-1), 3 (1,-1), 4 (1,0), 5 (1,1), 6 (0,1), 7 (-1,1), 8 (-1,0). Each Shape(i) is 1 at
        ' its own node and 0 at the others; Shape(1) at (-1,-1) gives (-1+1+1+1+1+1)/4 = 1.
        Dim s2, t2, st, st2, smt, spt As Double
        s2 = 2 * s : t2 = 2 * t
        st = s * t : st2 = 2 * st
        smt = s * t * t : spt = s * s * t

        '      Shape  要素節点位置でのＮiの値
        Shape(1) = (-1 + st + s * s + t * t - spt - smt) / 4
        Shape(2) = (1 - t - s * s + spt) / 2
        Shape(3) = (-1 - st + s * s + t * t - spt + smt) / 4
        Shape(4) = (1 + s - t * t - smt) / 2
        Shape(5) = (-1 + st + s * s + t * t + spt + smt) / 4
        Shape(6) = (1 + t - s * s - spt) / 2
        Shape(7) = (-1 - st + s * s + t * t + spt - smt) / 4
        Shape(8) = (1 - s - t * t + smt) / 2

        '  d(Shape)/ds、d(Shape)/dt (Shape function derivatives)
        Ds(1) = (t + s2 - st2 - t * t) / 4 : Dt(1) = (s + t2 - s * s - st2) / 4
        ' These derivatives must stay consistent with the Shape formulas above, since JacobElem
        ' builds the Jacobian and Dx, Dy from them.
        Ds(2) = -s + st : Dt(2) = (-1 + s * s) / 2
        Ds(3) = (-t + s2 - st2 + t * t) / 4 : Dt(3) = (-s + t2 - s * s + st2) / 4
        Ds(4) = (1 - t * t) / 2 : Dt(4) = -t - st
        Ds(5) = (t + s2 + st2 + t * t) / 4 : Dt(5) = (s + t2 + s * s + st2) / 4
        Ds(6) = -s - st : Dt(6) = (1 - s * s) / 2
        Ds(7) = (-t + s2 + st2 - t * t) / 4 : Dt(7) = (-s + t2 + s * s - st2) / 4
        Ds(8) = (-1 + t * t) / 2 : Dt(8) = -t + st
    End Sub


#End Region

#Region "形状関数値計算"
    '      形状関数値（低減積分）の計算
    'input   s,t  内部自然座標の値
    'output  none
    Private Sub ShapeFuncS(ByVal s As Single, ByVal t As Single)
        ' Single-precision copy of ShapeFunc's value part, used by the coordinate search and load
        ' location. Ds and Dt are left unchanged.
        Dim st, smt, spt As Single
        st = s * t
        smt = s * t * t : spt = s * s * t

        '      Shape  要素節点位置でのＮiの値
        Shape(1) = (-1 + st + s * s + t * t - spt - smt) / 4
        Shape(2) = (1 - t - s * s + spt) / 2
        Shape(3) = (-1 - st + s * s + t * t - spt + smt) / 4
        Shape(4) = (1 + s - t * t - smt) / 2
        Shape(5) = (-1 + st + s * s + t * t + spt + smt) / 4
        Shape(6) = (1 + t - s * s - spt) / 2
        Shape(7) = (-1 - st + s * s + t * t + spt - smt) / 4
        Shape(8) = (1 - s - t * t + smt) / 2
    End Sub
#End Region

#Region "座標順の並び替え"
    '      座標値順の節点番号の設定
    'input   kind  1:x座標順、2:y座標順
    '       xbuf,ybuf  節点座標
    'output  kcbuf  新しい節点番号
    Private Sub ShellSort2(ByVal kind As Integer, ByRef kcbuf() As Integer, _
    ByVal xbuf() As Single, ByVal ybuf() As Single)
        Dim i As Integer
        ' ns becomes the nodes in coordinate order, ties broken by the other coordinate, and
        ' kcbuf(node) its rank. x values 3, 1, 2 give order 2, 3, 1, so nodes 1, 2, 3 get new
        ' numbers 3, 1, 2.
        Dim ns(Npoint) As Integer
        Dim ws(Npoint) As Single
        Select Case kind
            Case 1
                For i = 1 To Npoint
                    ns(i) = i
                    ws(i) = xbuf(i)
                Next
            Case 2
                For i = 1 To Npoint
                    ns(i) = i
                    ws(i) = ybuf(i)
                Next
        End Select
        ShellSortStd(Npoint, ns, ws)
        MiniSort2(kind, ns, ws, xbuf, ybuf)
        For i = 1 To Npoint
            kcbuf(ns(i)) = i
        Next
    End Sub

    '      シェルソート（昇順）
    'input   nx  データ数
    'output  nsort  並び替え後の番号
    '       work  並び替え後の値
    Private Sub ShellSortStd(ByVal nx As Integer, ByRef nsort() As Integer, ByRef work() As Single)
        Dim i, j, k As Integer
        ' The gap halves each round (10 gives 5, 2, 1), and each round is an insertion sort over
        ' elements gap apart, with nsort moving alongside work. Equal values are shifted too, so
        ' order among equals is not kept. nx 1 does nothing.
        Dim gap As Integer = nx
        Dim w0 As Single
        Do While gap > 1
            gap = gap \ 2
            For k = gap + 1 To nx
                w0 = work(k)
                j = nsort(k)
                i = k - gap
                Do While work(i) >= w0
                    work(i + gap) = work(i)
                    nsort(i + gap) = nsort(i)
                    i = i - gap
                    ' Stops at the front of the array instead of reading index 0 or below.
                    If i <= 0 Then Exit Do
                Loop
                work(i + gap) = w0
                nsort(i + gap) = j
            Next
        Loop
    End Sub
#End Region

#Region "辺のJacobian"
    '      面荷重の作用する辺のガウスポイントでの形状関数と方向成分
    'input   ig  ガウスポイント番号
    'output  b1,b2  辺の方向成分
    '       b3  荷重係数
    Private Sub SideJacob(ByVal ig As Integer, ByRef b1 As Double, ByRef b2 As Double, _
    ByRef b3 As Double)
        Dim i As Integer
        Dim g As Double = PosGaus(ig)
        Dim g2 As Double = g * 2
        Dim gg As Double = g * g
        ' Quadratic weights for the side's three nodes at g, equal to 1 at g = -1, 0 and 1 in
        ' turn. Ds holds their derivatives, and b1, b2 the tangent dx/dg, dy/dg.
        Shape(1) = (-g + gg) / 2
        Shape(2) = 1 - gg
        Shape(3) = (g + gg) / 2
        Ds(1) = (-1 + g2) / 2
        Ds(2) = -g2
        Ds(3) = (1 + g2) / 2
        Dim xs As Double = 0
        b1 = 0
        b2 = 0
        For i = 1 To 3
            xs = xs + XE(i) * Shape(i)
            b1 = b1 + Ds(i) * XE(i)
            b2 = b2 + Ds(i) * YE(i)
        Next
        ' Plane cases use the Gauss weight alone; otherwise it is multiplied by 2π times the
        ' interpolated radius xs.
        If Ntype < 3 Then
            b3 = WeightG(ig)
        Else
            b3 = 6.283185F * xs * WeightG(ig)
        End If
    End Sub
#End Region

#Region "ＲＰＲスプリングの取扱"
    '      ＲＰＲスプリングの設定処理
    '   対角位置に値を入れるのみ
    'input   none
    'output  none
    Private Sub SpringSet()
        Dim i, j, K, m, n, N1, N2, Ip, Jx, Kp(2) As Integer
        Dim s As Single
        Dim XL1(2), XL2(2), Cosk(2), Cm(2), Fm(2) As Single

        For i = 1 To Nspring
            '      Ｌnstk=0なら要素節点として作用力設定
            If KPspring(i, 2) = 0 Then
                ' A spring with no second node acts on one node only. Cspring(i,j) is subtracted
                ' from each component's diagonal and Fspring(i,j) added to its load.
                m = Kcomp(KPspring(i, 1))
                Jx = Ndim * (m - 1)
                '      x,y方向のＲＰＲバネは対角項に値を入れるのみ
                For j = 1 To Ndim
                    Jx = Jx + 1
                    Ip = Idiag(Jx)
                    Tk(Ip) = Tk(Ip) - Cspring(i, j)
                    Tf(Jx) = Tf(Jx) + Fspring(i, j)
                Next
            Else  '要素節点要素の場合の処理
                ' Two-node springs are handled only outside the plate case. The spring acts along
                ' the line N1→N2, with unit vector Cosk.
                If Ntype <> 3 Then
                    N1 = KPspring(i, 1) : N2 = KPspring(i, 2)
                    XL1(1) = X(N1) : XL1(2) = Y(N1)
                    XL2(1) = X(N2) : XL2(2) = Y(N2)
                    CosCalc2(XL1, XL2, Cosk)
                    For j = 1 To 2
                        ' Cm = C·c and Fm = F·c, so C·cj·ck forms the 2 by 2 blocks and ±F·cj the
                        ' end forces: + at N1, - at N2.
                        Cm(j) = Cspring(i, 1) * Cosk(j)
                        Fm(j) = Fspring(i, 1) * Cosk(j)
                    Next
                    For n = 1 To 2
                        Kp(1) = Ndim * (Kcomp(N1) - 1)
                        Kp(2) = Ndim * (Kcomp(N2) - 1)
                        If n = 1 Then
                            m = Kp(1) : s = 1
                        Else
                            m = Kp(2) : s = -1
                        End If
                        For j = 1 To 2
                            m = m + 1
                            Ip = Idiag(m)
                            Tk(Ip) = Tk(Ip) - Cm(j) * Cosk(j)
                            Tf(m) = Tf(m) + s * Fm(j)
                            If j = 1 Then
                                ' Entry (m, m+1), the xy coupling inside the node's own block,
                                ' sits just above the next diagonal.
                                Ip = Idiag(m + 1) - 1
                                Tk(Ip) = Tk(Ip) - Cm(1) * Cosk(2)
                            End If
                            ' The coupling block between the two nodes is stored only in the
                            ' columns of the later equations, so it is written once, from
                            ' whichever node has the lower equation numbers. Idiag(Jx)-Jx+m is
                            ' entry (m,Jx).
                            If n = 1 And Kp(1) < Kp(2) Then
                                For K = 1 To 2
                                    Jx = Kp(2) + K
                                    Ip = Idiag(Jx) - Jx + m
                                    Tk(Ip) = Tk(Ip) + Cm(j) * Cosk(K)
                                Next
                            ElseIf n = 2 And Kp(2) < Kp(1) Then
                                For K = 1 To 2
                                    Jx = Kp(1) + K
                                    Ip = Idiag(Jx) - Jx + m
                                    Tk(Ip) = Tk(Ip) + Cm(j) * Cosk(K)
                                Next
                            End If
                        Next
                    Next
                End If
            End If
        Next
    End Sub
#End Region

#Region "傾斜拘束での傾斜方向成分以外拘束解除処理"
    '      傾斜拘束での傾斜方向成分以外拘束解除処理
    '      （荷重ベクトル、剛性マトリックス共に符号はそのまま）
    'input   none
    'output  none
    Private Sub SlopeReset()
        Dim dum, SinA, CosA, BETA, BangleR As Double
        Dim i, j, m As Integer
        ' Tf holds displacements solved in each slope node's rotated frame. This rotates them back
        ' by the slope angle to global x and y.
        BETA = 0.017453294F
        '      外力ベクトル部
        For i = 1 To Nslope
            j = Nsrest(i)
            m = Ndim * (Kcomp(j) - 1) + 1
            BangleR = SAngle(i) * BETA
            CosA = Math.Cos(BangleR) : SinA = Math.Sin(BangleR)
            dum = Tf(m) * CosA - Tf(m + 1) * SinA
            Tf(m + 1) = Tf(m) * SinA + Tf(m + 1) * CosA
            Tf(m) = dum
        Next i
    End Sub
#End Region

#Region "傾斜拘束要素の置換"
    '      傾斜拘束要素の置換
    '   Kが行番号に対応
    'input   mh  バンド幅
    'output  none
    Private Sub SlopeSet(ByVal mh As Integer)
        Dim i, k, m, n, L, Ip, Ia, Jp As Integer
        Dim BangleR, BETA, CosA, SinA, Dum1, Dum2, DDum, Dum3, Dum4, Dum5, ReactI As Double
        BETA = 0.017453294F
        ' For each slope node, the rows and columns of its equations m and m+1 are rotated by the
        ' slope angle, the diagonal block becomes T·K·Tᵀ, and its load is rotated. The second
        ' rotated component is then held at 0 by RestCond.
        For i = 1 To Nslope
            n = Nsrest(i)
            m = Ndim * (Kcomp(n) - 1) + 1
            BangleR = SAngle(i) * BETA
            CosA = Math.Cos(BangleR) : SinA = Math.Sin(BangleR)
            k = m - mh + 2
            If k < 1 Then k = 1
            L = m + mh - 1
            If L > Nall Then L = Nall
            '      forward-reduction for rows and columns less than K
            For n = k To m - 1
                Jp = m - n
                ' Ip is entry (n,m) and Ia is entry (n,m+1) for earlier rows n. Rotation applies
                ' only when row n lies within column m's height.
                Ip = Idiag(m) - Jp
                Ia = Idiag(m + 1) - Jp - 1
                If Ip > Idiag(m - 1) Then
                    Dum1 = Tk(Ip) : Dum2 = Tk(Ia)
                    Tk(Ip) = CosA * Dum1 + SinA * Dum2
                    Tk(Ia) = CosA * Dum2 - SinA * Dum1
                End If
            Next
            '      forward-reduction for rows and columns greater than K
            For n = m + 2 To L
                Jp = n - m
                ' For later columns n, entries (m,n) and (m+1,n) are adjacent in column n, hence
                ' Ia = Ip+1.
                Ip = Idiag(n) - Jp
                If Ip > Idiag(n - 1) Then
                    Ia = Ip + 1
                    Dum1 = Tk(Ip) : Dum2 = Tk(Ia)
                    Tk(Ip) = CosA * Dum1 + SinA * Dum2
                    Tk(Ia) = CosA * Dum2 - SinA * Dum1
                End If
            Next

            '　　　　　    prepare for finnding the L component in the diagonalised matrix.
            Ip = Idiag(m) : Ia = Idiag(m + 1)
            Dum1 = Tk(Ip) : Dum2 = Tk(Ia - 1) : DDum = Tk(Ia)
            Dum3 = CosA * CosA : Dum4 = SinA * CosA : Dum5 = SinA * SinA
            ' Diagonal block with k11 = Dum1, k12 = Dum2 and k22 = DDum: k11' = c²k11 + 2cs·k12 +
            ' s²k22, and the other two terms follow the same rotation.
            Tk(Ip) = Dum1 * Dum3 + 2 * Dum2 * Dum4 + DDum * Dum5
            Tk(Ia - 1) = Dum2 * (Dum3 - Dum5) + (DDum - Dum1) * Dum4
            Tk(Ia) = Dum1 * Dum5 - 2 * Dum2 * Dum4 + DDum * Dum3
            '      外力ベクトル要素の作成
            Dum1 = Tf(m) : Dum2 = Tf(m + 1)
            Tf(m) = CosA * Dum1 + SinA * Dum2
            Tf(m + 1) = CosA * Dum2 - SinA * Dum1
        Next i
        ' ReactI 0 holds each slope node's second rotated component. This runs after all
        ' rotations, so the cleared terms are the rotated ones.
        ReactI = 0
        For i = 1 To Nslope
            n = Nsrest(i)
            k = Ndim * (Kcomp(n) - 1) + 2
            RestCond(k, mh, ReactI)
        Next
    End Sub
#End Region

#Region "ＳｏｌｖｅｒⅠの計算"
    '      ＳｏｌｖｅｒⅠ（剛性マトリックスコレスキー作成）の計算
    'input   none
    'output  none
    Private Sub Solver1()
        Dim i, j, K, KS, N, M, KL, MZ, L, MM, I1, L1, L2, Ncount As Integer
        Dim fwn As Single
        Dim aval As Double
        Dim txt1, txt2 As String
        '      文字表示
        Dim g As System.Drawing.Graphics = PictureBox2.CreateGraphics()
        Dim f As New System.Drawing.Font("ＭＳ ゴシック", 9)
        Dim br As System.Drawing.Brush = New System.Drawing.SolidBrush _
       (System.Drawing.Color.Black)
        '      計算時間定義
        Dim Tim1 As System.DateTime
        txt2 = "" : txt1 = "ｿﾙﾊﾞｰ1 計算中   "
        TimCal(1, txt2) : txt1 = txt1 & txt2
        g.Clear(System.Drawing.Color.White)
        g.DrawString(txt1, f, br, 1, 1)
        Application.DoEvents()
        '      剛性マトリックスコレスキー作成開始
        KS = 0
        Dim dv, DCF, fwn2, rcn As Single
        ' rcn is a tenth of Nall. Each time that many columns are factored, dv falls by 0.06 and
        ' the progress bar moves between Fw1 and Fw2.
        dv = 0.8 : rcn = Nall / 10 - 0.001 : fwn2 = rcn : Ncount = 0 : Tim1 = Now
        ' In-place LDLᵀ factoring, column by column. Each off-diagonal entry becomes L(k,j) =
        ' (K(k,j) - Σ L(m,k)·D(m)·L(m,j))/D(k), and each diagonal becomes D(j) = K(j,j) - Σ
        ' L(m,j)²·D(m), summing over rows stored in both columns. Column 1 needs no work.
        For j = 2 To Nall
            N = Idiag(j) - j
            ' i is column j's top row; entry (r,j) is at N+r. Idiag(j-1) 10 and Idiag(j) 13 give
            ' rows j-2 to j.
            i = Idiag(j - 1) - N + 1
            For K = i To j
                aval = 0
                M = Idiag(K) - K
                KL = Idiag(K - 1) - M + 1
                ' Sums start at MZ, the lower of the two columns' top rows, so only rows stored in
                ' both columns contribute.
                If KL <= i Then
                    MZ = i
                Else
                    MZ = KL
                End If
                L = N + K
                '      forward-reduction for row K
                If MZ <= K - 1 Then
                    For MM = MZ To K - 1
                        I1 = N + MM
                        L1 = Idiag(MM)
                        L2 = M + MM
                        aval = aval + Tk(I1) * Tk(L1) * Tk(L2)
                    Next
                End If
                '      current column index
                If K = j Then
                    L2 = Idiag(j)
                    Tk(L2) = Tk(L2) - aval
                Else
                    '      off-diagonal terms
                    L1 = Idiag(K)
                    Tk(L) = (Tk(L) - aval) / Tk(L1)
                End If
            Next
            ' The progress bar moves here only without large deformation.
            If KindDPL = 0 Then
                '     計算表示
                fwn2 = fwn2 - 1
                If fwn2 <= 0 Then
                    dv = dv - 0.06 : fwn = 1 - dv : DCF = dv * Fw1 + fwn * Fw2
                    ProgressBar1.Value = 100 * DCF / Fw2
                    '   Ncountは呼び出し単位カウンタ
                    Ncount = Ncount + 1
                    fwn2 = rcn
                End If
            End If
            ' DoEvents every 1000 columns keeps the form responsive during long factorizations.
            If KS < 999 Then
                KS = KS + 1
            Else
                Application.DoEvents()
                KS = 0
            End If
        Next
        '      計算表示
        g.Dispose() : f.Dispose() : br.Dispose()
    End Sub
#End Region

#Region "ＳｏｌｖｅｒⅡの計算"
    '      ＳｏｌｖｅｒⅡの計算
    'input   mh  バンド幅
    'output  none
    Private Sub Solver2(ByVal mh As Integer)
        Dim i, K, N, L, M As Integer
        Dim aval As Double
        Dim txt1, txt2 As String
        '      文字表示
        Dim g As System.Drawing.Graphics = PictureBox2.CreateGraphics()
        Dim f As New System.Drawing.Font("ＭＳ ゴシック", 9)
        Dim br As System.Drawing.Brush = New System.Drawing.SolidBrush _
            (System.Drawing.Color.Black)
        txt2 = "" : txt1 = "ｿﾙﾊﾞｰ2 計算中   "
        TimCal(1, txt2) : txt1 = txt1 & txt2
        g.Clear(System.Drawing.Color.White)
        g.DrawString(txt1, f, br, 1, 1)
        Application.DoEvents()
        '      forward solution
        For i = 2 To Nall
            ' Forward solve with the unit lower factor: Tf(i) -= Σ L(l,i)·Tf(l) over column i's
            ' stored rows.
            aval = 0
            N = Idiag(i) - i
            K = Idiag(i - 1) - N + 1
            If K < i Then
                For L = K To i - 1
                    M = N + L
                    aval = aval + Tk(M) * Tf(L)
                Next
            End If
            Tf(i) = Tf(i) - aval
        Next
        '      backward solution
        For N = 1 To Nall
            ' Divides by the diagonal factor D(N). A zero pivot ends the program after the
            ' message.
            L = Idiag(N)
            If Tk(L) = 0 Then
                txt1 = "ｿﾙﾊﾞｰ2でﾋﾟﾎﾞｯﾄが0になりました！"
                MsgBox(txt1, MsgBoxStyle.OkOnly, "計算エラー") : End
            End If
            Tf(N) = Tf(N) / Tk(L)
        Next
        ' Back substitution: Tf(i) -= Σ L(i,l)·Tf(l) over later columns l within mh that reach row
        ' i. Idiag(L-1)-Idiag(L)+L+1 is column L's top row. Tf then holds the solution.
        For i = Nall - 1 To 1 Step -1
            N = i + 1
            K = N + mh - 1
            If K > Nall Then K = Nall
            aval = 0
            For L = N To K
                If Idiag(L - 1) - Idiag(L) + L + 1 <= i Then
                    M = Idiag(L) - L + i
                    aval = aval + Tk(M) * Tf(L)
                End If
            Next
            Tf(i) = Tf(i) - aval
        Next
        g.Dispose() : f.Dispose() : br.Dispose()
    End Sub
#End Region

#Region "ストア処理"
    '      Ekを全体スタック剛性マトリックスTkへの格納
    'input   none
    'output  none
    Private Sub Store()
        Dim i, K, NR, NC, NP, itmp As Integer

        For NR = 1 To Nvar  '行位置
            For NC = NR To Nvar  '列位置
                ' Element entries are added at (min, max) of the two equation numbers, in the
                ' upper triangle, at Idiag(K)-K+i; Idiag(7) 20 and i 5 give Tk(18). InitialSet2
                ' sized each column so the entry exists.
                i = NPrefer(NR) : K = NPrefer(NC)
                If i > K Then
                    itmp = i
                    i = K
                    K = itmp
                End If
                '      対象位置（行）―１番目の要素の位置
                NP = Idiag(K) - K + i
                Tk(NP) = Tk(NP) + Ek(NR, NC)
            Next
        Next
    End Sub
#End Region

#Region "応力等のデータを要素中心座標値で出力"
    '      応力等のデータを要素中心座標値で出力
    'input  none
    'output  none
    Private Sub StressCalc()
        Dim txt As String = ""
        Dim i, i1, ie, j, k, n, L, NP, NST, MATN, KG, NHH As Integer
        Dim sx, sy, sz, sxy, sxz, syz As Double
        Dim th, rnu, ud, A0 As Double
        If Ntype = 2 Then
            k = Nstress + 1
        Else
            k = Nstress
        End If
        ' KG 9 is the number of Gauss points extrapolated to nodes, and NST 1 asks ElemMatrix for
        ' stresses.
        KG = 9 : NST = 1
        ' Averaging is done per material, so a node shared by two materials is printed under each,
        ' with values from only that material's elements.
        For MATN = 1 To Nmat
            NHH = 0
            If Nmat > 1 Then
                SwK.WriteLine("----------------------------------------------")
                txt = "材料番号," & Str(MATN)
                SwK.WriteLine(txt)
            End If
            For i = 1 To Npoint
                Nw(i) = 0
                For j = 1 To k
                    Tp(i, j) = 0
                Next
            Next
            i1 = 0
            For ie = 1 To Nelem
                If NumMat(ie) = MATN Then
                    '       ie要素節点に対する歪み成分の計算
                    NP = 0
                    For j = 1 To 8
                        i = NNelem(ie, j)
                        L = Ndim * (Kcomp(i) - 1)
                        For n = 1 To Ndim
                            NP = NP + 1
                            L = L + 1
                            ' Eu takes the solved displacements from Tf; CoeffMatrix multiplies
                            ' them by D·B to give Sgaus.
                            Eu(NP) = Tf(L)
                        Next
                    Next
                    '          ガウスポイントでの応力等の計算
                    ElemMatrix(ie, NST, NHH, th, rnu, ud)
                    For i = 1 To 8
                        For j = 1 To k
                            Spoint(i, j) = 0
                        Next
                        ' Tr(i,L) weights the 9 Gauss point values for element node i, and
                        ' Spoint(i,·) is the resulting nodal value.
                        For L = 1 To KG
                            A0 = Tr(i, L)
                            For j = 1 To k
                                Spoint(i, j) = Spoint(i, j) + A0 * Sgaus(L, j)
                            Next
                        Next
                    Next
                    NP = 0
                    For j = 1 To 8
                        ' Tp and Nw are indexed by the renumbered node, Kcomp.
                        i = Kcomp(NNelem(ie, j))
                        NP = NP + 1
                        Nw(i) = Nw(i) + 1
                        For L = 1 To k
                            Tp(i, L) = Tp(i, L) + Spoint(NP, L)
                        Next
                    Next
                End If
                If i1 < 99 Then
                    i1 = i1 + 1
                Else
                    Application.DoEvents()
                    i1 = 0
                End If
            Next
            '      ＩＦＬＧ（Ntype）別のタイトル及び出力

            Select Case Ntype
                Case Is = 1
                    txt = "＜節点番号、σx、σy、τxy、σmax、σmin、τmax、"
                    txt = txt & "σmises、θps＞"
                Case Is = 2
                    txt = "＜節点番号、σx、σy、σz、τxy、σmax、σmin、"
                    txt = txt & "τmax、σmises、θps＞"
                Case Is = 3
                    txt = "＜節点番号、σx、σy、τxy、τxz、τyz、σmax、σmax(裏)、"
                    txt = txt & "σmin、σmin(裏)、τmax、σmises、θps＞"
                Case Is = 4
                    txt = "＜節点番号、σr、σz、σθ、τrz、σmax、σmin、"
                    txt = txt & "τmax、σmises、θps＞"
            End Select
            SwK.WriteLine("-----------------------------------------------")
            SwK.WriteLine("＊＊ 節点応力の出力 ＊＊")
            SwK.WriteLine(txt)
            Application.DoEvents()
            i1 = 0
            For NP = 1 To Npoint
                ' ie is reused as the renumbered index of input node NP. Only nodes with at least
                ' one element of this material are printed.
                ie = Kcomp(NP)
                If Nw(ie) > 0 Then
                    j = Nw(ie)
                    ' For plane strain, Tp column 3 is τxy and column 4 σz.
                    sx = Tp(ie, 1) / j : sy = Tp(ie, 2) / j
                    If Ntype < 3 Then
                        sxy = Tp(ie, 3) / j
                    ElseIf Ntype = 3 Then
                        sxy = Tp(ie, 3) / j : sxz = Tp(ie, 4) / j
                        syz = Tp(ie, 5) / j
                    ElseIf Ntype = 4 Then
                        sz = Tp(ie, 3) / j : sxy = Tp(ie, 4) / j
                    End If
                    If Ntype = 2 Then sz = Tp(ie, 4) / j
                    StressOut2(NP, sz, sx, sy, sxy, sxz, syz)
                End If
                '      自動キャンセルの確認用
                If i1 < 999 Then
                    i1 = i1 + 1
                Else
                    Application.DoEvents()
                    i1 = 0
                End If
            Next
        Next
    End Sub
#End Region

#Region "直接評価の応力等出力サブルーチン"
    '      直接評価の応力等出力サブルーチン
    'input  sarata--直接評価応力等
    'output --直接評価応力等の内容表示
    Private Sub StressOut2(ByVal ip As Integer, ByVal sth As Double, _
    ByVal sx As Double, ByVal sy As Double, ByVal txy As Double, _
    ByVal txz As Double, ByVal tyz As Double)
        Dim dum, DU As Double
        Dim txt As String
        Dim NST, i As Integer
        Dim Sarata(10), AngP, Sma, Smi, TauMa, Sg As Single

        If Ntype = 2 Then
            NST = Nstress + 1
        Else
            NST = Nstress
        End If
        ' Sarata lists the components in output order, then σmax, σmin, τmax, the Mises stress and
        ' the angle at NST+1 to NST+5.
        Sarata(1) = sx : Sarata(2) = sy
        Select Case Ntype
            Case Is = 1
                Sarata(3) = txy
            Case Is = 2
                Sarata(3) = sth : Sarata(4) = txy
            Case Is = 3
                Sarata(3) = txy : Sarata(4) = txz : Sarata(5) = tyz
            Case Is = 4
                Sarata(3) = sth : Sarata(4) = txy
        End Select
        '      snm()の設定
        AngP = 45
        ' Principal angle in degrees: 28.6479 = 90/π turns atan(2τ/(σx-σy)), which is twice the
        ' angle, into the angle. Equal σx and σy keep 45.
        If sx <> sy Then AngP = 28.6479 * Math.Atan(2 * txy / (sx - sy))
        ' Puts the angle between -90 and 0 when τxy < 0, and between 0 and 90 otherwise.
        If txy < 0 Then
            If AngP > 0 Then AngP = AngP - 90
        Else
            If AngP < 0 Then AngP = AngP + 90
        End If
        dum = (sx + sy) / 2
        ' In-plane principal stresses are centre ± radius of Mohr's circle. σx 100, σy 0 and τ 0
        ' give 100, 0, τmax 50 and Mises 100.
        DU = Math.Sqrt(((sx - sy) ^ 2) / 4 + txy * txy)
        Sma = dum + DU
        Smi = dum - DU
        TauMa = DU
        ' Axisymmetric: the hoop stress is also a principal stress and can extend σmax or σmin.
        If Ntype = 4 Then
            Sg = sth
            If Sg > Sma Then
                Sma = Sg
            ElseIf Sg < Smi Then
                Smi = Sg
            End If
        End If
        ' Plate: transverse shear stresses can exceed the in-plane τmax.
        If Ntype = 3 Then
            For i = 1 To 2
                If i = 1 Then
                    Sg = Math.Abs(txz)
                Else
                    Sg = Math.Abs(tyz)
                End If
                If Sg > TauMa Then TauMa = Sg
            Next
        End If
        Sarata(NST + 1) = Sma
        Sarata(NST + 2) = Smi
        Sarata(NST + 3) = TauMa
        ' Mises stress uses the plane-stress form for Ntype 1 and the plate, and the
        ' three-normal-stress form with sth otherwise.
        Select Case Ntype
            Case Is = 1
                dum = (sx ^ 2 + sy ^ 2 - sx * sy + 3 * txy ^ 2)
            Case Is = 3
                dum = (sx ^ 2 + sy ^ 2 - sx * sy + _
                3 * (txy ^ 2 + txz ^ 2 + tyz ^ 2))
            Case Else
                dum = 0.5 * ((sx - sy) ^ 2 + (sx - sth) ^ 2 + (sy - sth) ^ 2) _
                + 3 * txy ^ 2
        End Select
        Sarata(NST + 4) = Math.Sqrt(dum)
        Sarata(NST + 5) = AngP
        txt = Str(ip)
        ' Plate output inserts back-face values after σmax and σmin: -σmin, then -σmax.
        If Ntype = 3 Then
            Sma = -Sarata(6) : Smi = -Sarata(7)
            For i = 1 To (NST + 5)
                txt = txt & ",  " & Str(Sarata(i))
                If i = 6 Then
                    txt = txt & ",  " & Str(Smi)
                ElseIf i = 7 Then
                    txt = txt & ",  " & Str(Sma)
                End If
            Next
        Else
            For i = 1 To (NST + 5)
                txt = txt & ",  " & Str(Sarata(i))
            Next
        End If
        SwK.WriteLine(txt)
        '      最大最小応力位置用データ作成
        If KStMax(1) = 0 Then
            ' σmax tracks the largest signed value, σmin the smallest, and the rest the largest
            ' absolute value; the angle is not tracked. The first node printed seeds every entry.
            For i = 1 To NST + 4
                StMax(i) = Sarata(i)
                KStMax(i) = ip
            Next
        Else
            For i = 1 To NST + 4
                If i = (NST + 1) Then
                    If Sarata(i) > StMax(i) Then
                        StMax(i) = Sarata(i)
                        KStMax(i) = ip
                    End If
                ElseIf i = (NST + 2) Then
                    If Sarata(i) < StMax(i) Then
                        StMax(i) = Sarata(i)
                        KStMax(i) = ip
                    End If
                Else
                    If Math.Abs(Sarata(i)) > Math.Abs(StMax(i)) Then
                        StMax(i) = Sarata(i)
                        KStMax(i) = ip
                    End If
                End If
            Next
        End If
    End Sub
#End Region

#Region "秒数から時、分、秒の表示関数"
    '      秒数から時、分、秒の表示関数
    'input  rsec--秒数
    'output tima-- 計算秒の表記
    Private Sub TimConv(ByRef tima As String, _
    ByVal rsec As Single)
        Dim Ha, Mi As Single
        Const p3600 As Integer = 3600, p60 As Integer = 60
        Dim rsec2 As Integer
        ' Splits seconds into hours, minutes and seconds, adding one second before rounding with
        ' CInt: 3725.2 gives 1, 2 and 6.2, which becomes 6. Str puts a leading space before
        ' nonnegative numbers.
        Ha = Int(rsec / p3600)
        rsec = rsec - Ha * p3600
        Mi = Int(rsec / p60)
        rsec = rsec + 1 - Mi * p60
        rsec2 = CInt(rsec)
        tima = Str(Ha) & "h" & Str(Mi) & "min" & Str(rsec2) & "s"
    End Sub
#End Region

#Region "計算所要時間を算定"
    '      date1が処理開始で、date2が終了の場合
    'input   date1  開始時間
    '       date2  経過時間
    'output  tl  計算所要時間
    Private Function TimeLap(ByVal date1 As System.DateTime, _
    ByVal date2 As System.DateTime) As Single
        Dim tl, t1, t2 As Single
        t1 = 0
        ' Adds one day whenever the dates differ, so spans crossing at most one midnight come out
        ' right: 23:59:50 to 00:00:10 gives 86410 - 86390 = 20.
        If date1.Date <> date2.Date Then t1 = 86400
        '      日にちが進むと、＋２４時間
        t2 = 3600 * date1.Hour + 60 * date1.Minute + date1.Second
        t2 = t2 + 0.001 * date1.Millisecond
        t1 = t1 + 3600 * date2.Hour + _
        60 * date2.Minute + date2.Second
        t1 = t1 + 0.001 * date2.Millisecond
        tl = t1 - t2
        Return tl
    End Function
#End Region


#Region "FEM2Dの構造解析終了までの計算"
    '可塑性計算時x,yでの変位等、要素歪み、応力計算を行う
    Private Sub FEM2NLCal3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '       ・初期設定委処理
        '       要素ループ
        '      ・計算結果ファイル表示
        Dim txt, msg As String
        Dim i, IERS, K, KS, KX, KL, KP, NP, NX, IP, IE, NST, NHH, Mb, Mb2, NsubInc As Integer
        Dim vSub, Seikath, RateLeft, kt As Single
        Dim th, rnu, ud, ub, NormALL, NormSUB, Norm As Double
        Dim Xax(), Yax() As Single
        Dim g As System.Drawing.Graphics = PictureBox2.CreateGraphics()
        Dim f As New System.Drawing.Font("ＭＳ ゴシック", 9)
        Dim br As System.Drawing.Brush = New System.Drawing.SolidBrush _
            (System.Drawing.Color.Black)
        Dim txt2 As String = ""
        ' Shows the form before the long calculation so labels and progress are visible; all the
        ' work then runs inside this Load handler.
        Me.Show()
        TimCal(0, txt2) '初期化処理
        Label1.Text = "計算実施中！"
        Label2.Text = "しばらくお待ちください。"
        Label3.Text = ""
        Me.Refresh()
        '       Progbar関連定義
        Fw1 = 0 : Fw2 = 100
        '       結果ファイル宣言
        ResFile1U()
        Dim Fwn2 As Single
        '      所要時間計算
        txt = "初期設定処理  "
        TimCal(1, txt2)
        txt = txt & txt2
        g.Clear(System.Drawing.Color.White)
        g.DrawString(txt, f, br, 1, 1)
        '      座標軸の最小値設定と徴小寸法から座標値整数化
        ReDim Xax(Npoint), Yax(Npoint)
        ' Xax and Yax are node coordinates prepared by AxisValueTreat for the renumbering sort.
        AxisValueTreat(Xax, Yax)
        ReDim Kcomp(Npoint), KRcomp(Npoint)
        '      全体剛性マトリックスのバンド幅バンド幅が小さくなる要素節点配置
        For i = 1 To Npoint
            ' Identity numbering first, so BandWidth2 measures the input numbering's bandwidth
            ' Mb2, which PnumImproveNew must beat.
            Kcomp(i) = i
        Next
        BandWidth2(Mb2, Kcomp)
        PnumImproveNew(Mb, Mb2, Xax, Yax)
        Application.DoEvents()
        '      初期定数設定
        InitialSet1()
        TrSet()
        '      初期剛性マトリックスコレスキー作成時の部材力等出力
        InitialSet2(Mb)
        ResFile2(Mb)
        '      拘束条件が傾斜の場合の処理
        KL = 0
        ' Slope restraints are used only outside the plate case.
        If Ntype <> 3 And Nslope > 0 Then
            KL = 1
        End If
        Fwn2 = 0
        ' Progress share per iteration is 0.2·kt after assembly and 0.8·kt after the solve. NKmax
        ' 4 gives kt 0.2, so steps of 0.04 and 0.16.
        kt = 0.8 / NKmax
        For KX = 1 To NKmax
            '      荷重設定
            LoadSet()
            ' Loads are rebuilt every iteration because Tf is cleared at the end of each.
            ' FALoadSet closes the form when a load point is outside the structure; the file and
            ' drawing objects are then released and the run stops.
            If Me.IsDisposed Then SwK.Close() : g.Dispose() : f.Dispose() : br.Dispose() : Exit Sub '計算中止
            ' After LoadSet, whose nodal forces replace what Tf holds at their degrees of freedom.
            If KindHSt > 0 Then
                InitStrain()
            End If
            '   節点力が内力に対して収束するまでの計算
            '      計算時間定義
            txt = "要素計算中   "
            Dim Tim2X As System.DateTime
            TimCal(1, txt2)
            txt = txt & txt2
            g.Clear(System.Drawing.Color.White)
            g.DrawString(txt, f, br, 1, 1)
            Application.DoEvents()
            '      全体剛性マトリックス作成
            KS = 0 : NST = 0 : NHH = 0
            ' NST 0 requests stiffness plus gravity and centrifugal loads, added to Tf after
            ' LoadSet. NHH 0 forces ElemMatrix to read material data for the first element.
            For IE = 1 To Nelem
                ElemMatrix(IE, NST, NHH, th, rnu, ud)
                ' Store uses the NPrefer and Ek that ElemMatrix just set for this element.
                Store() '合体処理
                If KS < 99 Then
                    KS = KS + 1
                Else
                    Application.DoEvents()
                    KS = 0
                End If
            Next
            ' Springs, slope rotations and prescribed values all come after assembly. RestCond
            ' runs after SlopeSet, so it clears already-rotated rows. Solver1 then factors Tk in
            ' place and Solver2 turns Tf into displacements, so both are rebuilt next iteration.
            If Nspring > 0 Then
                SpringSet()
            End If
            '      傾斜拘束があればその置き換え操作
            If KL > 0 Then
                SlopeSet(Mb)
            End If
            '      計算表示
            Fwn2 = Fwn2 + 0.2 * kt
            Seikath = (1 - Fwn2) * Fw1 + Fwn2 * Fw2
            ProgressBar1.Value = 100 * Seikath / Fw2
            '      移動を設定
            For K = 1 To Nbound
                ' Each restrained component with Jdirect > 0 gets the value Vdirect through
                ' RestCond.
                KP = Nrest(K)
                NP = Ndim * (Kcomp(KP) - 1)
                For NX = 1 To Ndim
                    If Jdirect(K, NX) > 0 Then
                        ub = Vdirect(K, NX)
                        IP = NP + NX
                        RestCond(IP, Mb, ub) '移動等の設定
                    End If
                Next
            Next
            ' Axisymmetric runs also set the radial displacement of nodes on the axis to 0.
            If Ntype = 4 Then
                RestRTreat(Mb)
            End If
            '      Aleksanderの方法による計算(Solver1)
            Solver1()
            '      後退代入（Solver2)
            Solver2(Mb)
            Application.DoEvents()
            '      傾斜拘束がある場合の傾斜方向成分以外の解除
            If KL > 0 Then
                ' Rotates the slope nodes' displacements back to global components before they are
                ' compared and stored in Tfx.
                SlopeReset()
            End If
            '      計算表示
            Fwn2 = Fwn2 + 0.8 * kt
            Seikath = (1 - Fwn2) * Fw1 + Fwn2 * Fw2
            ProgressBar1.Value = 100 * Seikath / Fw2
            Tim2X = Now
            vSub = TimeLap(Timst, Tim2X)
            RateLeft = 1 - Fwn2
            ReqTime(Fwn2, RateLeft, vSub)
            ' Convergence measure: the largest change of any component since the previous solve,
            ' divided by the largest previous component. Changes up to 0.002 against values up to
            ' 2 give 0.001, compared with EpsCalc from the second iteration on.
            If NKmax > 1 Then
                NormALL = 0 : NormSUB = 0
                For K = 1 To Nall
                    Norm = Math.Abs(Tf(K) - Tfx(K))
                    If Norm > NormALL Then NormALL = Norm
                    Norm = Math.Abs(Tfx(K))
                    If Norm > NormSUB Then NormSUB = Norm
                    ' Tfx keeps this solution for the next comparison, for GausCalc and for
                    ' large-deformation coordinates.
                    Tfx(K) = Tf(K)
                Next
                If KX > 1 Then
                    Norm = NormALL / NormSUB
                    If Norm < EpsCalc Then
                        IERS = 1 : NsubInc = KX : Exit For
                    End If
                End If
                ' Reaching NKmax without passing the test leaves IERS at 0, which takes the
                ' failure path below.
                If KX = NKmax Then NsubInc = KX : Exit For
                ' Tf and Tk are cleared so the next iteration assembles from zero. GausCalc then
                ' updates the moduli from this solution before that assembly; the Exit For paths
                ' skip it.
                For K = 1 To Nall : Tf(K) = 0 : Next
                For K = 1 To NumEff : Tk(K) = 0 : Next
            Else
                ' A single allowed iteration is a linear run and counts as converged.
                IERS = 1
                Exit For
            End If
            '       歪み分布状態の計算
            GausCalc()
        Next 'KX=1 to NKmax
        Me.BringToFront()
        ' On failure the file is only closed; nothing is written after the headers and bandwidth
        ' lines.
        If IERS = 0 Then
            SwK.Close()
            msg = "計算が収束しませんでした！"
            msg = msg & Cr & "繰返し計算回数" & Str(NsubInc)
            MsgBox(msg, MsgBoxStyle.OkOnly, "計算エラー")
        Else
            ' Norm is the last convergence ratio. Output order is fixed: displacements, nodal
            ' stresses, reactions, then extremes, since ResFile4 reads what ResFile3 and
            ' StressOut2 recorded.
            ResFile3(IERS, NsubInc, Norm)
            StressCalc()
            Application.DoEvents()
            '         反力Ｆの算定
            BForceCalc()
            Application.DoEvents()
            ResFile4()
            ProgressBar1.Value = 100
            TimCal(1, txt2)
            msg = "END   " & txt2
            SwK.WriteLine(msg)
            SwK.Close()
            Label1.Text = "計算終了！"
            Label2.Text = "計算結果をファイルへ出力しました。"
            Label3.Text = msg
            msg = "計算が終了しました。" & vbCrLf & "繰返し計算回数" _
            & Str(NsubInc)
            msg = msg & vbCrLf & CalcRes
            MsgBox(msg, MsgBoxStyle.OkOnly, "計算確認")
        End If
        g.Dispose() : f.Dispose() : br.Dispose()
        ' The form closes itself at the end of both outcomes.
        Me.Close()  '計算中止
    End Sub
#End Region

End Class
#End Region

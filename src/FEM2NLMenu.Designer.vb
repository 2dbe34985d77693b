<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FEM2NLMenu
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.menuMData = New System.Windows.Forms.MenuItem
        Me.MenuFile0 = New System.Windows.Forms.MenuItem
        Me.MenuFile1 = New System.Windows.Forms.MenuItem
        Me.MenuFile2 = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.UseFileA = New System.Windows.Forms.MenuItem
        Me.UseFileA1 = New System.Windows.Forms.MenuItem
        Me.UseFileA2 = New System.Windows.Forms.MenuItem
        Me.UseFileA3 = New System.Windows.Forms.MenuItem
        Me.UseFileA4 = New System.Windows.Forms.MenuItem
        Me.UseFileA5 = New System.Windows.Forms.MenuItem
        Me.UseFileA6 = New System.Windows.Forms.MenuItem
        Me.menuHData = New System.Windows.Forms.MenuItem
        Me.MenuHFile0 = New System.Windows.Forms.MenuItem
        Me.MenuHFile1 = New System.Windows.Forms.MenuItem
        Me.MenuHFile2 = New System.Windows.Forms.MenuItem
        Me.MenuHFile4 = New System.Windows.Forms.MenuItem
        Me.UseFileH = New System.Windows.Forms.MenuItem
        Me.UseFileH1 = New System.Windows.Forms.MenuItem
        Me.UseFileH2 = New System.Windows.Forms.MenuItem
        Me.UseFileH3 = New System.Windows.Forms.MenuItem
        Me.UseFileH4 = New System.Windows.Forms.MenuItem
        Me.UseFileH5 = New System.Windows.Forms.MenuItem
        Me.UseFileH6 = New System.Windows.Forms.MenuItem
        Me.menuCalc = New System.Windows.Forms.MenuItem
        Me.menuCal0 = New System.Windows.Forms.MenuItem
        Me.menuPost = New System.Windows.Forms.MenuItem
        Me.menuContour = New System.Windows.Forms.MenuItem
        Me.menuDisp = New System.Windows.Forms.MenuItem
        Me.MenuPostM = New System.Windows.Forms.MenuItem
        Me.MenuPostKD = New System.Windows.Forms.MenuItem
        Me.menuEnd = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuMData, Me.menuHData, Me.menuCalc, Me.menuPost, Me.menuEnd})
        '
        'menuMData
        '
        Me.menuMData.Index = 0
        Me.menuMData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile0, Me.MenuFile1, Me.MenuFile2, Me.MenuItem1, Me.UseFileA})
        Me.menuMData.Text = "材料データ    "
        '
        'MenuFile0
        '
        Me.MenuFile0.Index = 0
        Me.MenuFile0.Text = "ファイル読み込み"
        '
        'MenuFile1
        '
        Me.MenuFile1.Index = 1
        Me.MenuFile1.Text = "データ入力・修正"
        '
        'MenuFile2
        '
        Me.MenuFile2.Index = 2
        Me.MenuFile2.Text = "ファイルへ保存"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 3
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2})
        Me.MenuItem1.Text = "オプション"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "バックアップファイル作成"
        '
        'UseFileA
        '
        Me.UseFileA.Index = 4
        Me.UseFileA.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.UseFileA1, Me.UseFileA2, Me.UseFileA3, Me.UseFileA4, Me.UseFileA5, Me.UseFileA6})
        Me.UseFileA.Text = "最近使用したファイル"
        '
        'UseFileA1
        '
        Me.UseFileA1.Index = 0
        Me.UseFileA1.Text = "UseFileA1"
        '
        'UseFileA2
        '
        Me.UseFileA2.Index = 1
        Me.UseFileA2.Text = "UseFileA2"
        '
        'UseFileA3
        '
        Me.UseFileA3.Index = 2
        Me.UseFileA3.Text = "UseFileA3"
        '
        'UseFileA4
        '
        Me.UseFileA4.Index = 3
        Me.UseFileA4.Text = "UseFileA4"
        '
        'UseFileA5
        '
        Me.UseFileA5.Index = 4
        Me.UseFileA5.Text = "UseFileA5"
        '
        'UseFileA6
        '
        Me.UseFileA6.Index = 5
        Me.UseFileA6.Text = "UseFileA6"
        '
        'menuHData
        '
        Me.menuHData.Index = 1
        Me.menuHData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuHFile0, Me.MenuHFile1, Me.MenuHFile2, Me.MenuHFile4, Me.UseFileH})
        Me.menuHData.Text = "熱応力条件データ    "
        '
        'MenuHFile0
        '
        Me.MenuHFile0.Index = 0
        Me.MenuHFile0.Text = "データファイル読み込み"
        '
        'MenuHFile1
        '
        Me.MenuHFile1.Index = 1
        Me.MenuHFile1.Text = "データ入力・修正"
        '
        'MenuHFile2
        '
        Me.MenuHFile2.Index = 2
        Me.MenuHFile2.Text = "ファイルへ保存"
        '
        'MenuHFile4
        '
        Me.MenuHFile4.Index = 3
        Me.MenuHFile4.Text = "構造の作画"
        '
        'UseFileH
        '
        Me.UseFileH.Index = 4
        Me.UseFileH.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.UseFileH1, Me.UseFileH2, Me.UseFileH3, Me.UseFileH4, Me.UseFileH5, Me.UseFileH6})
        Me.UseFileH.Text = "最近使用したファイル"
        '
        'UseFileH1
        '
        Me.UseFileH1.Index = 0
        Me.UseFileH1.Text = "UseFileH1"
        '
        'UseFileH2
        '
        Me.UseFileH2.Index = 1
        Me.UseFileH2.Text = "UseFileH2"
        '
        'UseFileH3
        '
        Me.UseFileH3.Index = 2
        Me.UseFileH3.Text = "UseFileH3"
        '
        'UseFileH4
        '
        Me.UseFileH4.Index = 3
        Me.UseFileH4.Text = "UseFileH4"
        '
        'UseFileH5
        '
        Me.UseFileH5.Index = 4
        Me.UseFileH5.Text = "UseFileH5"
        '
        'UseFileH6
        '
        Me.UseFileH6.Index = 5
        Me.UseFileH6.Text = "UseFileH6"
        '
        'menuCalc
        '
        Me.menuCalc.Index = 2
        Me.menuCalc.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuCal0})
        Me.menuCalc.Text = "計算      "
        '
        'menuCal0
        '
        Me.menuCal0.Index = 0
        Me.menuCal0.Text = "解析計算の実行"
        '
        'menuPost
        '
        Me.menuPost.Index = 3
        Me.menuPost.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuContour, Me.menuDisp, Me.MenuPostM, Me.MenuPostKD})
        Me.menuPost.Text = "後処理      "
        '
        'menuContour
        '
        Me.menuContour.Index = 0
        Me.menuContour.Text = "等高線図の作画"
        '
        'menuDisp
        '
        Me.menuDisp.Index = 1
        Me.menuDisp.Text = "変位図の作画"
        '
        'MenuPostM
        '
        Me.MenuPostM.Index = 2
        Me.MenuPostM.Text = "解析結果の端数処理"
        '
        'MenuPostKD
        '
        Me.MenuPostKD.Index = 3
        Me.MenuPostKD.Text = "解析結果の主要値表示"
        '
        'menuEnd
        '
        Me.menuEnd.Index = 4
        Me.menuEnd.Text = "終了"
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(72, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(320, 157)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(120, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 32)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "２Ｄ非線形弾性解析"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(152, 237)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "説明書（PDFファイル）を参照"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(313, 268)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(187, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "フリーソフト（著作権開放）　　　エグザンプル工房"
        '
        'FEM2NLMenu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(525, 289)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Menu = Me.MainMenu1
        Me.Name = "FEM2NLMenu"
        Me.Text = "FEM2NLMenu"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents menuMData As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile0 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile2 As System.Windows.Forms.MenuItem
    Friend WithEvents menuCalc As System.Windows.Forms.MenuItem
    Friend WithEvents menuCal0 As System.Windows.Forms.MenuItem
    Friend WithEvents menuPost As System.Windows.Forms.MenuItem
    Friend WithEvents menuContour As System.Windows.Forms.MenuItem
    Friend WithEvents menuEnd As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents menuDisp As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA1 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA2 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA3 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA4 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA5 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileA6 As System.Windows.Forms.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPostM As System.Windows.Forms.MenuItem
    Friend WithEvents menuHData As System.Windows.Forms.MenuItem
    Friend WithEvents MenuHFile0 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuHFile1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuHFile2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuHFile4 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileH As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileH1 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileH2 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileH3 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileH4 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileH5 As System.Windows.Forms.MenuItem
    Friend WithEvents UseFileH6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPostKD As System.Windows.Forms.MenuItem
    Friend WithEvents Label4 As Label
End Class

''' <summary>
''' Main menu window. On load it shows a description, reads a backup option and two lists of
''' recently used files, and fills six menu items for each list. Most handlers set shared flags such
''' as InOut or KindPost and then create and show another form, and the flag is always assigned
''' before the form is created. The change counters KdataChange and KdataChangeH make the start-over
''' and quit actions ask for confirmation before edited data is dropped. Each recent-file menu is
''' rebuilt only when its popup opens and KnewUFileA or KnewUFileH is nonzero.
''' </summary>
Public Class FEM2NLMenu

    Private Sub UFileAOpen(ByVal i As Integer)
        ' The chosen recent entry becomes the current file name (Fmat), and InOut is set to 0,
        ' before FEM2NLDat6 is created, which is the same state MenuFile0_Click leaves.
        Fmat = UFileA(i)
        InOut = 0
        Dim Ff As New FEM2NLDat6 : Ff.Show()
    End Sub

    Private Sub UFileHOpen(ByVal i As Integer)
        ' The history-list counterpart of UFileAOpen: the entry goes into Fhst and InOut is 0
        ' before Hst2Dat6 is shown.
        Fhst = UFileH(i)
        InOut = 0
        Dim FH As New Hst2Dat6 : FH.Show()
    End Sub

    Private Sub UFileAtreat()
        ' Slots 1 to 6 of UFileA map one-to-one onto UseFileA1 to UseFileA6, and slot 0 is never
        ' read. An empty slot disables its item and blanks its caption. A filled slot gets its
        ' number as a prefix, so slot 3 holding "beam.dat" shows "3: beam.dat".
        If UFileA(1) <> "" Then
            UseFileA1.Enabled = True
            UseFileA1.Text = "1: " + UFileA(1)
        Else
            UseFileA1.Enabled = False
            UseFileA1.Text = ""
        End If
        If UFileA(2) <> "" Then
            UseFileA2.Enabled = True
            UseFileA2.Text = "2: " + UFileA(2)
        Else
            UseFileA2.Enabled = False
            UseFileA2.Text = ""
        End If
        If UFileA(3) <> "" Then
            UseFileA3.Enabled = True
            UseFileA3.Text = "3: " + UFileA(3)
        Else
            UseFileA3.Enabled = False
            UseFileA3.Text = ""
        End If
        If UFileA(4) <> "" Then
            UseFileA4.Enabled = True
            UseFileA4.Text = "4: " + UFileA(4)
        Else
            UseFileA4.Enabled = False
            UseFileA4.Text = ""
        End If
        If UFileA(5) <> "" Then
            UseFileA5.Enabled = True
            UseFileA5.Text = "5: " + UFileA(5)
        Else
            UseFileA5.Enabled = False
            UseFileA5.Text = ""
        End If
        If UFileA(6) <> "" Then
            UseFileA6.Enabled = True
            UseFileA6.Text = "6: " + UFileA(6)
        Else
            UseFileA6.Enabled = False
            UseFileA6.Text = ""
        End If
        ' Clearing the flag marks the menu as current, so UseFileA_Popup skips the rebuild until
        ' KnewUFileA is raised above 0 again.
        KnewUFileA = 0
    End Sub

    Private Sub UFileHtreat()
        ' Same slot-to-item rule as UFileAtreat, applied to UFileH and the UseFileH items.
        If UFileH(1) <> "" Then
            UseFileH1.Enabled = True
            UseFileH1.Text = "1: " + UFileH(1)
        Else
            UseFileH1.Enabled = False
            UseFileH1.Text = ""
        End If
        If UFileH(2) <> "" Then
            UseFileH2.Enabled = True
            UseFileH2.Text = "2: " + UFileH(2)
        Else
            UseFileH2.Enabled = False
            UseFileH2.Text = ""
        End If
        If UFileH(3) <> "" Then
            UseFileH3.Enabled = True
            UseFileH3.Text = "3: " + UFileH(3)
        Else
            UseFileH3.Enabled = False
            UseFileH3.Text = ""
        End If
        If UFileH(4) <> "" Then
            UseFileH4.Enabled = True
            UseFileH4.Text = "4: " + UFileH(4)
        Else
            UseFileH4.Enabled = False
            UseFileH4.Text = ""
        End If
        If UFileH(5) <> "" Then
            UseFileH5.Enabled = True
            UseFileH5.Text = "5: " + UFileH(5)
        Else
            UseFileH5.Enabled = False
            UseFileH5.Text = ""
        End If
        If UFileH(6) <> "" Then
            UseFileH6.Enabled = True
            UseFileH6.Text = "6: " + UFileH(6)
        Else
            UseFileH6.Enabled = False
            UseFileH6.Text = ""
        End If
        ' Reset so UseFileH_Popup rebuilds only after KnewUFileH is raised again.
        KnewUFileH = 0
    End Sub

    Private Sub FEM2NLMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim s1 As String, s2 As String, s3 As String, s4 As String, s5 As String, s6 As String

        ' The executable's folder is the starting directory for file dialogs until something else
        ' changes DirOpen.
        DirOpen = Application.StartupPath
        s1 = "２次元非線形弾性問題のＦＥＭ解析"
        s2 = "熱応力解析も可能"
        s3 = "ＦＥＭ２Ｄの構造データを使用"
        s4 = "温度データはTherm2Dの解析結果も利用可能"
        s5 = "変位および応力を算出"
        ' Each Cr + Cr pair puts a blank line between the five description lines in Label1.
        Cr = vbCrLf
        s6 = s1 + Cr + Cr + s2
        s6 = s6 + Cr + Cr + s3 + Cr + Cr + s4
        Label1.Text = s6 + Cr + Cr + s5
        ' Backup defaults to on before OptFileIn runs, so it stays on unless the option read sets
        ' it otherwise.
        KdataBackup = 1
        OptFileIn()
        ' Only a positive value sets the check mark. At 0 or below, the item keeps its designer
        ' setting rather than being cleared here.
        If KdataBackup > 0 Then MenuItem2.Checked = True
        ' Each list is read before its menu is filled, because UFileAtreat and UFileHtreat take
        ' their captions from UFileA and UFileH.
        UseFileAIn()
        UFileAtreat()
        UseFileHIn()
        UFileHtreat()
    End Sub

  ''' <summary>
  ''' DataStoreCheck fills i, which starts at 0; only No cancels the action, and any other value goes
  ''' on to open the form.
  ''' </summary>
  Private Sub menuCal0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuCal0.Click
    Dim i As Integer
    DataStoreCheck(i)
    If i = MsgBoxResult.No Then Exit Sub
    Dim f As New FEM2NLCalc : f.Show()       ' 計算
  End Sub

  Private Sub menuContour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuContour.Click
    Dim i As Integer
    DataStoreCheck(i)
    If i = MsgBoxResult.No Then Exit Sub
    ' KindPost is the only difference among the four post-processing handlers (1 to 4), and it is
    ' set after the save check passes and before FEM2NLPost is created.
    KindPost = 1
    Dim f As New FEM2NLPost : f.Show()       ' 後処理
  End Sub

  Private Sub menuDisp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuDisp.Click
    Dim i As Integer
    DataStoreCheck(i)
    If i = MsgBoxResult.No Then Exit Sub
    KindPost = 2
    Dim f As New FEM2NLPost : f.Show()       ' 後処理
  End Sub

  Private Sub MenuPostM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuPostM.Click
    Dim i As Integer
    DataStoreCheck(i)
    If i = MsgBoxResult.No Then Exit Sub
    KindPost = 3
    Dim f As New FEM2NLPost : f.Show()       ' 後処理
  End Sub

  Private Sub MenuPostKD_Click(sender As Object, e As EventArgs) Handles MenuPostKD.Click
        Dim i As Integer
        DataStoreCheck(i)
        If i = MsgBoxResult.No Then Exit Sub
        KindPost = 4
        Dim f As New FEM2NLPost : f.Show()       ' 後処理
    End Sub

    Private Sub menuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuEnd.Click
        Dim i As Integer
        ' The structural data is confirmed first and the history data second. A No on either stops
        ' the quit, so the program ends only after every changed set gets a Yes.
        If KdataChange > 0 Then
            ' Any answer but Yes leaves the program running, so unsaved data is never dropped
            ' without a Yes.
            i = MsgBox(Fmat + "ファイルが変更されていますが、保存なしでよいですか？", MsgBoxStyle.YesNo, "データ変更の警告")
            If i <> MsgBoxResult.Yes Then Exit Sub
        End If
        If KdataChangeH > 0 Then
            i = MsgBox(Fhst + "ファイルが変更されていますが、保存なしでよいですか？", MsgBoxStyle.YesNo, "データ変更の警告")
            If i <> MsgBoxResult.Yes Then Exit Sub
        End If
        End
    End Sub

    Private Sub MenuFile0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile0.Click
        Dim i As Integer
        ' After a Yes, the counter is reset to 0 so later actions do not warn again about the
        ' discarded edits.
        If KdataChange > 0 Then
            i = MsgBox(Fmat + "ファイルが変更されていますが、保存なしでよいですか？", MsgBoxStyle.YesNo, "データ変更の警告")
            If i <> MsgBoxResult.Yes Then Exit Sub
            KdataChange = 0
        End If
        ' InOut 0 here and 1 in MenuFile2_Click select two different modes of the same FEM2NLDat6
        ' form.
        InOut = 0
        Dim FF As New FEM2NLDat6
        FF.Show()
    End Sub

    Private Sub MenuFile1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile1.Click
        Dim FF1 As New FEM2NLDat1 : FF1.Show()
    End Sub

    Private Sub MenuFile2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFile2.Click
        ' This mode of FEM2NLDat6 is opened without consulting KdataChange.
        InOut = 1
        Dim FF As New FEM2NLDat6 : FF.Show()
    End Sub

    Private Sub UseFileA1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA1.Click
        UFileAOpen(1)
    End Sub

    Private Sub UseFileA2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA2.Click
        UFileAOpen(2)
    End Sub

    Private Sub UseFileA3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA3.Click
        UFileAOpen(3)
    End Sub

    Private Sub UseFileA4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA4.Click
        UFileAOpen(4)
    End Sub

    Private Sub UseFileA5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA5.Click
        UFileAOpen(5)
    End Sub

    Private Sub UseFileA6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA6.Click
        UFileAOpen(6)
    End Sub

    Private Sub UseFileA_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileA.Popup
        ' Rebuilding only when flagged keeps the six captions as they are while the list is
        ' unchanged.
        If KnewUFileA > 0 Then UFileAtreat()
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' The check mark and KdataBackup are flipped together so they always agree.
        If MenuItem2.Checked = True Then
            MenuItem2.Checked = False
            KdataBackup = 0
        Else
            MenuItem2.Checked = True
            KdataBackup = 1
        End If
        ' The new setting is written out immediately, so it survives a restart without any
        ' separate save step.
        OptFileOut()
    End Sub

    Private Sub MenuHFile0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHFile0.Click
        Dim i As Integer
        ' Same confirm-then-reset rule as MenuFile0_Click, applied to the history data and
        ' KdataChangeH.
        If KdataChangeH > 0 Then
            i = MsgBox(Fhst + "ファイルが変更されていますが、保存なしでよいですか？", MsgBoxStyle.YesNo, "データ変更の警告")
            If i <> MsgBoxResult.Yes Then Exit Sub
            KdataChangeH = 0
        End If
        InOut = 0
        Dim FH As New Hst2Dat6
        FH.Show()
    End Sub

    Private Sub MenuHFile1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHFile1.Click
        Dim FH1 As New HSt2Dat1 : FH1.Show()
    End Sub
    Private Sub MenuHFile2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHFile2.Click
        ' Opens Hst2Dat6 in mode 1 with no change check, mirroring MenuFile2_Click.
        InOut = 1
        Dim FH As New Hst2Dat6 : FH.Show()
    End Sub

    Private Sub MenuHFile4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHFile4.Click

        ' Fstruct must name an existing file that FEM2FileU reads without raising an exception. A
        ' missing file or a failed read shows a message and returns, so Elem2DPrep and HSt2Draw
        ' run only after a successful read.
        If System.IO.File.Exists(Fstruct) = True Then
            Try
                FEM2FileU(Fstruct)
            Catch ex As Exception
                MsgBox("FEM2D構造ファイルを読み込めません！", MsgBoxStyle.OkOnly, "ファイルエラー")
                Exit Sub
            End Try
        Else
            MsgBox("構造ファイルが見つかりません！", MsgBoxStyle.OkOnly, "データエラー")
            Exit Sub
        End If

        ' Element preparation runs after the structure is loaded and before the drawing form is
        ' created.
        Elem2DPrep()
        Dim FHD As New HSt2Draw : FHD.Show()
    End Sub

    Private Sub UseFileH1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileH1.Click
        UFileHOpen(1)
    End Sub

    Private Sub UseFileH2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileH2.Click
        UFileHOpen(2)
    End Sub

    Private Sub UseFileH3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileH3.Click
        UFileHOpen(3)
    End Sub

    Private Sub UseFileH4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileH4.Click
        UFileHOpen(4)
    End Sub

    Private Sub UseFileH5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileH5.Click
        UFileHOpen(5)
    End Sub

    Private Sub UseFileH6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileH6.Click
        UFileHOpen(6)
    End Sub

    Private Sub UseFileH_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFileH.Popup
        ' Same lazy rebuild rule as UseFileA_Popup, keyed on KnewUFileH.
        If KnewUFileH > 0 Then UFileHtreat()
    End Sub
End Class

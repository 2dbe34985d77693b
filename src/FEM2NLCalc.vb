''' <summary>
''' Dialog that collects the FEM2D, material, optional thermal-load and report file names, checks
''' them, then opens FEM2NLCal3.
''' </summary>
Public Class FEM2NLCalc
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the designer controls only; the text boxes are filled later by the Load handler from
    ''' the shared file-name fields.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure with a message box. Both
    ''' files must open and parse, and their material counts must match. Plate bending (Ntype 3) may
    ''' not be combined with thermal stress. When thermal stress is on, the thermal file must open,
    ''' parse and keep the same FEM2D name. Gravity must be set when KindRevF is on. FEM2NLCal3
    ''' opens only when DataCheck returns iw = 0, but the dialog closes after DataCheck either way.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim fy2 As String
        Dim iw As Integer
        ' The text box contents replace the shared names before any check, so typed paths win over
        ' earlier dialog choices.
        Fstruct = TextBox1.Text
        Fy = TextBox2.Text
        Fmat = TextBox6.Text
        '******** FEM2D file open check *********
        Try
            ' Opening and at once closing a reader only proves the path can be opened; the
            ' contents are parsed further down.
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(Fstruct)
            sr.Close()
        Catch
            KfileOK = 0
            MsgBox("FEM2Dファイルが開けません！", , "オープンエラー")
            Exit Sub
        End Try
        '******** Material data file open check *********
        Try
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(Fmat)
            sr.Close()
        Catch
            KfileOK = 0
            MsgBox("材料ファイルが開けません！", , "オープンエラー")
            Exit Sub
        End Try
        '******** FEM2D and material data file read and check *********
        Dim ierr As Integer = 0
        Dim iMat As Integer
        Dim Te As Integer
        Try
            ' Any exception from FEM2FileU becomes ierr = -1, so one message covers every read
            ' failure of the structure file.
            FEM2FileU(Fstruct)
        Catch ex As Exception
            ierr = -1
        End Try
        If (ierr < 0) Then
            KfileOK = 0
            MsgBox("FEM2Dファイルを読み込めません！", , "ファイルエラー")
            Exit Sub
        End If
        '****** 板の曲げは熱応力解析無し  ********
        If (Ntype = 3 And KindHSt > 0) Then
            MsgBox("板の曲げでは熱応力解析はできません！", , "ファイルエラー")
            Exit Sub
        End If
        '***********************************************
        iMat = Nmat
        ierr = 0
        Try
            DfileInput2U(Fmat)
        Catch ex As Exception
            ierr = -1
            FileClose(Te)
        End Try
        If (ierr < 0) Then
            KfileOK = 0
            MsgBox("材料データファイルを読み込めません！", , "ファイルエラー")
            Exit Sub
        End If
        ' For example, if the FEM2D file gave 3 materials and the material file 2, the run stops
        ' here; unlike the read errors, KfileOK is not reset.
        If (Nmat <> iMat) Then
            MsgBox("FEM2Dファイルと材料ファイルで材料データ数が違います！", , "入力エラー")
            Exit Sub
        End If
        '*************   Thermal load file open check *********
        If (KindHSt > 0) Then
            ' The thermal text box is read only when thermal stress is selected; otherwise Fhst
            ' keeps the name derived from the FEM2D file.
            Fhst = TextBox3.Text
            Try
                Dim sr As System.IO.StreamReader = New System.IO.StreamReader(Fhst)
                sr.Close()
            Catch
                KfileOK = 0
                MsgBox("熱応力条件ファイルが開けません！", , "オープンエラー")
                Exit Sub
            End Try
            '*************   Thermal file read and check *********
            fy2 = Fstruct
            ierr = 0
            Try
                HFileInputU(Fhst, 1)
            Catch
                ierr = -1
            End Try
            If (fy2 <> Fstruct) Then
                Fstruct = fy2
                MsgBox("熱応力条件ファイルのFEM2Dファイルが違います！", , "ファイルエラー")
                Exit Sub
            End If
            If (ierr < 0) Then
                KfileOK = 0
                MsgBox("熱応力条件ファイルが開けません！", , "オープンエラー")
                Exit Sub
            End If
        End If
        '***********************************************
        TmpFileOut()
        If (KindRevF > 0 And AccGrav <= 0.0) Then
            MsgBox("重力加速度が設定されていません！", , "データエラー")
            Exit Sub
        End If
        DataCheck(0, iw)
        If (iw = 0) Then
            CalcRes = ""
            Dim form As New FEM2NLCal3
            form.Show()
        End If
        Me.Close()
        Exit Sub
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' KfileOK is reset so that only the FileOk handler marks a confirmed choice; cancelling leaves
    ''' every name as it was.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim fy2 As String
        fy2 = ""
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fstruct
        OpenFileDialog1.ShowDialog()
        If (KfileOK > 0) Then
            Fstruct = OpenFileDialog1.FileName
            TextBox1.Text = Fstruct
            If (Fstruct <> "") Then
                ' The thermal and report names are fy2 plus a suffix. For example, fy2 = "beam"
                ' gives "beamH.dat", plus "beamNL.rep", or "beamNLH.rep" when KindHSt > 0.
                FileName((Fstruct), fy2)
                Fhst = fy2 & "H.dat"
                TextBox3.Text = Fhst
                If (KindHSt = 0) Then
                    Fy = fy2 & "NL.rep"
                Else
                    Fy = fy2 & "NLH.rep"
                End If
                TextBox2.Text = Fy
            End If
        End If
    End Sub

    ''' <summary>
    ''' The suggested report name is rebuilt from Fstruct before the dialog opens, so an earlier
    ''' custom report name is not offered again.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim fy2 As String
        fy2 = ""
        If (Fstruct <> "") Then
            FileName((Fstruct), fy2)
            If (KindHSt = 0) Then
                Fy = fy2 & "NL.rep"
            Else
                Fy = fy2 & "NLH.rep"
            End If
        End If
        KfileOK = 0
        SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|計算結果ファイル(*.rep)|*.rep"
        SaveFileDialog1.FilterIndex = 2
        SaveFileDialog1.FileName = Fy
        SaveFileDialog1.CreatePrompt = True
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.ShowDialog()
        If (KfileOK > 0) Then
            Fy = SaveFileDialog1.FileName
            TextBox2.Text = Fy
        End If
    End Sub

    ''' <summary>
    ''' Picks the material file with the same KfileOK pattern; no other name is derived from it.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fmat
        OpenFileDialog1.ShowDialog()
        If (KfileOK > 0) Then
            Fmat = OpenFileDialog1.FileName
            TextBox6.Text = Fmat
        End If
    End Sub

    ''' <summary>
    ''' Picks the thermal-load file; its button is hidden and disabled unless thermal stress is
    ''' selected.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        KfileOK = 0
        OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
        OpenFileDialog1.FilterIndex = 2
        OpenFileDialog1.FileName = Fhst
        OpenFileDialog1.ShowDialog()
        If (KfileOK > 0) Then
            Fhst = OpenFileDialog1.FileName
            TextBox3.Text = Fhst
        End If
    End Sub

    ''' <summary>
    ''' Unsaved material or thermal edits must be confirmed: Yes clears the change flag and No
    ''' closes the form. The derived thermal and report names then overwrite any previous ones.
    ''' </summary>
    Private Sub FEM2NLCalc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fy2 As String
        If (KdataChange > 0) Then
            If (MsgBox(Fmat + "ファイルが変更されていますが、保存なしでよいですか？", MsgBoxStyle.YesNo, "データ変更の警告") = MsgBoxResult.Yes) Then
                KdataChange = 0
            Else
                Me.Close()
            End If
        End If
        If (KdataChangeH > 0) Then
            If (MsgBox(Fhst + "ファイルが変更されていますが、保存なしでよいですか？", MsgBoxStyle.YesNo, "データ変更の警告") = MsgBoxResult.Yes) Then
                KdataChangeH = 0
            Else
                Me.Close()
            End If
        End If

        fy2 = ""
        ' TmpFileIn is called only when no FEM2D name is held yet.
        If (Fstruct = "") Then
            TmpFileIn()
        End If
        Me.TextBox1.Text = Fstruct
        If (Fstruct <> "") Then
            FileName((Fstruct), fy2)
            Fhst = fy2 & "H.dat"
            Me.TextBox3.Text = Fhst
            If (KindHSt = 0) Then
                Fy = fy2 & "NL.rep"
            Else
                Fy = fy2 & "NLH.rep"
            End If
            Me.TextBox2.Text = Fy
        Else
            Me.TextBox2.Text = ""
            Me.TextBox3.Text = ""
        End If
        Me.TextBox6.Text = Fmat
        If (KindHSt > 0) Then
            Me.RadioButton2.Checked = True
        Else
            Me.RadioButton1.Checked = True
            Me.Button6.Visible = False
            Me.Button6.Enabled = False
            Me.TextBox3.Visible = False
        End If
        Return
    End Sub

    ''' <summary>
    ''' Switches to no thermal stress: KindHSt becomes 0, the thermal controls are hidden and the
    ''' report suffix becomes NL.rep. Fhst is still recomputed, so a custom thermal name is
    ''' replaced.
    ''' </summary>
    Private Sub RadioButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.Click
        Dim fy2 As String
        fy2 = ""
        KindHSt = 0
        Button6.Visible = False
        Button6.Enabled = False
        TextBox3.Visible = False
        FileName((Fstruct), fy2)
        Fhst = fy2 & "H.dat"
        TextBox3.Text = Fhst
        Fy = fy2 & "NL.rep"
        TextBox2.Text = Fy
    End Sub

    ''' <summary>
    ''' Switches to thermal stress: KindHSt becomes 1, the thermal controls are shown and the report
    ''' suffix becomes NLH.rep. Any custom thermal or report name is overwritten with the defaults.
    ''' </summary>
    Private Sub RadioButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.Click
        Dim fy2 As String
        fy2 = ""
        KindHSt = 1
        Button6.Visible = True
        Button6.Enabled = True
        TextBox3.Visible = True
        FileName((Fstruct), fy2)
        Fhst = fy2 & "H.dat"
        TextBox3.Text = Fhst
        Fy = fy2 & "NLH.rep"
        TextBox2.Text = Fy
    End Sub

    ''' <summary>
    ''' FileOk is raised only when the user confirms a file. Setting KfileOK = 1 tells the three
    ''' open-dialog handlers to take the dialog's FileName.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    ''' <summary>
    ''' This does the same for the report save dialog used by Button4.
    ''' </summary>
    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class

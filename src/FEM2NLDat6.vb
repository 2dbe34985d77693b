''' <summary>
''' Dialog that loads (InOut 0) or saves (InOut 1) the material data file, keeping a backup copy
''' before overwriting when KdataBackup is 1.
''' </summary>
Public Class FEM2NLDat6
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Private Sub FEM2NLDat6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (InOut = 0) Then
            Label1.Text = "材料データファイルの読み込み"
        Else
            Label1.Text = "材料データファイルへの保存"
        End If
        ' A recent-file entry sets Fmat before Show, so the dialog opens with that path.
        TextBox1.Text = Fmat
    End Sub

    ''' <summary>
    ''' The typed name is used as typed. On a failure the dialog stays open so the name can be
    ''' corrected.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim fname, fy2 As String
        Dim ierr As Integer
        fname = TextBox1.Text
        fy2 = ""
        ierr = 0
        If (InOut = 0) Then
            '******** Material data file read *********
            Try
                DfileInput2U(fname)
            Catch ex As Exception
                ierr = -1
            End Try
            If (ierr < 0) Then
                MsgBox("材料データファイルを読み込めません！", , "ファイルエラー")
                Exit Sub
            End If
        Else
            '******** Material data file write *********
            If (Ncurve Is Nothing) Then
                MsgBox("保存する材料データがありません！", , "データエラー")
                Exit Sub
            End If
            Try
                ' The old file is copied to the same name with the extension ".bak".
                If (KdataBackup = 1 And System.IO.File.Exists(fname)) Then
                    FileName((fname), fy2)
                    System.IO.File.Copy(fname, fy2 & ".bak", True)
                End If
                DfileOutput2U(fname)
            Catch ex As Exception
                ierr = -1
            End Try
            If (ierr < 0) Then
                MsgBox("材料データファイルに保存できません！", , "ファイルエラー")
                Exit Sub
            End If
        End If
        Fmat = fname
        KdataChange = 0
        UseFileAOut(fname)
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' KfileOK goes to 1 only in the FileOk handler, so after Cancel the typed name is kept.
        KfileOK = 0
        If (InOut = 0) Then
            OpenFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
            OpenFileDialog1.FilterIndex = 2
            OpenFileDialog1.FileName = TextBox1.Text
            OpenFileDialog1.ShowDialog()
            If (KfileOK > 0) Then TextBox1.Text = OpenFileDialog1.FileName
        Else
            SaveFileDialog1.Filter = "すべてのファイル(*.*)|*.*|データファイル(*.dat)|*.dat"
            SaveFileDialog1.FilterIndex = 2
            SaveFileDialog1.FileName = TextBox1.Text
            SaveFileDialog1.OverwritePrompt = True
            SaveFileDialog1.ShowDialog()
            If (KfileOK > 0) Then TextBox1.Text = SaveFileDialog1.FileName
        End If
    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        KfileOK = 1
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        KfileOK = 1
    End Sub
End Class

''' <summary>
''' Dialog that loads (InOut 0) or saves (InOut 1) the thermal-condition file, then puts the file at
''' the head of the recent list.
''' </summary>
Public Class Hst2Dat6
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Private Sub Hst2Dat6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (InOut = 0) Then
            Label1.Text = "熱応力条件ファイルの読み込み"
        Else
            Label1.Text = "熱応力条件ファイルへの保存"
        End If
        ' A recent-file entry sets Fhst before Show, so its path is offered here.
        TextBox1.Text = Fhst
    End Sub

    ''' <summary>
    ''' A failure leaves the dialog open so the user can correct the name.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim fname, fy2 As String
        fname = TextBox1.Text
        fy2 = ""
        If (InOut = 0) Then
            '******** 熱応力条件ファイルの読み込み *********
            If (System.IO.File.Exists(fname) = False) Then
                MsgBox("熱応力条件ファイルが見つかりません！", , "オープンエラー")
                Exit Sub
            End If
            Try
                HFileInputU(fname, 1)
            Catch ex As Exception
                MsgBox("熱応力条件ファイルを読み込めません！", , "ファイルエラー")
                Exit Sub
            End Try
        Else
            '******** 熱応力条件ファイルへの保存 *********
            If (Temp Is Nothing) Then
                MsgBox("保存する熱応力条件データがありません！", , "データエラー")
                Exit Sub
            End If
            If (fname = "") Then
                MsgBox("ファイル名が指定されていません！", , "データエラー")
                Exit Sub
            End If
            Try
                ' The old file is kept as "stem.bak" before it is overwritten.
                If (KdataBackup = 1 And System.IO.File.Exists(fname) = True) Then
                    FileName((fname), fy2)
                    System.IO.File.Copy(fname, fy2 & ".bak", True)
                End If
                HFileOutputU(fname)
            Catch ex As Exception
                MsgBox("熱応力条件ファイルに保存できません！", , "ファイルエラー")
                Exit Sub
            End Try
        End If
        Fhst = fname
        KdataChangeH = 0
        UseFileHOut(fname)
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

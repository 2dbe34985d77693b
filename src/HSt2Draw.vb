''' <summary>
''' Draws the FEM2D mesh read by FEM2FileU and prepared by Elem2DPrep, with node numbers, scaled to
''' fit the window.
''' </summary>
Public Class HSt2Draw
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Private Sub HSt2Draw_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = Title
        StructDraw()
    End Sub

    ''' <summary>
    ''' Redrawing rebuilds the bitmap at the new client size, keeping the mesh fitted.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        StructDraw()
    End Sub

    '      要素（節点1-2-…-8-1）と節点番号の作画
    'input   none
    'output  none
    Private Sub StructDraw()
        Dim i, j, k, n, w, h As Integer
        Dim xmin, xmax, ymin, ymax, sc, ox, oy As Single
        w = PictureBox1.ClientSize.Width : h = PictureBox1.ClientSize.Height
        ' This return also avoids creating a zero-size Bitmap.
        If (w < 1 Or h < 1 Or Nelem < 1 Or KdrawElem Is Nothing) Then Exit Sub
        Dim bmp As New System.Drawing.Bitmap(w, h)
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
        Dim f As New System.Drawing.Font("ＭＳ ゴシック", 9)
        Dim pn As New System.Drawing.Pen(System.Drawing.Color.Blue)
        g.Clear(System.Drawing.Color.White)
        '      作画範囲と縮尺（縦横同じ縮尺、中央に配置）
        AxisCheck(n, 1, Nelem, 1.2, xmin, xmax, ymin, ymax, X, Y)
        ' A zero range is widened to 1 so the scale never divides by zero.
        If (xmax - xmin <= 0) Then xmax = xmin + 1
        If (ymax - ymin <= 0) Then ymax = ymin + 1
        ' One scale for both axes keeps the shape: w = 400, h = 300, x range 10 and y range 5 give
        ' sc = min(40, 60) = 40, ox = 0, oy = 50.
        sc = Math.Min(w / (xmax - xmin), h / (ymax - ymin))
        ox = (w - sc * (xmax - xmin)) / 2
        oy = (h - sc * (ymax - ymin)) / 2
        '      要素
        Dim pt(8) As System.Drawing.PointF
        For i = 1 To Nelem
            If (KdrawElem(i) = 1) Then
                For j = 1 To 8
                    k = NNelem(i, j)
                    ' Y is measured down from ymax because screen y grows downward.
                    pt(j - 1) = New System.Drawing.PointF(ox + sc * (X(k) - xmin), oy + sc * (ymax - Y(k)))
                Next
                ' The ninth point repeats the first so DrawLines closes the outline.
                pt(8) = pt(0)
                g.DrawLines(pn, pt)
            End If
        Next
        '      節点番号
        For i = 1 To Npoint
            g.FillEllipse(System.Drawing.Brushes.Black, ox + sc * (X(i) - xmin) - 2, oy + sc * (ymax - Y(i)) - 2, 4, 4)
            g.DrawString(Trim(Str(i)), f, System.Drawing.Brushes.Black, ox + sc * (X(i) - xmin) + 2, oy + sc * (ymax - Y(i)) + 1)
        Next
        g.Dispose() : f.Dispose() : pn.Dispose()
        Dim old As System.Drawing.Image = PictureBox1.Image
        PictureBox1.Image = bmp
        ' The old image is disposed only after the new one is assigned.
        If Not old Is Nothing Then old.Dispose()
    End Sub
End Class

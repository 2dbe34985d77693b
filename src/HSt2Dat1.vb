Public Class HSt2Dat1
    Inherits System.Windows.Forms.Form
End Class

Public Class HSt2Draw
    Inherits System.Windows.Forms.Form
End Class

Public Class Hst2Dat6
    Inherits System.Windows.Forms.Form
End Class

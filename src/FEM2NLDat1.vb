Public Class FEM2NLDat1
    Inherits System.Windows.Forms.Form
End Class

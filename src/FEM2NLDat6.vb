Public Class FEM2NLDat6
    Inherits System.Windows.Forms.Form
End Class

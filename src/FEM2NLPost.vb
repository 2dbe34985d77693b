Public Class FEM2NLPost
    Inherits System.Windows.Forms.Form
End Class

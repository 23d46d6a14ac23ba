Partial Public Class FinApp
    Inherits System.Windows.Forms.Form

End Class

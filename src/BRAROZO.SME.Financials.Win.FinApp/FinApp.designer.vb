Partial Public Class FinApp
    Inherits System.Windows.Forms.Form

#Region "Toolbars and Docks"
#End Region

End Class

''' <summary>
''' Dialog that hosts a PeriodAdjuster2 and holds the period list it adjusts.
''' </summary>
Public Class PeriodAdjusterDialog
    Inherits System.Windows.Forms.Form

    Private mPeriods As cPeriodList

    Public Property Periods() As cPeriodList
        Get
            Return mPeriods
        End Get
        Set(ByVal Value As cPeriodList)
            mPeriods = Value
        End Set
    End Property
End Class

Option Explicit On

''' <summary>
''' Date helpers of the business logic (appEngine, EngineLogic create one as Dates before posting).
''' </summary>
Public Class cDates

    ''' <summary>
    ''' The date that stands for "no date set": 1 January 1899, the value the counters reset
    ''' ReviewDate to and the contacts keep as LastInvoiceDate when never invoiced.
    ''' </summary>
    Public ReadOnly Property NoDateSet() As Date
        Get
            Return New Date(1899, 1, 1)
        End Get
    End Property

End Class

Option Explicit On

''' <summary>
''' Date helpers of the business logic (appEngine, EngineLogic create one as Dates before posting).
''' Its callers use no member of it.
''' </summary>
Public Class cDates

End Class

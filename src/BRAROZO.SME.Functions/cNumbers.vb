Option Explicit On

''' <summary>
''' Number helpers of the business logic (appEngine names it as Numbers). Its callers use no member
''' of it.
''' </summary>
Public Class cNumbers

End Class

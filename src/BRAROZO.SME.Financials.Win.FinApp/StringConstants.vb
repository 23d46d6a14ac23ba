''' <summary>
''' Strings the main window shares with the windows manager: NO_GUID is the GUID a form is created
''' and looked up under when it belongs to no record (the windows manager's default).
''' </summary>
Public Class StringConstants
    Public ReadOnly NO_GUID As String = "NO GUID"
End Class

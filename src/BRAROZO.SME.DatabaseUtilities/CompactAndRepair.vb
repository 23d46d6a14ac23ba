Imports System.IO

Public Class CompactAndRepair
    Public Function CompactAndRepairDB( _
    ByVal sSource As String, _
    ByVal sDestination As String, _
    Optional ByVal sSecurity As String = "", _
    Optional ByVal sUser As String = "Admin", _
    Optional ByVal sPassword As String = "", _
    Optional ByVal lDestinationVersion As Long = 0) As Boolean

        Dim oSourceJetEngine As JRO.JetEngine
        Dim sSourceConnectionString As String
        Dim sDestinationConnectionString As String
        'remove the lock file
        Call DestroyLocks(sSource)
        sSourceConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & sSource & "';User Id=" & sUser & ";Password=" & sPassword
        If sSecurity <> "" Then
            sSourceConnectionString = sSourceConnectionString & ";Jet OLEDB:System database=" & sSecurity & ";"
        End If
        sDestinationConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & sDestination & "'"
        ' Zero leaves Engine Type out.
        If lDestinationVersion <> 0 Then
            sDestinationConnectionString = sDestinationConnectionString & ";Jet OLEDB:Engine Type=" & lDestinationVersion
        End If

        oSourceJetEngine = New JRO.JetEngine
        oSourceJetEngine.CompactDatabase(sSourceConnectionString, sDestinationConnectionString)
        'destroy JetEngine
        oSourceJetEngine = Nothing
        Dim sBackup As String = sSource & "." & Guid.NewGuid().ToString("N") & ".tmp"
        Try
            ' File.Move fails if the target exists, so the original is moved aside first and
            ' put back if the new file cannot take its place; False is returned on failure.
            System.IO.File.Move(sSource, sBackup) ' Move database aside
            Try
                System.IO.File.Move(sDestination, sSource) ' Rename new database file to original file
            Catch
                System.IO.File.Move(sBackup, sSource)
                Return False
            End Try
            System.IO.File.Delete(sBackup) ' Delete database
        Catch
            Return False
        End Try

        Return True
    End Function

    Private Function DestroyLocks(ByVal sConnString As String) As Boolean
        'remove the lock file

        On Error Resume Next
        Dim sLocksFile As String

        ' Swaps the last three characters for "ldb", so "C:\data\shop.mdb" becomes
        ' "C:\data\shop.ldb"; the path must end in a three-letter extension.
        sLocksFile = sConnString.Remove(sConnString.Length - 3, 3)
        sLocksFile = sLocksFile & "ldb"
        If System.IO.File.Exists(sLocksFile) = True Then
            File.SetAttributes(sLocksFile, FileAttributes.Normal)
            File.Delete(sLocksFile)
            Return True
        End If
    End Function

    Public Function GetFilename(ByVal sConnString As String) As String
        Dim sFilename As String

        ' Drops the first 45 characters, then one character at each end, so the name must
        ' follow a fixed-length prefix inside quotes.
        sFilename = sConnString.Substring(45, sConnString.Length - 45)
        'strip the surrounding quotes
        sFilename = sFilename.Substring(1, sFilename.Length - 2)
        Return sFilename
    End Function
End Class

Option Strict On
Option Explicit On 

Imports System.Threading

'The following is a technique for ensuring that only one instance of an 
'application can be created at runtime - , unless the instance was runas'd
'a different user!
Public Class CSingleInstance
    Private m_MutexName As String
    Private m_mutex As System.Threading.Mutex

    ''' <summary>
    ''' The named mutex is created without initial ownership, and the name makes it visible to other
    ''' processes.
    ''' </summary>
    Sub New(ByVal mutexname As String)
        m_mutex = New System.Threading.Mutex(False, mutexname)
    End Sub

    Public Sub Dispose(ByVal disposing As Boolean)
        Try
            m_mutex.ReleaseMutex()
        Catch
            Console.WriteLine("Cannot dispose of mutex object")
        End Try
    End Sub

    ''' <summary>
    ''' Waits up to 10 ms. On success this instance owns the mutex until Dispose releases it.
    ''' Dispose catches ReleaseMutex failures when not owned.
    ''' </summary>
    Public Function IsRunning() As Boolean
        Return Not m_mutex.WaitOne(10, True)
    End Function
End Class

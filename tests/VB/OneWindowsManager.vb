Imports System.Reflection
Imports BRAROZO.SME.Financials.Win.WinManager

''' <summary>
''' FinApp makes one windows manager a run and the manager refuses a second in a process: a test
''' that makes one stands for a run of its own, so the count and the shared window list start afresh.
''' </summary>
Friend Module OneWindowsManager

    Friend Sub StartAfresh()
        GetType(finWindowsManager).GetField("m_InstancesOfMe", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, 0)
        finWindowsManager.FormArray.Clear()
    End Sub

    ''' <summary>
    ''' FinApp hooks the program's handler of unhandled exceptions, which shows each in a message box that waits for OK:
    ''' as the run's process would end, it is unhooked, so that no later test waits on it.
    ''' </summary>
    Friend Sub UnhookExceptionHandler()
        Dim handler As Type = GetType(BRAROZO.Torlator.ExceptionHandler.UnhandledExceptionManager)
        RemoveHandler Windows.Forms.Application.ThreadException, CType([Delegate].CreateDelegate(GetType(Threading.ThreadExceptionEventHandler), handler.GetMethod("OnThreadException", BindingFlags.NonPublic Or BindingFlags.Static)), Threading.ThreadExceptionEventHandler)
        RemoveHandler AppDomain.CurrentDomain.UnhandledException, CType([Delegate].CreateDelegate(GetType(UnhandledExceptionEventHandler), handler.GetMethod("OnUnhandledException", BindingFlags.NonPublic Or BindingFlags.Static)), UnhandledExceptionEventHandler)
    End Sub

    ''' <summary>
    ''' The screens a FinApp makes stay subscribed to the shared events: as the run's process would end, the subscriptions
    ''' taken here are put back and FinApp's exception handler unhooked.
    ''' </summary>
    Friend Function SharedEvents() As Dictionary(Of FieldInfo, Object)
        Dim subscribed As New Dictionary(Of FieldInfo, Object)
        For Each fi As FieldInfo In GetType(BRAROZO.SME.Financials.Win.Events.Events).GetFields(BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public)
            If GetType([Delegate]).IsAssignableFrom(fi.FieldType) Then subscribed(fi) = fi.GetValue(Nothing)
        Next
        Return subscribed
    End Function

    Friend Sub PutBack(ByVal subscribed As Dictionary(Of FieldInfo, Object))
        For Each fi As FieldInfo In subscribed.Keys
            fi.SetValue(Nothing, subscribed(fi))
        Next
        UnhookExceptionHandler()
    End Sub

End Module

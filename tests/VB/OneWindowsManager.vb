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

End Module

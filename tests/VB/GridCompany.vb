' Builds a new company database for each call and hosts a screen on a form of its own. Tests make
' an engine with NewEngine, show a screen with Show and find its grid by name. They then read the
' stored values straight from the company file with Scalar, while AnswerOK gets them past message
' boxes and keeps their text.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Period

''' <summary>
''' The company file the grid screens' tests open: made by appEngine.NewCompany with the standard
''' chart and a year of monthly periods; a screen is shown on a form of its own.
''' </summary>
Friend Module GridCompany

    Friend Function NewEngine(ByVal name As String) As appEngine
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = name
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        ' Monthly period end dates are calculated from 31 January 2026, so the company has its
        ' periods before any screen opens.
        Call New CalculatePeriodEndDates().Calculate(connect, PeriodEndType.Monthly, #1/31/2026#, True, False)
        Dim engine As New appEngine(connect, True)
        engine.RunDate = Date.Today
        Return engine
    End Function

    Friend Function Show(ByVal screen As Control) As Form
        Dim form As New Form With {.Size = New Drawing.Size(900, 600)}
        screen.Dock = DockStyle.Fill
        form.Controls.Add(screen)
        form.Show()
        ' DoEvents lets the form's load and first paint run before the caller looks at its
        ' controls.
        Application.DoEvents()
        Return form
    End Function

    Friend Function Grid(ByVal screen As Control, ByVal name As String) As Infragistics.Win.UltraWinGrid.UltraGrid
        ' Find searches child controls recursively; if no control has the name, indexing the empty
        ' result throws.
        Return CType(screen.Controls.Find(name, True)(0), Infragistics.Win.UltraWinGrid.UltraGrid)
    End Function

    Friend Function Scalar(ByVal engine As appEngine, ByVal sql As String) As Object
        Using conn As New System.Data.OleDb.OleDbConnection(engine.ConnectionBroker)
            conn.Open()
            ' The connection closes when Using ends, after ExecuteScalar has returned the first
            ' column of the first row.
            Return New System.Data.OleDb.OleDbCommand(sql, conn).ExecuteScalar()
        End Using
    End Function

    ''' <summary>Closes each message box the screen shows with OK (or the reply given), and keeps its text.</summary>
    Friend Function AnswerOK(ByVal seen As List(Of String), Optional ByVal reply As DialogResult = DialogResult.OK) As Timer
        Dim answer As New Timer With {.Interval = 200}
        AddHandler answer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                                            ' The text is built by joining every private instance
                                            ' field of the box with spaces; TryCast turns
                                            ' non-string fields into Nothing, which String.Join
                                            ' writes as empty.
                                            seen.Add(String.Join(" ", f.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Select(Function(fi) TryCast(fi.GetValue(f), String))))
                                            ' Setting DialogResult closes the shown box with the
                                            ' reply. Only one box is handled on each 200 ms tick.
                                            f.DialogResult = reply
                                            Exit For
                                        End If
                                    Next
                                End Sub
        answer.Start()
        Return answer
    End Function

End Module

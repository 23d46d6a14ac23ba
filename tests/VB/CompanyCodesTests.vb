' Creates a new company and opens the discount codes and categories forms on it. It finds the
' first grid in each and checks the seeded rows it lists. For Categories it also checks the empty
' row left for a new entry.
Imports System.Windows.Forms
Imports BRAROZO.Core.DataAccess
Imports BRAROZO.SME
Imports BRAROZO.SME.Contact
Imports BRAROZO.SME.Financials.BusinessLogic
Imports BRAROZO.SME.Financials.Win.FinApp
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' Tools > Options > Company Codes (BRAROZO.SME.Financials.Win.FinApp) on a new company: PS Disc Codes lists the seeded codes to
''' edit, and Categories lists the seeded categories with an entry row after them.
''' </summary>
Public Class CompanyCodesTests

    ''' <summary>
    ''' Searches depth-first in control order, testing each child before its descendants. It returns
    ''' the first control of type T, or Nothing when none is found.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then Return CType(child, T)
            Dim found As T = Find(Of T)(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub DiscountCodesAndCategoriesShowRowsToEdit()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "Books.mdb")
        Dim company As New cCompany
        company.Name = "Codes Test Ltd"
        appEngine.NewCompany(company, file, "", "", True, ChartType.Standard, NominalFormat.Limited, Nothing)
        Dim connect As String = GLOBALS.DBProvider & file & ";"
        appEngine.ImportCharts(connect)
        Dim engine As New appEngine(connect, True)

        Using discounts As New PSDiscounts
            discounts.setAppEngine = engine
            discounts.Show()
            Dim grid As UltraGrid = Find(Of UltraGrid)(discounts)
            ' A new company lists two discount codes, the first with code "1".
            Assert.Equal(2, grid.Rows.Count)
            Assert.Equal("1", CStr(grid.Rows(0).Cells("Code").Value))
        End Using

        Using categories As New Categories
            categories.setAppEngine = engine
            categories.Show()
            Dim grid As UltraGrid = Find(Of UltraGrid)(categories)
            ' Four seeded categories, C1 first, then the blank entry row at index 4.
            Assert.Equal(5, grid.Rows.Count)
            Assert.Equal("C1", CStr(grid.Rows(0).Cells("Code").Value))
            Assert.Equal("", CStr(grid.Rows(4).Cells("Code").Value))
        End Using
    End Sub

End Class

Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel

Module Excel_FileFunctions

    Public Function GetExcelVersion() As Integer
        Dim appObj = Nothing
        Dim Version As Integer = 0
        Try
            ' This starts its own Excel instance, separate from any caller's, and only reads
            ' Version from it before releasing it.
            appObj = CreateObject("Excel.Application")
            Version = appObj.Version
        Catch ex As Exception
        Finally
            Try
                'to address an issue in specific situations of a release object error
                releaseObject(appObj)
            Catch

            End Try
            GC.Collect()
        End Try
        ' Zero means the version could not be read.
        Return Version
    End Function

    Public Sub DataGridToExcelFile(DataGridView1 As DataGridView, FileToSaveAs As String)

        ' Start Excel   
        Dim ExcelApp As New Excel.Application
        Dim Blank As Object = Missing.Value
        Dim WB As Excel.Workbook = ExcelApp.Workbooks.Add(Blank)
        ' Get a Worksheet.   
        Dim ws As Excel.Worksheet = WB.Sheets("sheet1")

        ' fill a range with data    

        Dim row As Integer, col As Integer
        Try
            ' The last grid row is not exported. Grid indexes start at 0 and worksheet cells start
            ' at 1, hence the +1. An empty cell is written as "".
            For row = 0 To DataGridView1.RowCount - 2
                For col = 0 To DataGridView1.ColumnCount - 1
                    ws.Cells(row + 1, col + 1) = Convert.ToString(DataGridView1.Item(col, row).Value)
                Next
            Next

            ws.SaveAs(FileToSaveAs, Excel.XlFileFormat.xlExcel5)
        Finally
            ' Excel is ended even when the fill or the save fails; an unsaved workbook closes
            ' without asking.
            WB.Close(False)
            ExcelApp.Quit()
            'Release the objects to free  up resources held by COM objects.
            releaseObject(ExcelApp)
            releaseObject(WB)
            releaseObject(ws)
        End Try
    End Sub

    ''' <summary>
    ''' Failures while releasing are swallowed, so cleanup never throws. GC.Collect runs after every
    ''' release.
    ''' </summary>
    Private Sub releaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    'Take a value representing the row and column, use the column to write the correct letter
    'then return a string that is A1 format
    Private Function CellIndex_To_LetterIndex(ByVal row As Integer, ByVal col As Integer)
        Dim Lead As String = ""

        ' Column letters are built from a one-letter lead plus one letter, e.g. col 28: (27)\26 =
        ' 1 gives lead "A", 28 Mod 26 = 2 gives "B", so row 4 returns "AB4". Columns 1 to 26 get
        ' no lead.
        If (col - 1) \ 26 <> 0 Then
            Lead = Chr(64 + (col - 1) \ 26)
            col = col Mod 26
        End If

        Return Lead & Chr(64 + col) & row
    End Function

    Private Sub AddRowToWorksheet(ByVal NewRow As String(), ByVal WorkSheet As Excel.Worksheet, ByVal Starting_Row As Integer, ByVal Starting_Column As Integer, Optional ByVal Bold As Boolean = False)
        'Assume we can write left to right, we can have a function check if the new row will
        'meet the bounds of the table
        'Write on row Starting_Row in excel array
        'in columns Starting_Col to Starting_Col+UBound of NewRowDat

        Dim Excel_Range As Excel.Range = WorkSheet.Range _
        (CellIndex_To_LetterIndex(Starting_Row, Starting_Column), CellIndex_To_LetterIndex(Starting_Row, (Starting_Column + UBound(NewRow))))

        Excel_Range.Value = NewRow

        If Bold = True Then
            Excel_Range.Font.Bold = True
        End If

    End Sub

    Private Sub AddTableToWorksheet(ByVal Table As String(), ByVal StartingRow As Integer, ByVal StartingCol As Integer, Optional BoldHeader As Boolean = False, Optional BoldFooter As Boolean = False)
    End Sub

    Public Sub CreateExcelFileFromPourReport(ByVal PourReport As objPourReport, filename As String)
        Dim Blank As Object = Missing.Value

        '-- Start Excel --------------------------  
        Dim xlApp As New Excel.Application

        '-- Add a new workbook --------------------------  
        Dim xlWB As Excel.Workbook = xlApp.Workbooks.Add(Blank)
        Dim CountWorksheets As Integer = xlWB.Sheets.Count

        '-- Delete Extra Worksheets, keeping only the first --------------------------  
        While CountWorksheets >= 2
            xlWB.Sheets(CountWorksheets).Delete() '-- Delete sheet
            CountWorksheets -= 1
        End While

        '-- Get a Worksheet. this means get the first of the default sheets that will be created when the application is created 
        Dim xlWorkSheet1 As Excel.Worksheet = CType(xlWB.Sheets(1), Excel.Worksheet)

        'Change Sheet name
        xlWorkSheet1.Name = "Pour Count"

        'Set all style information in worksheet
        xlWorkSheet1.Cells.Font.Size = 10
        xlWorkSheet1.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
        xlWorkSheet1.PageSetup.LeftMargin = 0.5
        xlWorkSheet1.PageSetup.RightMargin = 0.5
        xlWorkSheet1.PageSetup.TopMargin = 0.5
        xlWorkSheet1.PageSetup.BottomMargin = 0.5
        '-- Add data Brand--------------------------  
        'Add headers for the brand section 
        AddRowToWorksheet( _
            {"Brand Name", "Pours: PS1", _
             "Pours: PS2", "Pours: PS3", _
             "Poured[oz]", "Bottle Size[ml]", "Units Used", _
             "Cost/oz", "Retail", "Cost", _
             "Return"}, _
            xlWorkSheet1, 4, 1, True)

        'This makes the loop below much more readable
        Dim RowIndex As Integer
        ' Rows 1 and 2 hold the title and pour times, and row 4 holds the headers, so brand data
        ' starts on row 5.
        RowIndex = 5
        Dim BrandSectionStart As Integer
        BrandSectionStart = RowIndex
        For Each Brand As objPourReport_Brands In PourReport.Brands
            AddRowToWorksheet( _
            {Brand.Name, Brand.PS_Pours(1), _
             Brand.PS_Pours(2), Brand.PS_Pours(3), _
             Brand.TotalUsed_Oz.ToString("N2"), Brand.BottleSize, Brand.UnitsUsed().ToString("N2"), _
             Brand.CostPerOz.ToString("N4"), Brand.TotalRetail.ToString("N2"), Brand.TotalCost.ToString("N2"), _
             Brand.Profit().ToString("N2")}, _
           xlWorkSheet1, RowIndex, 1)
            RowIndex += 1
        Next

        ' Column K is the 11th column, matching the 11 brand fields. With no brands, the corners
        ' are A5 and K4, and Excel spans A4:K5. The totals row comes after this block, so it gets
        ' no borders.
        With xlWorkSheet1.Range("A" & BrandSectionStart, "K" & (RowIndex - 1))
            .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
            .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
            .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
            .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        End With


        'Create the Totals row for brands array
        With PourReport
            AddRowToWorksheet( _
            {"Totals:", .TotalPours_Brand(1), _
             .TotalPours_Brand(2), .TotalPours_Brand(3), _
             .TotalOzsUsed().ToString("N2"), "", .TotalUnitsUsed().ToString("N2"), _
             "", .TotalRetail_Brands().ToString("N2"), .TotalCost_Brands().ToString("N2"), _
             .TotalProfit_Brands().ToString("N2")}, _
             xlWorkSheet1, RowIndex, 1, True)
            RowIndex += 1
        End With

        'Done brands, go to cocktails
        'insert that 1 blank row and Cocktail headers
        RowIndex += 1
        AddRowToWorksheet(
            {"Cocktail Name", "Pours: PS1",
             "Pours: PS2", "Pours: PS3",
             "Retail", "Cost",
             "Return"},
            xlWorkSheet1, RowIndex, 1, True)

        'increment after writing
        RowIndex += 1

        Dim CocktailSectionStart As Integer
        CocktailSectionStart = RowIndex


        For Each Cocktail As objPourReport_Cocktails In PourReport.Cocktails
            AddRowToWorksheet( _
                    {Cocktail.Name, Cocktail.PS_Pours(1), Cocktail.PS_Pours(2), Cocktail.PS_Pours(3), _
                         Cocktail.TotalRetail.ToString("N2"), Cocktail.TotalCost.ToString("N2"), _
                         Cocktail.Profit().ToString("N2")}, _
                         xlWorkSheet1, RowIndex, 1)
            RowIndex += 1
        Next

        'Draw the tables borders 
        With xlWorkSheet1.Range("A" & CocktailSectionStart, "G" & (RowIndex - 1))
            .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
            .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
            .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
            .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        End With

        With PourReport
            'Create the Totals row for cocktails array
            AddRowToWorksheet( _
            {"Totals:", .TotalPours_Cocktails(1), _
             .TotalPours_Cocktails(2), .TotalPours_Cocktails(3), _
             .TotalRetail_Cocktails().ToString("N2"), .TotalCost_Cocktails().ToString("N2"), _
             .TotalProfit_Cocktails().ToString("N2")}, _
             xlWorkSheet1, RowIndex, 1, True)
            RowIndex += 1
        End With

        RowIndex += 1

        ' This summary starts at column 2, so its 8 items fill B to I.
        AddRowToWorksheet( _
                   {"Total Retail:", "$" & PourReport.TotalRetail().ToString("N2"), _
                        "Total Cost:", "$" & PourReport.TotalCost().ToString("N2"), _
                        "Total Return:", "$" & PourReport.TotalProfit().ToString("N2"), _
                        "Pour Cost:", Format(PourReport.PourCostPercentage(), "0.00") & "%"}, _
                        xlWorkSheet1, RowIndex, 2, True)

        'Formating
        xlWorkSheet1.Columns.AutoFit() ' this statement resizes columns as needed 

        ' The title cells are written after AutoFit, so their text does not widen column A or B.
        xlWorkSheet1.Cells(1, 1) = "Pouring Detail & Pour Cost"
        xlWorkSheet1.Cells(1, 2) = PourReport.CustomerName
        xlWorkSheet1.Cells(2, 1) = "Pour Times: " & PourReport.StartTime & "-" & PourReport.EndTime


        ' GetExcelVersion returns 0 when Excel cannot be started or read, so that case takes the
        ' default-format branch. Version 12 and later get an explicit xlExcel8 format.
        If (GetExcelVersion() < 12) Then
            xlWB.SaveAs(filename)
        Else
            ' The optional arguments left out keep Excel's defaults.
            xlWB.SaveAs(filename, Excel.XlFileFormat.xlExcel8, Type.Missing, Type.Missing, , , Excel.XlSaveAsAccessMode.xlNoChange)
        End If
        '-- Close the workbook object --------------------------  

        xlWB.Close()
        '-- end Excel session --------------------------  

        xlApp.Quit()

        '-- Release resources taken up by the Excel Session's COM objects --------------------------  

        releaseObject(xlApp)
        releaseObject(xlWB)
        releaseObject(xlWorkSheet1)

    End Sub

End Module

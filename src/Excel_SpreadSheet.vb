' Drives Excel through COM interop. The constructor starts an Excel instance with a new workbook
' and its "sheet1" worksheet, and keeps them in the public properties. The write methods fill
' ranges on any worksheet passed in. Row and column numbers are 1-based and become A1 addresses
' through CellIndex_To_LetterIndex, so a whole array goes to a range in one assignment. Save adds
' ".xlsx" when RemoveExtension finds no extension, and Close shuts the workbook and Excel, then
' releases the COM objects.
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Excel_SpreadSheet
    Public Property xlApp As Excel.Application
    Public Property xlWorkBook As Excel.Workbook
    Public Property xlWorkSheet As Excel.Worksheet
    Dim misValue As Object = System.Reflection.Missing.Value

    ''' <summary>
    ''' obj is ByVal, so setting it to Nothing clears only this copy and leaves the caller's
    ''' variable alone. Release errors are swallowed, and GC.Collect runs on every call.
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
    ''' <summary>
    ''' Starts its own late-bound Excel instance only to read Version, keeping it in a local that
    ''' shadows the property. Any failure leaves 0.
    ''' </summary>
    Function GetExcelVersion() As Integer 'returns 0 if not installed
        Dim xlApp As Object = Nothing
        Dim ver As Integer = 0
        Try
            xlApp = CreateObject("Excel.Application")
            ver = xlApp.Version
        Catch ex As System.Exception

        Finally
            Try
                releaseObject(xlApp)
            Catch

            End Try
            GC.Collect()
        End Try
        Return ver
    End Function
    ''' <summary>
    ''' Tracing "BR": it is reversed to "RB". i = 0 adds (82 - 64) * 1 = 18 and i = 1 adds (66 - 64)
    ''' * 26 = 52, giving 70.
    ''' </summary>
    Private Function LetterIndex_To_Integer(ByVal col_letter As String) As Integer 'column letter must be in all CAPS.
        Dim chararray() As Char = StrReverse(col_letter) 'get char array of letters
        Dim CellNumber As Integer = 0
        For i As Integer = 0 To col_letter.Length - 1 'find numerical equivalent by summing each digit times 26^(digit number)
            CellNumber += 26 ^ i * (Asc(chararray(i)) - 64)
        Next
        Return CellNumber
    End Function
    'takes in a column index and returns an index letter (ex, col_index = 70 returns letter index = BR)
    Private Function CellIndex_To_LetterIndex(ByVal row As Integer, ByVal col As Integer) As String
        ' Yields at most two letters, so col must be 1 to 702. For col 70, row 5: Chars = 69 \ 26
        ' = 2 gives "B", col becomes 69 Mod 26 + 1 = 18 giving "R", and the row is appended to
        ' make "BR5".
        Dim Ret As String = "", Chars As Integer = (col - 1) \ 26
        If Chars <> 0 Then
            Ret = Chr(64 + Chars) 'get the first letter of the index
            col = (col - 1) Mod 26 + 1 'reduce the column number to the position of its last letter
        End If
        Return Ret + Chr(64 + col) & row 'get the last letter of the index
    End Function
    Private Function INT_IndexesToRange(ByVal r_start As Integer, ByVal c_start As Integer, ByVal r_stop As Integer, ByVal c_stop As Integer) As String
        Return CellIndex_To_LetterIndex(r_start, c_start) & ":" & CellIndex_To_LetterIndex(r_stop, c_stop)
    End Function



    Public Sub New()
        xlApp = New Excel.Application
        xlWorkBook = xlApp.Workbooks.Add(misValue)
        ' The sheet is looked up by name, so the new workbook must contain one named that way.
        xlWorkSheet = xlWorkBook.Sheets("sheet1")
    End Sub

    ''' <summary>
    ''' The workbook is closed before Excel quits. The properties keep the released references, so
    ''' this object cannot be used afterward.
    ''' </summary>
    Public Sub Close()
        xlWorkBook.Close()
        xlApp.Quit()
        releaseObject(xlApp)
        releaseObject(xlWorkBook)
        releaseObject(xlWorkSheet)
    End Sub
    Public Sub Save(ByVal FileToSaveAs As String, Optional ByVal Close As Boolean = False)
        ' RemoveExtension cuts at the last "." anywhere in the path, so a dot in a folder name
        ' also stops ".xlsx" from being added.
        If RemoveExtension(FileToSaveAs) = FileToSaveAs Then FileToSaveAs &= ".xlsx"
        xlWorkSheet.SaveAs(FileToSaveAs)
        If Close Then Me.Close()
    End Sub
    Public Sub AddRowToWorksheet(ByVal WorkSheet As Excel.Worksheet, ByVal Starting_Row As Integer, ByVal Starting_Column As Integer, ByVal NewRow As String(), Optional ByVal Bold As Boolean = False)
        ' UBound of a 0-based array of n values is n - 1, so 4 values at row 2, column 3 fill
        ' C2:F2.
        Dim Location As Excel.Range = WorkSheet.Range(CellIndex_To_LetterIndex(Starting_Row, Starting_Column), CellIndex_To_LetterIndex(Starting_Row, Starting_Column + UBound(NewRow)))
        Location.Value = NewRow
        If Bold Then Location.Font.Bold = True
    End Sub
    Public Sub AddListToWorkSheet(ByVal WorkSheet As Excel.Worksheet, ByVal Starting_Row As Integer, ByVal Starting_Column As Integer, ByVal slist As List(Of Object), Optional ByVal BoldHeader As Boolean = False, Optional ByVal BoldFooter As Boolean = False)
        ' Width comes from the first element, so the list must not be empty and every element must
        ' be an array at least that wide. Wider elements are cut off.
        Dim x_stop As Integer = Starting_Column + slist(0).GetUpperBound(0)
        Dim y_stop As Integer = Starting_Row + slist.Count - 1
        Dim sarr(y_stop - Starting_Row, x_stop - Starting_Column) As String
        For rows As Integer = 0 To y_stop - Starting_Row
            For cols As Integer = 0 To x_stop - Starting_Column
                sarr(rows, cols) = slist(rows)(cols)
            Next
        Next
        StringArrayToWorkSheet(WorkSheet, Starting_Row, Starting_Column, sarr, BoldHeader, BoldFooter)
    End Sub
    Public Sub StringArrayToWorkSheet(ByVal WorkSheet As Excel.Worksheet, ByVal Starting_Row As Integer, ByVal Starting_Column As Integer, ByVal sarr As String(,), Optional ByVal BoldHeader As Boolean = False, Optional ByVal BoldFooter As Boolean = False)
        Dim Location As Excel.Range = WorkSheet.Range(CellIndex_To_LetterIndex(Starting_Row, Starting_Column), CellIndex_To_LetterIndex(sarr.GetUpperBound(0) + Starting_Row, Starting_Column + sarr.GetUpperBound(1)))
        Location.Value = sarr
        ' The header is the first written row and the footer the last; for a one-row array both
        ' are the same row.
        If BoldHeader Then
            Location = WorkSheet.Range(CellIndex_To_LetterIndex(Starting_Row, Starting_Column), CellIndex_To_LetterIndex(Starting_Row, Starting_Column + sarr.GetUpperBound(1)))
            Location.Font.Bold = True
        End If
        If BoldFooter Then
            Location = WorkSheet.Range(CellIndex_To_LetterIndex(sarr.GetUpperBound(0) + Starting_Row, Starting_Column), CellIndex_To_LetterIndex(sarr.GetUpperBound(0) + Starting_Row, Starting_Column + sarr.GetUpperBound(1)))
            Location.Font.Bold = True
        End If
    End Sub
    ''' <summary>
    ''' Every inside and outer edge gets a continuous line, which draws a full grid over the
    ''' A1-style range.
    ''' </summary>
    Public Sub AddCellBordersToRange(ByVal WorkSheet As Excel.Worksheet, ByVal range As String)
        With WorkSheet.Range(range)
            .Borders(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
            .Borders(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
            .Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
            .Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
            .Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
            .Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        End With
    End Sub
    Public Sub BoldRange(ByVal WorkSheet As Excel.Worksheet, ByVal range As String)
        With WorkSheet.Range(range)
            .Font.Bold = True
        End With
    End Sub
    Function LoadCSV(ByVal filename) As Excel.Application
        Dim xlApp As New Excel.Application
        Dim xlWorkbook As Excel.Workbook = xlApp.Workbooks.Add(Type.Missing)
        Dim xlWorkSheet As Excel.Worksheet = xlWorkbook.Worksheets.Item(1)
        Return xlApp
    End Function


    Sub Test()
        Dim sarr(1, 1) As Object
        sarr(0, 0) = 1
        sarr(0, 1) = 2
        sarr(1, 0) = 3
        sarr(1, 1) = 4
        Dim loc As Excel.Range = xlWorkSheet.Range("A1:B2")
        loc.Value = sarr
        Save("C:\Fixed Reports\test4.xlsx", True)
    End Sub
End Class

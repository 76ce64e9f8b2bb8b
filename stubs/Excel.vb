' A plain stand-in for Excel (Microsoft.Office.Interop.Excel), the host program that the report
' fix drives and that this machine lacks. It keeps every cell value that is written, and SaveAs
' writes them as tab-separated text, one line a row from row 1 to the last written row, whatever
' format is asked. Formatting calls are taken and ignored.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlFileFormat
        xlExcel5 = 39
        xlExcel8 = 56
    End Enum

    Public Enum XlPageOrientation
        xlLandscape = 2
    End Enum

    Public Enum XlBordersIndex
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
    End Enum

    Public Enum XlSaveAsAccessMode
        xlNoChange = 1
    End Enum

    <ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Version As String = "16.0"
        Public ReadOnly Property Build As Integer = 0
        Public ReadOnly Property Workbooks As New Workbooks

        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            Dim book As New Workbook
            For i As Integer = 1 To 3
                book.Sheets.List.Add(New Worksheet With {.Name = "Sheet" & i, .Parent = book.Sheets})
            Next
            Return book
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Sheets As New Sheets

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return Sheets
            End Get
        End Property

        ''' <summary>
        ''' Saves the first sheet; the other arguments are taken and ignored.
        ''' </summary>
        Public Sub SaveAs(ByVal Filename As String, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing, Optional ByVal CreateBackup As Object = Nothing, Optional ByVal AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange)
            Sheets(1).SaveAs(Filename)
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        End Sub
    End Class

    Public Class Sheets
        Friend ReadOnly List As New List(Of Worksheet)

        ''' <summary>
        ''' A 1-based index, or a sheet name without regard to case.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
            Get
                If TypeOf Index Is String Then Return List.Find(Function(s) String.Equals(s.Name, Index, StringComparison.OrdinalIgnoreCase))
                Return List(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
    End Class

    Public Class Worksheet
        Public Property Name As String
        Friend Parent As Sheets
        Friend ReadOnly Values As New Dictionary(Of Tuple(Of Integer, Integer), Object)
        Public ReadOnly Property PageSetup As New PageSetup

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, Integer.MaxValue, Integer.MaxValue)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return Cells
            End Get
        End Property

        ''' <summary>
        ''' Cell1 and Cell2 are A1 addresses of two opposite corners, in either order.
        ''' </summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim a = Address(Cell1), b = Address(If(Cell2, Cell1))
                Return New Range(Me, Math.Min(a(0), b(0)), Math.Min(a(1), b(1)), Math.Max(a(0), b(0)), Math.Max(a(1), b(1)))
            End Get
        End Property

        ''' <summary>
        ''' "AB12" gives row 12, column 28.
        ''' </summary>
        Private Shared Function Address(ByVal cell As String) As Integer()
            Dim col As Integer = 0, i As Integer = 0
            Do While Char.IsLetter(cell(i))
                col = col * 26 + Asc(Char.ToUpper(cell(i))) - 64
                i += 1
            Loop
            Return {CInt(cell.Substring(i)), col}
        End Function

        Public Sub Delete()
            Parent.List.Remove(Me)
        End Sub

        Public Sub SaveAs(ByVal Filename As String, Optional ByVal FileFormat As Object = Nothing)
            Dim lines As New List(Of String)
            For row As Integer = 1 To Values.Keys.Select(Function(k) k.Item1).DefaultIfEmpty(0).Max()
                Dim r As Integer = row
                Dim last As Integer = Values.Keys.Where(Function(k) k.Item1 = r).Select(Function(k) k.Item2).DefaultIfEmpty(0).Max()
                lines.Add(String.Join(vbTab, Enumerable.Range(1, last).Select(Function(c) Convert.ToString(Cells(r, c)))))
            Next
            IO.File.WriteAllLines(Filename, lines)
        End Sub
    End Class

    Public Class Range
        Private ReadOnly Sheet As Worksheet
        Private ReadOnly Top, Left, Bottom, Right As Integer
        Public ReadOnly Property Font As New Font

        Friend Sub New(ByVal sheet As Worksheet, ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer)
            Me.Sheet = sheet
            Me.Top = top
            Me.Left = left
            Me.Bottom = bottom
            Me.Right = right
        End Sub

        ''' <summary>
        ''' The cell at a 1-based row and column inside this range.
        ''' </summary>
        Default Public Property Item(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Object
            Get
                Dim v As Object = Nothing
                Sheet.Values.TryGetValue(Tuple.Create(Top + RowIndex - 1, Left + ColumnIndex - 1), v)
                Return v
            End Get
            Set(ByVal v As Object)
                Sheet.Values(Tuple.Create(Top + RowIndex - 1, Left + ColumnIndex - 1)) = v
            End Set
        End Property

        ''' <summary>
        ''' A 1-D array fills one row from the top left cell, a 2-D array rows and columns; what
        ''' falls outside the range is left out.
        ''' </summary>
        Public WriteOnly Property Value As Object
            Set(ByVal v As Object)
                Dim a As Array = v
                For r As Integer = 0 To If(a.Rank = 2, a.GetUpperBound(0), 0)
                    For c As Integer = 0 To a.GetUpperBound(a.Rank - 1)
                        If Top + r <= Bottom AndAlso Left + c <= Right Then Item(r + 1, c + 1) = If(a.Rank = 2, a.GetValue(r, c), a.GetValue(c))
                    Next
                Next
            End Set
        End Property

        Public ReadOnly Property Borders(ByVal Index As XlBordersIndex) As Border
            Get
                Return New Border
            End Get
        End Property

        Public Sub AutoFit()
        End Sub
    End Class

    Public Class Font
        Public Property Bold As Object
        Public Property Size As Object
    End Class

    Public Class Border
        Public Property LineStyle As Object
    End Class

    Public Class PageSetup
        Public Property Orientation As XlPageOrientation
        Public Property LeftMargin As Double
        Public Property RightMargin As Double
        Public Property TopMargin As Double
        Public Property BottomMargin As Double
    End Class

End Namespace

' Replaces the commercial ExcelCreator component (class XlsCreator, which builds .xls workbooks
' from templates) with the members MyExcel calls, over NPOI's HSSF (.xls) workbook. A book is
' opened from a template (OpenBook) or an existing file (ReadBook), cells are reached through Pos,
' and CloseBook(True) writes the book to its file, blanking "**" variable names left unfilled.
' Failures set ErrorMessage and raise the Error event; functions then return a negative number.
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

''' <summary>Ruled line styles for Attr.Line*.</summary>
Public Enum xlLineStyle
    xlLineNone = 0
    ''' <summary>A thin continuous line.</summary>
    xlLineIn = 1
End Enum

Public Class XlsCreatorEventArgs
    Inherits EventArgs

    Public Sub New(ByVal errorNo As Integer)
        Me.ErrorNo = errorNo
    End Sub

    ''' <summary>1 book not readable, 2 book not writable, 3 no book open, 4 sheet operation failed, 5 cell not reachable.</summary>
    Public ReadOnly Property ErrorNo As Integer
End Class

Public Class XlsCreator
    Implements IDisposable

    Public Event [Error](ByVal sender As Object, ByVal e As XlsCreatorEventArgs)

    Friend Book As HSSFWorkbook
    Private bookPath As String
    Private ReadOnly formatter As New DataFormatter()
    ''' <summary>What Copy took: cells (Nothing where the source had none) and row heights.</summary>
    Friend ClipCells As ClipCell(,)
    Friend ClipHeights As Short()

    Public ReadOnly Property ErrorMessage As String = ""

    ''' <summary>Index of the sheet Pos works on.</summary>
    Public Property SheetNo As Integer

    ''' <summary>Opens the template as a new book that CloseBook(True) saves to saveFile.</summary>
    Public Function OpenBook(ByVal saveFile As String, ByVal templateFile As String) As Integer
        Return Load(templateFile, saveFile)
    End Function

    ''' <summary>Opens an existing book; CloseBook(True) writes it back to the same file.</summary>
    Public Function ReadBook(ByVal file As String) As Integer
        Return Load(file, file)
    End Function

    Private Function Load(ByVal source As String, ByVal target As String) As Integer
        CloseBook(False)
        Try
            Using fs As New FileStream(source, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Book = New HSSFWorkbook(fs)
            End Using
        Catch ex As Exception
            Return Fail(1, source & ": " & ex.Message)
        End Try
        bookPath = target
        SheetNo = 0
        Return 0
    End Function

    Public Function CloseBook(ByVal save As Boolean) As Integer
        If Book Is Nothing Then Return 0
        Try
            If save Then
                For Each sheet As ISheet In Book
                    For Each row As IRow In sheet
                        For Each cell As ICell In row
                            If cell.CellType = CellType.String AndAlso cell.StringCellValue.StartsWith("**") Then cell.SetCellValue("")
                        Next
                    Next
                Next
                Using fs As New FileStream(bookPath, FileMode.Create, FileAccess.Write)
                    Book.Write(fs, False)
                End Using
            End If
        Catch ex As Exception
            Return Fail(2, bookPath & ": " & ex.Message)
        Finally
            Book.Close()
            Book = Nothing
            ClipCells = Nothing
        End Try
        Return 0
    End Function

    ''' <summary>Column (Width) and row (Height) of the cell on the sheet that holds text; -1, -1 when none does.</summary>
    Public Function GetVarNamePos(ByVal text As String, ByVal sheet As Integer) As Size
        Dim sh As ISheet = GetSheet(sheet)
        If sh IsNot Nothing Then
            For Each row As IRow In sh
                For Each cell As ICell In row
                    If cell.CellType = CellType.String AndAlso cell.StringCellValue = text Then Return New Size(cell.ColumnIndex, row.RowNum)
                Next
            Next
        End If
        Return New Size(-1, -1)
    End Function

    Public Function SheetNo2(ByVal name As String) As Integer
        If Not HasBook() Then Return -3
        Return Book.GetSheetIndex(name)
    End Function

    ''' <summary>Copies sheet fromIndex to position toIndex under name.</summary>
    Public Function CopySheet(ByVal fromIndex As Integer, ByVal toIndex As Integer, ByVal name As String) As Integer
        If GetSheet(fromIndex) Is Nothing Then Return -4
        Try
            Book.CloneSheet(fromIndex).IsSelected = False
            Book.SetSheetName(Book.NumberOfSheets - 1, name)
            If toIndex < Book.NumberOfSheets - 1 Then Book.SetSheetOrder(name, toIndex)
        Catch ex As Exception
            Return Fail(4, ex.Message)
        End Try
        Return 0
    End Function

    ''' <summary>Removes count sheets from index on.</summary>
    Public Function DelSheet(ByVal index As Integer, ByVal count As Integer) As Integer
        If Not HasBook() Then Return -3
        Try
            For i As Integer = 1 To count
                Book.RemoveSheetAt(index)
            Next
            SheetNo = Math.Max(0, Math.Min(SheetNo, Book.NumberOfSheets - 1))
            Book.SetActiveSheet(0)
            Book.SetSelectedTab(0)
        Catch ex As Exception
            Return Fail(4, ex.Message)
        End Try
        Return 0
    End Function

    Public Function Pos(ByVal col As Integer, ByVal row As Integer) As XlsRange
        Return New XlsRange(Me, col, row, col, row)
    End Function

    Public Function Pos(ByVal col1 As Integer, ByVal row1 As Integer, ByVal col2 As Integer, ByVal row2 As Integer) As XlsRange
        Return New XlsRange(Me, Math.Min(col1, col2), Math.Min(row1, row2), Math.Max(col1, col2), Math.Max(row1, row2))
    End Function

    Friend Function FormatCell(ByVal cell As ICell) As String
        Return formatter.FormatCellValue(cell, Book.GetCreationHelper().CreateFormulaEvaluator())
    End Function

    Friend Function GetSheet(ByVal index As Integer) As ISheet
        If Not HasBook() Then Return Nothing
        If index < 0 OrElse index >= Book.NumberOfSheets Then
            Fail(4, "sheet " & index & " does not exist")
            Return Nothing
        End If
        Return Book.GetSheetAt(index)
    End Function

    Private Function HasBook() As Boolean
        If Book IsNot Nothing Then Return True
        Fail(3, "no book is open")
        Return False
    End Function

    Friend Function Fail(ByVal errorNo As Integer, ByVal message As String) As Integer
        _ErrorMessage = message
        RaiseEvent [Error](Me, New XlsCreatorEventArgs(errorNo))
        Return -errorNo
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseBook(False)
    End Sub
End Class

''' <summary>The cells from (Col1, Row1) to (Col2, Row2) of the current sheet.</summary>
Public Class XlsRange
    Private ReadOnly owner As XlsCreator
    Friend ReadOnly Col1, Row1, Col2, Row2 As Integer

    Friend Sub New(ByVal owner As XlsCreator, ByVal col1 As Integer, ByVal row1 As Integer, ByVal col2 As Integer, ByVal row2 As Integer)
        Me.owner = owner
        Me.Col1 = col1 : Me.Row1 = row1 : Me.Col2 = col2 : Me.Row2 = row2
    End Sub

    ''' <summary>The cell at (col, row); created when create is True, else Nothing where none is.</summary>
    Friend Function GetCell(ByVal col As Integer, ByVal row As Integer, ByVal create As Boolean) As ICell
        Dim sh As ISheet = owner.GetSheet(owner.SheetNo)
        If sh Is Nothing Then Return Nothing
        If col < 0 OrElse row < 0 OrElse col > 255 OrElse row > 65535 Then
            owner.Fail(5, "cell (" & col & ", " & row & ") is outside the sheet")
            Return Nothing
        End If
        Dim r As IRow = sh.GetRow(row)
        If r Is Nothing Then
            If Not create Then Return Nothing
            r = sh.CreateRow(row)
        End If
        Dim c As ICell = r.GetCell(col)
        If c Is Nothing AndAlso create Then c = r.CreateCell(col)
        Return c
    End Function

    ''' <summary>Text of the first cell as shown; setting writes the text to every cell.</summary>
    Public Property Str As String
        Get
            Dim c As ICell = GetCell(Col1, Row1, False)
            If c Is Nothing Then Return ""
            Return owner.FormatCell(c)
        End Get
        Set(ByVal value As String)
            For r As Integer = Row1 To Row2
                For col As Integer = Col1 To Col2
                    Dim c As ICell = GetCell(col, r, True)
                    If c IsNot Nothing Then c.SetCellValue(If(value, ""))
                Next
            Next
        End Set
    End Property

    ''' <summary>Number of the first cell (0 when blank or not a number); setting writes the number to every cell.</summary>
    Public Property [Long] As Integer
        Get
            Dim c As ICell = GetCell(Col1, Row1, False)
            If c Is Nothing Then Return 0
            Dim type As CellType = If(c.CellType = CellType.Formula, c.CachedFormulaResultType, c.CellType)
            If type = CellType.Numeric Then Return CInt(Math.Round(c.NumericCellValue))
            Dim n As Integer
            If type = CellType.String AndAlso Integer.TryParse(c.StringCellValue.Trim(), n) Then Return n
            Return 0
        End Get
        Set(ByVal value As Integer)
            For r As Integer = Row1 To Row2
                For col As Integer = Col1 To Col2
                    Dim c As ICell = GetCell(col, r, True)
                    If c IsNot Nothing Then c.SetCellValue(CDbl(value))
                Next
            Next
        End Set
    End Property

    ''' <summary>Takes the range's values, formats and row heights for Paste.</summary>
    Public Sub Copy()
        Dim cells(Row2 - Row1, Col2 - Col1) As ClipCell
        Dim heights(Row2 - Row1) As Short
        Dim sh As ISheet = owner.GetSheet(owner.SheetNo)
        If sh Is Nothing Then Return
        For r As Integer = Row1 To Row2
            heights(r - Row1) = If(sh.GetRow(r) Is Nothing, sh.DefaultRowHeight, sh.GetRow(r).Height)
            For col As Integer = Col1 To Col2
                Dim c As ICell = GetCell(col, r, False)
                If c IsNot Nothing Then cells(r - Row1, col - Col1) = New ClipCell(c)
            Next
        Next
        owner.ClipCells = cells
        owner.ClipHeights = heights
    End Sub

    ''' <summary>Writes what Copy took with its top left cell here.</summary>
    Public Sub Paste()
        If owner.ClipCells Is Nothing Then Return
        Dim sh As ISheet = owner.GetSheet(owner.SheetNo)
        If sh Is Nothing Then Return
        For r As Integer = 0 To owner.ClipCells.GetUpperBound(0)
            For col As Integer = 0 To owner.ClipCells.GetUpperBound(1)
                Dim src As ClipCell = owner.ClipCells(r, col)
                If src Is Nothing Then
                    Dim old As ICell = GetCell(Col1 + col, Row1 + r, False)
                    If old IsNot Nothing Then old.Row.RemoveCell(old)
                    Continue For
                End If
                Dim c As ICell = GetCell(Col1 + col, Row1 + r, True)
                If c Is Nothing Then Return
                c.CellStyle = src.Style
                Select Case src.Type
                    Case CellType.Numeric : c.SetCellValue(src.Number)
                    Case CellType.String : c.SetCellValue(src.Text)
                    Case CellType.Boolean : c.SetCellValue(src.Bool)
                    Case CellType.Formula : c.SetCellFormula(src.Text)
                    Case Else : c.SetBlank()
                End Select
            Next
            sh.GetRow(Row1 + r).Height = owner.ClipHeights(r)
        Next
    End Sub

    Public ReadOnly Property Attr As XlsAttr
        Get
            Return New XlsAttr(Me)
        End Get
    End Property

    ''' <summary>Sets one border of the cell, keeping the rest of its format.</summary>
    Friend Sub SetBorder(ByVal col As Integer, ByVal row As Integer, ByVal edge As String, ByVal style As xlLineStyle)
        Dim c As ICell = GetCell(col, row, True)
        If c IsNot Nothing Then CellUtil.SetCellStyleProperty(c, edge, If(style = xlLineStyle.xlLineNone, BorderStyle.None, BorderStyle.Thin))
    End Sub
End Class

''' <summary>A copied cell: its value, taken when copied, and its format.</summary>
Friend Class ClipCell
    Public ReadOnly Type As CellType
    Public ReadOnly Text As String
    Public ReadOnly Number As Double
    Public ReadOnly Bool As Boolean
    Public ReadOnly Style As ICellStyle

    Public Sub New(ByVal c As ICell)
        Type = c.CellType
        Style = c.CellStyle
        Select Case Type
            Case CellType.Numeric : Number = c.NumericCellValue
            Case CellType.String : Text = c.StringCellValue
            Case CellType.Boolean : Bool = c.BooleanCellValue
            Case CellType.Formula : Text = c.CellFormula
        End Select
    End Sub
End Class

''' <summary>Ruled lines along the edges of a range.</summary>
Public Class XlsAttr
    Private ReadOnly range As XlsRange

    Friend Sub New(ByVal range As XlsRange)
        Me.range = range
    End Sub

    Public WriteOnly Property LineTop As xlLineStyle
        Set(ByVal value As xlLineStyle)
            For col As Integer = range.Col1 To range.Col2
                range.SetBorder(col, range.Row1, CellUtil.BORDER_TOP, value)
            Next
        End Set
    End Property

    Public WriteOnly Property LineBottom As xlLineStyle
        Set(ByVal value As xlLineStyle)
            For col As Integer = range.Col1 To range.Col2
                range.SetBorder(col, range.Row2, CellUtil.BORDER_BOTTOM, value)
            Next
        End Set
    End Property

    Public WriteOnly Property LineLeft As xlLineStyle
        Set(ByVal value As xlLineStyle)
            For row As Integer = range.Row1 To range.Row2
                range.SetBorder(range.Col1, row, CellUtil.BORDER_LEFT, value)
            Next
        End Set
    End Property

    Public WriteOnly Property LineRight As xlLineStyle
        Set(ByVal value As xlLineStyle)
            For row As Integer = range.Row1 To range.Row2
                range.SetBorder(range.Col2, row, CellUtil.BORDER_RIGHT, value)
            Next
        End Set
    End Property
End Class

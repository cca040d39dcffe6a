' Stands in for Microsoft Excel, which this machine has not: Daisy's CreateObject("Excel.Application")
' makes this class. It reads and writes real .xls workbooks through NPOI, with only the members that
' Daisy calls (late bound).

<System.Runtime.InteropServices.ProgId("Excel.Application")>
Public Class Application
    Public DisplayAlerts As Boolean = True
    Private ReadOnly books As New Workbooks
    Private quitted As Boolean

    ''' <summary>Once the application has quit it takes no more calls.</summary>
    Public ReadOnly Property Workbooks As Workbooks
        Get
            If quitted Then Throw New InvalidOperationException("Excel has quit")
            Return books
        End Get
    End Property

    ''' <summary>The sheets of the active workbook, the last one opened that is still open.</summary>
    Public ReadOnly Property Worksheets(ByVal index As Object) As Worksheet
        Get
            Return Workbooks.Active.Sheet(index)
        End Get
    End Property

    ''' <summary>Closes every workbook without saving and ends the application.</summary>
    Public Sub Quit()
        Workbooks.Close()
        quitted = True
    End Sub
End Class

Public Class Workbooks
    Implements IEnumerable
    Private ReadOnly books As New List(Of Workbook)

    Public Sub Open(ByVal path As String)
        books.Add(New Workbook(Me, path))
    End Sub

    Public Sub Close()
        books.Clear()
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As Workbook
        Get
            Return books(index - 1)
        End Get
    End Property

    Friend ReadOnly Property Active As Workbook
        Get
            Return books(books.Count - 1)
        End Get
    End Property

    Friend Sub Remove(ByVal book As Workbook)
        books.Remove(book)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return books.ToList().GetEnumerator()
    End Function
End Class

Public Class Workbook
    Private ReadOnly owner As Workbooks
    Private ReadOnly path As String
    Private ReadOnly book As NPOI.HSSF.UserModel.HSSFWorkbook
    Private ReadOnly styles As New Dictionary(Of String, ICellStyle)

    Friend Sub New(ByVal owner As Workbooks, ByVal path As String)
        Me.owner = owner
        Me.path = path
        Using stream = File.OpenRead(path)
            book = New NPOI.HSSF.UserModel.HSSFWorkbook(stream)
        End Using
    End Sub

    Public Sub Save()
        Using stream = File.Create(path)
            book.Write(stream)
        End Using
    End Sub

    Public Sub Close()
        owner.Remove(Me)
    End Sub

    Friend Function Sheet(ByVal index As Object) As Worksheet
        If TypeOf index Is String Then Return New Worksheet(Me, book.GetSheet(index))
        Return New Worksheet(Me, book.GetSheetAt(index - 1))
    End Function

    ''' <summary>One cell style for each date format, shared by the workbook's cells.</summary>
    Friend Function DateStyle(ByVal format As String) As ICellStyle
        If Not styles.ContainsKey(format) Then
            styles(format) = book.CreateCellStyle()
            styles(format).DataFormat = book.CreateDataFormat().GetFormat(format)
        End If
        Return styles(format)
    End Function
End Class

Public Class Worksheet
    Friend ReadOnly Book As Workbook
    Friend ReadOnly Sheet As ISheet

    Friend Sub New(ByVal book As Workbook, ByVal sheet As ISheet)
        Me.Book = book
        Me.Sheet = sheet
    End Sub

    ''' <summary>Rows 1 to the last used row.</summary>
    Public ReadOnly Property UsedRange As Range
        Get
            Return New Range(Sheet.LastRowNum + 1)
        End Get
    End Property

    Public Property Cells(ByVal row As Integer, ByVal col As Integer) As Object
        Get
            Return New Cell(Me, row, col)
        End Get
        Set(ByVal value As Object)
            Dim c As New Cell(Me, row, col)
            c.Value = value
        End Set
    End Property
End Class

''' <summary>A range of whole rows: its Rows are itself.</summary>
Public Class Range
    Public ReadOnly Count As Integer

    Friend Sub New(ByVal count As Integer)
        Me.Count = count
    End Sub

    Public ReadOnly Property Rows As Range
        Get
            Return Me
        End Get
    End Property
End Class

Public Class Cell
    Private ReadOnly owner As Worksheet
    Private ReadOnly row, col As Integer

    Friend Sub New(ByVal owner As Worksheet, ByVal row As Integer, ByVal col As Integer)
        Me.owner = owner
        Me.row = row
        Me.col = col
    End Sub

    ''' <summary>Text as String, numbers as Double, date-formatted numbers as Date, empty as Nothing.</summary>
    Public Property Value As Object
        Get
            Dim c = owner.Sheet.GetRow(row - 1)?.GetCell(col - 1)
            If c Is Nothing Then Return Nothing
            Select Case c.CellType
                Case CellType.String
                    Return c.StringCellValue
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(c) Then Return Date.FromOADate(c.NumericCellValue)
                    Return c.NumericCellValue
            End Select
            Return Nothing
        End Get
        Set(ByVal value As Object)
            Dim r = If(owner.Sheet.GetRow(row - 1), owner.Sheet.CreateRow(row - 1))
            Dim c = If(r.GetCell(col - 1), r.CreateCell(col - 1))
            If TypeOf value Is Date Then
                ' A time of day alone (VB's TimeOfDay) has no date part and gets a time format.
                Dim serial As Double = CDate(value).ToOADate()
                c.SetCellValue(serial)
                c.CellStyle = owner.Book.DateStyle(If(serial < 1, "h:mm:ss", "d/m/yyyy"))
            ElseIf TypeOf value Is String Then
                c.SetCellValue(CStr(value))
            ElseIf value Is Nothing Then
                c.SetCellType(CellType.Blank)
            Else
                c.SetCellValue(CDbl(value))
            End If
        End Set
    End Property
End Class

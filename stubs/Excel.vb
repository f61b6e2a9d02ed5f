' Stand-in for Excel and its interop assembly, which cannot run or be had here: an in-memory
' workbook with only the members the add-in calls, and what the example needs to start it and print
' a sheet. No formulas, formats or files; protection and Locked are kept to be read back, not
' enforced.
Imports System.Globalization
Imports System.Text
Imports AddinExpress.MSO

Namespace Microsoft.Office.Interop.Excel

    Public Interface _Application
        Property DisplayAlerts As Boolean
        Property StatusBar As Object
        Property ScreenUpdating As Boolean
        ReadOnly Property ActiveWorkbook As Workbook
        ReadOnly Property ActiveSheet As Object
    End Interface

    ''' <summary>
    ''' A new application holds one workbook with one empty worksheet, and loads the add-ins
    ''' registered through ADXRegister: it creates each and connects it to itself.
    ''' </summary>
    Public Class Application
        Implements _Application

        Private ReadOnly Book As New Workbook

        Public Property DisplayAlerts As Boolean = True Implements _Application.DisplayAlerts
        Public Property StatusBar As Object = False Implements _Application.StatusBar
        Public Property ScreenUpdating As Boolean = True Implements _Application.ScreenUpdating

        Public Sub New()
            For Each AddinType As Type In ADXAddinModule.Registered
                CType(Activator.CreateInstance(AddinType), ADXAddinModule).Connect(Me)
            Next
        End Sub

        Public ReadOnly Property ActiveWorkbook As Workbook Implements _Application.ActiveWorkbook
            Get
                Return Book
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object Implements _Application.ActiveSheet
            Get
                Return Book.ActiveSheet
            End Get
        End Property

    End Class

    Public Class Workbook

        Public ReadOnly Property Worksheets As Sheets
        Friend ActiveSheet As Worksheet

        Public Sub New()
            Worksheets = New Sheets(Me)
            Worksheets.Add()
        End Sub

        ''' <summary>
        ''' Excel hands the address to the browser; this writes it out and opens nothing.
        ''' </summary>
        Public Sub FollowHyperlink(ByVal Address As String, Optional ByVal SubAddress As Object = Nothing, Optional ByVal NewWindow As Object = False, Optional ByVal AddHistory As Object = Nothing)
            Console.WriteLine("Hyperlink followed: " & Address & ", new window: " & CBool(NewWindow))
        End Sub

    End Class

    Public Class Sheets

        Private ReadOnly Book As Workbook
        Friend ReadOnly List As New List(Of Worksheet)
        Private Created As Integer

        Friend Sub New(ByVal Book As Workbook)
            Me.Book = Book
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>
        ''' By 1-based index or by name; an unknown name throws, as in Excel.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
            Get
                If TypeOf Index Is String Then
                    Dim Found As Worksheet = List.Find(Function(Sheet) Sheet.Name = Index)
                    If Found Is Nothing Then Throw New ArgumentException("No sheet is named " & Index)
                    Return Found
                End If
                Return List(Index - 1)
            End Get
        End Property

        ''' <summary>
        ''' The new worksheet goes after After, else before Before or the active sheet, and becomes
        ''' the active sheet.
        ''' </summary>
        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing) As Worksheet
            Created += 1
            Dim Sheet As New Worksheet(Book, "Sheet" & Created)
            If After IsNot Nothing Then
                List.Insert(List.IndexOf(After) + 1, Sheet)
            Else
                List.Insert(Math.Max(0, List.IndexOf(If(Before, Book.ActiveSheet))), Sheet)
            End If
            Book.ActiveSheet = Sheet
            Return Sheet
        End Function

    End Class

    Friend Class Cell
        Public Value As Object
        Public Locked As Boolean = True
        Public ReadOnly Font As New Font
    End Class

    Public Class Worksheet

        Private ReadOnly Book As Workbook
        Private ReadOnly Store As New Dictionary(Of Tuple(Of Integer, Integer), Cell)
        Public Property Name As String
        Public ProtectContents As Boolean

        Friend Sub New(ByVal Book As Workbook, ByVal Name As String)
            Me.Book = Book
            Me.Name = Name
        End Sub

        Friend Function CellAt(ByVal Row As Integer, ByVal Column As Integer) As Cell
            Dim Key As Tuple(Of Integer, Integer) = Tuple.Create(Row, Column)
            If Not Store.ContainsKey(Key) Then Store(Key) = New Cell
            Return Store(Key)
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, 1048576, 16384)
            End Get
        End Property

        ''' <summary>
        ''' An A1 address such as "B2", or two cells as corners.
        ''' </summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim First As Range = ToRange(Cell1)
                Dim Last As Range = If(Cell2 Is Nothing, First, ToRange(Cell2))
                Return New Range(Me, First.Row, First.Column, Last.LastRow, Last.LastColumn)
            End Get
        End Property

        Private Function ToRange(ByVal Cell As Object) As Range
            If TypeOf Cell Is Range Then Return Cell
            Dim Address As String = CStr(Cell).ToUpperInvariant()
            Dim Column, Letters As Integer
            While Char.IsLetter(Address(Letters))
                Column = Column * 26 + AscW(Address(Letters)) - AscW("A"c) + 1
                Letters += 1
            End While
            Dim Row As Integer = CInt(Address.Substring(Letters))
            Return New Range(Me, Row, Column, Row, Column)
        End Function

        Public Sub Protect(Optional ByVal Password As Object = Nothing)
            ProtectContents = True
        End Sub

        Public Sub [Select]()
            Book.ActiveSheet = Me
        End Sub

        Public Sub Delete()
            Dim Index As Integer = Book.Worksheets.List.IndexOf(Me)
            Book.Worksheets.List.RemoveAt(Index)
            If Book.ActiveSheet Is Me Then Book.ActiveSheet = Book.Worksheets.List(Math.Min(Index, Book.Worksheets.Count - 1))
        End Sub

        ''' <summary>
        ''' The filled cells from A1 to the last filled row and column, one row a line, cells
        ''' separated by tabs.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim Filled = Store.Where(Function(Pair) Pair.Value.Value IsNot Nothing).Select(Function(Pair) Pair.Key).ToList()
            Dim LastRow As Integer = Filled.Select(Function(Key) Key.Item1).DefaultIfEmpty().Max()
            Dim LastColumn As Integer = Filled.Select(Function(Key) Key.Item2).DefaultIfEmpty().Max()
            Dim Text As New StringBuilder
            For Row As Integer = 1 To LastRow
                For Column As Integer = 1 To LastColumn
                    If Column > 1 Then Text.Append(vbTab)
                    Text.Append(Convert.ToString(CellAt(Row, Column).Value, CultureInfo.InvariantCulture))
                Next
                Text.AppendLine()
            Next
            Return Text.ToString()
        End Function

    End Class

    Public Class Range

        Private ReadOnly Sheet As Worksheet
        Friend ReadOnly Row, Column, LastRow, LastColumn As Integer

        Friend Sub New(ByVal Sheet As Worksheet, ByVal Row As Integer, ByVal Column As Integer, ByVal LastRow As Integer, ByVal LastColumn As Integer)
            Me.Sheet = Sheet
            Me.Row = Row
            Me.Column = Column
            Me.LastRow = LastRow
            Me.LastColumn = LastColumn
        End Sub

        ''' <summary>
        ''' Counted from the range's first cell: reading gives that cell as a Range, and writing sets
        ''' its value.
        ''' </summary>
        Default Public Property Item(ByVal RowIndex As Object, ByVal ColumnIndex As Object) As Object
            Get
                Dim CellRow As Integer = Row + RowIndex - 1, CellColumn As Integer = Column + ColumnIndex - 1
                Return New Range(Sheet, CellRow, CellColumn, CellRow, CellColumn)
            End Get
            Set(ByVal value As Object)
                DirectCast(Item(RowIndex, ColumnIndex), Range).Value = value
            End Set
        End Property

        Public Property Value As Object
            Get
                Return Sheet.CellAt(Row, Column).Value
            End Get
            Set(ByVal value As Object)
                Sheet.CellAt(Row, Column).Value = value
            End Set
        End Property

        ''' <summary>
        ''' Set over every cell of the range, and read back from its first cell.
        ''' </summary>
        Public Property Locked As Object
            Get
                Return Sheet.CellAt(Row, Column).Locked
            End Get
            Set(ByVal value As Object)
                For CellRow As Integer = Row To LastRow
                    For CellColumn As Integer = Column To LastColumn
                        Sheet.CellAt(CellRow, CellColumn).Locked = value
                    Next
                Next
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return Sheet.CellAt(Row, Column).Font
            End Get
        End Property

    End Class

    Public Class Font
        Public Property Color As Object
    End Class

End Namespace

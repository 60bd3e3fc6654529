''' <summary>
''' Stand-in for Microsoft Excel's interop assembly. Excel is a host program that is not here, so
''' this holds only the members that reportOFI1 calls. A sheet keeps what is written to it and
''' reads it back; nothing is drawn, printed or shown.
''' </summary>
Public Class Application
    Public ReadOnly Property Workbooks As Workbooks
    Public Property Visible As Boolean
    Public Property ActiveSheet As Object

    Public Sub New()
        Workbooks = New Workbooks(Me)
    End Sub

    ''' <summary>
    ''' No Excel process runs behind the stand-in, so quitting only lets the active sheet go.
    ''' </summary>
    Public Sub Quit()
        ActiveSheet = Nothing
    End Sub
End Class

Public Class Workbooks
    Private ReadOnly app As Application

    Friend Sub New(ByVal app As Application)
        Me.app = app
    End Sub

    ''' <summary>
    ''' A new workbook has one sheet, which becomes the active sheet.
    ''' </summary>
    Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
        Dim book As New Workbook(app)
        app.ActiveSheet = book.Worksheets(1)
        Return book
    End Function
End Class

Public Class Workbook
    Private ReadOnly sheets As New List(Of Worksheet)

    Friend Sub New(ByVal app As Application)
        sheets.Add(New Worksheet(app, "Sheet1"))
    End Sub

    ''' <summary>
    ''' Sheets are counted from 1, as in Excel.
    ''' </summary>
    Public ReadOnly Property Worksheets(ByVal index As Integer) As Worksheet
        Get
            ' Only a number selects a sheet here, and an index out of range throws the list's
            ' ArgumentOutOfRangeException. Excel also accepts a sheet's name and raises a
            ' COMException instead.
            Return sheets(index - 1)
        End Get
    End Property
End Class

Public Class Worksheet
    ''' <summary>
    ''' Every written cell property, by row, column and property name.
    ''' </summary>
    Friend ReadOnly CellData As New Dictionary(Of String, Object)
    Friend ReadOnly ColumnWidths As New Dictionary(Of Integer, Object)
    Friend ReadOnly RowHeights As New Dictionary(Of Integer, Object)
    Friend Const LastColumn As Integer = 16384

    Public ReadOnly Property Application As Application
    Public Property Name As String
    Public ReadOnly Property PageSetup As New PageSetup

    Friend Sub New(ByVal app As Application, ByVal name As String)
        Application = app
        Me.Name = name
    End Sub

    ''' <summary>
    ''' Takes "B4" or "A4:I5", letters in either case.
    ''' </summary>
    Public Function Range(ByVal address As String) As Range
        Dim parts() As String = address.Split(":"c)
        Dim first() As Integer = ParseCell(parts(0))
        Dim last() As Integer = ParseCell(parts(parts.Length - 1))
        Return New Range(Me, first(0), first(1), last(0), last(1))
    End Function

    Public Function Cells(ByVal row As Integer, ByVal column As Integer) As Range
        Return New Range(Me, row, column, row, column)
    End Function

    ''' <summary>
    ''' Takes "1:5": whole rows, across every column of a sheet.
    ''' </summary>
    Public Function Rows(ByVal address As String) As Range
        Dim parts() As String = address.Split(":"c)
        Return New Range(Me, CInt(parts(0)), 1, CInt(parts(parts.Length - 1)), LastColumn)
    End Function

    Private Shared Function ParseCell(ByVal cell As String) As Integer()
        Dim column As Integer = 0
        Dim i As Integer = 0
        Do While i < cell.Length AndAlso Char.IsLetter(cell(i))
            column = column * 26 + (AscW(Char.ToUpperInvariant(cell(i))) - AscW("A"c) + 1)
            i += 1
        Loop
        Return New Integer() {CInt(cell.Substring(i)), column}
    End Function
End Class

Public Class Range
    Private ReadOnly sheet As Worksheet
    Private ReadOnly firstRow, firstColumn, lastRow, lastColumn As Integer

    Friend Sub New(ByVal sheet As Worksheet, ByVal firstRow As Integer, ByVal firstColumn As Integer, ByVal lastRow As Integer, ByVal lastColumn As Integer)
        Me.sheet = sheet
        Me.firstRow = firstRow
        Me.firstColumn = firstColumn
        Me.lastRow = lastRow
        Me.lastColumn = lastColumn
    End Sub

    ''' <summary>
    ''' A read gives the top left cell's value; a write goes to every cell of the range.
    ''' </summary>
    Friend Function Read(ByVal name As String) As Object
        ' Excel's Value on a range of several cells returns a two-dimensional array, and its
        ' format properties give Null when the cells differ. The stub gives only the top left
        ' cell's entry, or Nothing for a property never written, where Excel reports the cell's
        ' default (Font.Bold is False, for instance).
        Dim value As Object = Nothing
        sheet.CellData.TryGetValue(firstRow & "," & firstColumn & "," & name, value)
        Return value
    End Function

    Friend Sub Write(ByVal name As String, ByVal value As Object)
        For row As Integer = firstRow To lastRow
            For column As Integer = firstColumn To lastColumn
                sheet.CellData(row & "," & column & "," & name) = value
            Next
        Next
    End Sub

    Public Property Value As Object
        Get
            Return Read("Value")
        End Get
        Set(ByVal value As Object)
            Write("Value", value)
        End Set
    End Property

    Public Property MergeCells As Object
        Get
            Return Read("MergeCells")
        End Get
        Set(ByVal value As Object)
            Write("MergeCells", value)
        End Set
    End Property

    Public Property HorizontalAlignment As Object
        Get
            Return Read("HorizontalAlignment")
        End Get
        Set(ByVal value As Object)
            Write("HorizontalAlignment", value)
        End Set
    End Property

    Public Property WrapText As Object
        Get
            Return Read("WrapText")
        End Get
        Set(ByVal value As Object)
            Write("WrapText", value)
        End Set
    End Property

    Public Property NumberFormat As Object
        Get
            Return Read("NumberFormat")
        End Get
        Set(ByVal value As Object)
            Write("NumberFormat", value)
        End Set
    End Property

    ''' <summary>
    ''' A width belongs to whole columns, so the range's rows do not matter.
    ''' </summary>
    Public Property ColumnWidth As Object
        Get
            ' A column never sized gives Nothing here, where Excel reports the standard width.
            ' Excel also gives Null when the range's columns differ in width, while the stub
            ' returns the first column's width.
            Return If(sheet.ColumnWidths.ContainsKey(firstColumn), sheet.ColumnWidths(firstColumn), Nothing)
        End Get
        Set(ByVal value As Object)
            For column As Integer = firstColumn To lastColumn
                sheet.ColumnWidths(column) = value
            Next
        End Set
    End Property

    Public Property RowHeight As Object
        Get
            ' Likewise an unset row gives Nothing rather than Excel's default height, and rows of
            ' mixed heights give the first row's height rather than Null.
            Return If(sheet.RowHeights.ContainsKey(firstRow), sheet.RowHeights(firstRow), Nothing)
        End Get
        Set(ByVal value As Object)
            For row As Integer = firstRow To lastRow
                sheet.RowHeights(row) = value
            Next
        End Set
    End Property

    Public ReadOnly Property Font As New Font(Me)
    Public ReadOnly Property Interior As New Interior(Me)

    ''' <summary>
    ''' Records the border's line style and weight on the range's cells.
    ''' </summary>
    Public Function BorderAround(Optional ByVal LineStyle As Object = Nothing, Optional ByVal Weight As Object = Nothing) As Object
        Write("BorderAround.LineStyle", LineStyle)
        Write("BorderAround.Weight", Weight)
        Return True
    End Function

    ''' <summary>
    ''' Absolute address: "$1:$5" for whole rows, else "$A$4:$I$5" or "$B$4".
    ''' </summary>
    Public ReadOnly Property Address As String
        Get
            If firstColumn = 1 AndAlso lastColumn = Worksheet.LastColumn Then Return "$" & firstRow & ":$" & lastRow
            Dim first As String = "$" & ColumnName(firstColumn) & "$" & firstRow
            If firstRow = lastRow AndAlso firstColumn = lastColumn Then Return first
            Return first & ":$" & ColumnName(lastColumn) & "$" & lastRow
        End Get
    End Property

    Private Shared Function ColumnName(ByVal column As Integer) As String
        Dim name As String = ""
        Do While column > 0
            name = ChrW(AscW("A"c) + (column - 1) Mod 26) & name
            column = (column - 1) \ 26
        Loop
        Return name
    End Function
End Class

Public Class Font
    Private ReadOnly range As Range

    Friend Sub New(ByVal range As Range)
        Me.range = range
    End Sub

    Public Property Bold As Object
        Get
            Return range.Read("Font.Bold")
        End Get
        Set(ByVal value As Object)
            range.Write("Font.Bold", value)
        End Set
    End Property

    Public Property Italic As Object
        Get
            Return range.Read("Font.Italic")
        End Get
        Set(ByVal value As Object)
            range.Write("Font.Italic", value)
        End Set
    End Property

    Public Property Size As Object
        Get
            Return range.Read("Font.Size")
        End Get
        Set(ByVal value As Object)
            range.Write("Font.Size", value)
        End Set
    End Property

    Public Property Name As Object
        Get
            Return range.Read("Font.Name")
        End Get
        Set(ByVal value As Object)
            range.Write("Font.Name", value)
        End Set
    End Property
End Class

Public Class Interior
    Private ReadOnly range As Range

    Friend Sub New(ByVal range As Range)
        Me.range = range
    End Sub

    Public Property Color As Object
        Get
            Return range.Read("Interior.Color")
        End Get
        Set(ByVal value As Object)
            range.Write("Interior.Color", value)
        End Set
    End Property
End Class

Public Class PageSetup
    Public Property PrintTitleRows As String
    Public Property CenterHorizontally As Boolean
    Public Property LeftMargin As Double
    Public Property RightMargin As Double
    Public Property TopMargin As Double
    Public Property BottomMargin As Double
    Public Property Orientation As XlPageOrientation
    Public Property Zoom As Object
End Class

Public Enum XlPageOrientation
    xlLandscape = 2
End Enum

Public Enum XlBorderWeight
    xlThin = 2
End Enum

Public Enum XlRgbColor
    rgbLightBlue = 15128749
    rgbLavender = 16443110
End Enum

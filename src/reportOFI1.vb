' Fetches one report dataset from the OFI web service for a stored date and code, and lays its
' first table out as a formatted, printable sheet in a new visible Excel workbook. The constructor
' stores the request values and creates the service client. CreateReport calls the service, then
' passes the result to createExcelRptAK. createExcelRptAK switches the thread culture, adds a
' workbook and hands worksheet 1 to createSheet, which writes the titles, a two-row header, one
' row per data row and the page setup. On failure the Excel instance is quit and the error
' rethrown; CreateReport catches it and shows it in a message box.
Imports Excel = Microsoft.Office.Interop.Excel

Public Class reportOFI1
    Private uname As String
    Private pwd As String
    Private domain As String
    Private IKODNBRM As String
    Private datum As Date
    ''' <summary>
    ''' Public title text that createSheet writes into cell A1 as the report heading.
    ''' </summary>
    Public nazivIKODNBRM As String
    ''' <summary>
    ''' Created in the constructor and disposed by the Using block in CreateReport once
    ''' GetReportOFI1 returns.
    ''' </summary>
    Private proxy As OFIServiceReference.OFIServiceClient
    Public Sub New(ByVal _uname As String, ByVal _pwd As String, ByVal _domain As String, ByVal _IKODNBRM As String, ByVal _nazivIKODNBRM As String, _
                   ByVal _datum As Date)
        uname = _uname
        pwd = _pwd
        domain = _domain
        IKODNBRM = _IKODNBRM
        datum = _datum
        nazivIKODNBRM = _nazivIKODNBRM
        proxy = New OFIServiceReference.OFIServiceClient
    End Sub
    ''' <summary>
    ''' Any exception from the service call or from building the workbook ends here as a message
    ''' box, so nothing reaches the caller.
    ''' </summary>
    Public Function CreateReport() As String
        Try
            Dim ds As New DataSet
            ' Leaving this block disposes the client held since construction; the DataSet it
            ' returned stays usable afterwards.
            Using (proxy)
                ds = proxy.GetReportOFI1(datum, IKODNBRM, MainWindow.originator)
            End Using
            ' The stored field values are passed explicitly, and inside createExcelRptAK they
            ' shadow the fields of the same names.
            createExcelRptAK(ds, datum, IKODNBRM, nazivIKODNBRM)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' The workbook is built under the culture from MKDCultureInfo, and the caller's culture is put
    ''' back in Finally on both success and failure.
    ''' </summary>
    Public Sub createExcelRptAK(ByVal ds As DataSet, ByVal datum As Date, ByVal IKODNBRM As String, ByVal nazivIKODNBRM As String)
        Dim objApp As New Excel.Application()
        Dim objSht1 As Excel.Worksheet = Nothing
        Dim objBook As Excel.Workbook
        Dim objTemplate As Object = System.Reflection.Missing.Value
        Dim oldCI As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        Dim newCI As New MKDCultureInfo
        Dim startRow As Integer
        Try

            '' Change to Macedonian
            System.Threading.Thread.CurrentThread.CurrentCulture = newCI

            ' Passing Missing.Value as the template adds a default new workbook.
            objBook = objApp.Workbooks.Add(objTemplate)
            objSht1 = CType(objBook.Worksheets(1), Excel.Worksheet)

            startRow = 9
            ' Only the first table is rendered. With no tables the workbook is still shown, with
            ' an empty first sheet. startRow goes in as pocRed, but createSheet always starts data
            ' at row 6.
            If ds.Tables.Count > 0 Then Call createSheet(objApp, objSht1, ds.Tables(0), startRow)

            'Making Excel visible.
            objApp.Visible = True
        Catch ex As Exception
            ' The hidden Excel instance is closed before the error goes on.
            objApp.Quit()
            ' Throw ex keeps the exception type, so CreateReport's message box shows the original
            ' error text.
            Throw ex
        Finally
            ' Restoring here means a failed Excel call cannot leave the thread on the report
            ' culture.
            System.Threading.Thread.CurrentThread.CurrentCulture = oldCI
        End Try
    End Sub
    ''' <summary>
    ''' Layout: rows 1-2 hold merged bold titles, I3 holds the date, rows 4-5 hold the column
    ''' header, and data starts at row 6. Every write goes through excO.Application.ActiveSheet.
    ''' </summary>
    Public Sub createSheet(ByVal excAp As Excel.Application, ByVal excO As Excel.Worksheet, ByVal dt As DataTable, ByVal pocRed As Integer)
        excO.Application.ActiveSheet.Name = "OFI1_Obrazec"
        excO.Application.ActiveSheet.Range("A1:J1").Font.Bold = True
        excO.Application.ActiveSheet.Range("A1:J1").MergeCells = True

        excO.Application.ActiveSheet.Range("A2:J2").Font.Bold = True
        excO.Application.ActiveSheet.Range("A2:J2").MergeCells = True

        excO.Application.ActiveSheet.cells(1, 1).value = nazivIKODNBRM
        excO.Application.ActiveSheet.cells(2, 1).value = "ПРАШАЛНИК ЗА СТАТИСТИКА НА ОСТАНАТИ ФИНАСИСКИ ИНСТИТУЦИИ"


        ' The explicit dd.MM.yyyy pattern fixes the order and separators regardless of the culture
        ' set by createExcelRptAK.
        excO.Application.ActiveSheet.cells(3, 9).value = "за датум: " & datum.ToString("dd.MM.yyyy")


        excO.Application.ActiveSheet.Range("A4:A5").MergeCells = True
        excO.Application.ActiveSheet.Range("A4:A5").Font.Bold = True
        excO.Application.ActiveSheet.Range("A4:A5").Font.Italic = True
        excO.Application.ActiveSheet.cells(4, 1).value = "е_код"
        excO.Application.ActiveSheet.Range("A4:A5").BorderAround(, Excel.XlBorderWeight.xlThin)

        excO.Application.ActiveSheet.Range("B4:B5").MergeCells = True
        excO.Application.ActiveSheet.Range("B4:B5").Font.Bold = True
        excO.Application.ActiveSheet.Range("B4:B5").Font.Italic = True
        excO.Application.ActiveSheet.cells(4, 2).value = "Во илјади денари"
        excO.Application.ActiveSheet.Range("B4:B5").BorderAround(, Excel.XlBorderWeight.xlThin)

        excO.Application.ActiveSheet.Range("C4:C5").MergeCells = True
        excO.Application.ActiveSheet.Range("C4:C5").Font.Bold = True
        excO.Application.ActiveSheet.cells(4, 3).value = "Состојба на почеток на периодот"
        excO.Application.ActiveSheet.Range("C4:C5").BorderAround(, Excel.XlBorderWeight.xlThin)

        excO.Application.ActiveSheet.Range("D4:E4").MergeCells = True
        excO.Application.ActiveSheet.Range("D4:E4").Font.Bold = True
        excO.Application.ActiveSheet.cells(4, 4).value = "Трансакции"
        excO.Application.ActiveSheet.Range("D4:E4").BorderAround(, Excel.XlBorderWeight.xlThin)

        excO.Application.ActiveSheet.Range("F4:G4").MergeCells = True
        excO.Application.ActiveSheet.Range("F4:G4").Font.Bold = True
        excO.Application.ActiveSheet.cells(4, 6).value = "Ревалоризација"
        excO.Application.ActiveSheet.Range("F4:G4").BorderAround(, Excel.XlBorderWeight.xlThin)

        excO.Application.ActiveSheet.Range("H4:H5").MergeCells = True
        excO.Application.ActiveSheet.Range("H4:H5").Font.Bold = True
        excO.Application.ActiveSheet.cells(4, 8).value = "Останати промени"
        excO.Application.ActiveSheet.Range("H4:H5").BorderAround(, Excel.XlBorderWeight.xlThin)


        excO.Application.ActiveSheet.Range("I4:I5").MergeCells = True
        excO.Application.ActiveSheet.Range("I4:I5").Font.Bold = True
        excO.Application.ActiveSheet.cells(4, 9).value = "Состојба на крај на период (крајна состојба)"
        excO.Application.ActiveSheet.Range("I4:I5").BorderAround(, Excel.XlBorderWeight.xlThin)

        ' Row 5 subheadings for the two paired groups are set one size smaller (9) to fit the
        ' 45-point row height set below.
        excO.Application.ActiveSheet.cells(5, 4).value = "Стекнување со средства/обврски"
        excO.Application.ActiveSheet.cells(5, 4).BorderAround(, Excel.XlBorderWeight.xlThin)
        excO.Application.ActiveSheet.cells(5, 4).font.Size = 9
        excO.Application.ActiveSheet.cells(5, 5).value = "Намалување на средства/обврски"
        excO.Application.ActiveSheet.cells(5, 5).BorderAround(, Excel.XlBorderWeight.xlThin)
        excO.Application.ActiveSheet.cells(5, 5).font.Size = 9

        excO.Application.ActiveSheet.cells(5, 6).value = "Промени по основ на курсни разлики"
        excO.Application.ActiveSheet.cells(5, 6).BorderAround(, Excel.XlBorderWeight.xlThin)
        excO.Application.ActiveSheet.cells(5, 6).font.Size = 9
        excO.Application.ActiveSheet.cells(5, 7).value = "Промени по основ на разлики во цени"
        excO.Application.ActiveSheet.cells(5, 7).BorderAround(, Excel.XlBorderWeight.xlThin)
        excO.Application.ActiveSheet.cells(5, 7).font.Size = 9

        excO.Application.ActiveSheet.Range("A4:I5").HorizontalAlignment = 3

        excO.Application.ActiveSheet.Range("A6:A8").ColumnWidth = 9.43
        excO.Application.ActiveSheet.Range("B6:B8").ColumnWidth = 63.29
        excO.Application.ActiveSheet.Range("C6:C8").ColumnWidth = 11.86
        excO.Application.ActiveSheet.Range("D6:D8").ColumnWidth = 15.43
        excO.Application.ActiveSheet.Range("E6:E8").ColumnWidth = 15.43
        excO.Application.ActiveSheet.Range("F6:F8").ColumnWidth = 13.14
        excO.Application.ActiveSheet.Range("G6:G8").ColumnWidth = 14.14
        excO.Application.ActiveSheet.Range("H6:h8").ColumnWidth = 9.29
        excO.Application.ActiveSheet.Range("I6:I8").ColumnWidth = 16.86

        ' Row 4 stays a single text line while row 5 is tall enough for the wrapped subheadings.
        excO.Application.ActiveSheet.Range("A4:I4").RowHeight = 14.25

        excO.Application.ActiveSheet.Range("A5:I5").RowHeight = 45

        ' i is the sheet row and j the table row, so table row j lands on sheet row 6 + j. For a
        ' 3-row table, rows 6, 7 and 8 are filled and i ends at 9.
        Dim i As Short = 6
        For j As Integer = 0 To dt.Rows.Count - 1

            ' Table columns 0 to 8 map in order to sheet columns A to I, each written as the
            ' item's ToString text. Column 9 is not written and only drives the row colouring
            ' below.
            excO.Application.ActiveSheet.cells(i, 1).value = dt.Rows(j).Item(0).ToString()
            excO.Application.ActiveSheet.cells(i, 1).BorderAround(, Excel.XlBorderWeight.xlThin)

            excO.Application.ActiveSheet.cells(i, 2).value = dt.Rows(j).Item(1).ToString()
            excO.Application.ActiveSheet.cells(i, 2).BorderAround(, Excel.XlBorderWeight.xlThin)
            ' Only column B wraps, so long row names grow the row height instead of spilling into
            ' column C.
            excO.Application.ActiveSheet.cells(i, 2).WrapText = True

            excO.Application.ActiveSheet.cells(i, 3).value = dt.Rows(j).Item(2).ToString()
            excO.Application.ActiveSheet.cells(i, 3).BorderAround(, Excel.XlBorderWeight.xlThin)

            excO.Application.ActiveSheet.cells(i, 4).value = dt.Rows(j).Item(3).ToString()
            excO.Application.ActiveSheet.cells(i, 4).BorderAround(, Excel.XlBorderWeight.xlThin)

            excO.Application.ActiveSheet.cells(i, 5).value = dt.Rows(j).Item(4).ToString()
            excO.Application.ActiveSheet.cells(i, 5).BorderAround(, Excel.XlBorderWeight.xlThin)

            excO.Application.ActiveSheet.cells(i, 6).value = dt.Rows(j).Item(5).ToString()
            excO.Application.ActiveSheet.cells(i, 6).BorderAround(, Excel.XlBorderWeight.xlThin)

            excO.Application.ActiveSheet.cells(i, 7).value = dt.Rows(j).Item(6).ToString()
            excO.Application.ActiveSheet.cells(i, 7).BorderAround(, Excel.XlBorderWeight.xlThin)

            excO.Application.ActiveSheet.cells(i, 8).value = dt.Rows(j).Item(7).ToString()
            excO.Application.ActiveSheet.cells(i, 8).BorderAround(, Excel.XlBorderWeight.xlThin)

            excO.Application.ActiveSheet.cells(i, 9).value = dt.Rows(j).Item(8).ToString()
            excO.Application.ActiveSheet.cells(i, 9).BorderAround(, Excel.XlBorderWeight.xlThin)

            ' Column 10 is a row-type flag: "1" gets a lavender fill, any other value a light blue
            ' fill and bold code and name.
            If dt.Rows(j).Item(9) = "1" Then
                ' The fill spans A to I, matching the bordered data columns.
                excO.Application.ActiveSheet.Range("A" & i & ":I" & i).Interior.color = Excel.XlRgbColor.rgbLavender
            Else
                excO.Application.ActiveSheet.Range("A" & i & ":I" & i).Interior.color = Excel.XlRgbColor.rgbLightBlue
                excO.Application.ActiveSheet.Range("A" & i & ":B" & i).Font.Bold = True
            End If


            i += 1
        Next

        ' Repeats the title and header rows 1-5 at the top of every printed page.
        excO.Application.ActiveSheet.PageSetup.PrintTitleRows = excO.Application.ActiveSheet.Rows("1:5").Address
        excO.Application.ActiveSheet.PageSetup.CenterHorizontally = True
        excO.Application.ActiveSheet.PageSetup.LeftMargin = 4.3
        excO.Application.ActiveSheet.PageSetup.RightMargin = 4.3
        excO.Application.ActiveSheet.PageSetup.TopMargin = 5.58
        excO.Application.ActiveSheet.PageSetup.BottomMargin = 5.58

        ' Wrapping is applied after the widths are fixed, so the long header texts in rows 4-5
        ' break inside their columns.
        excO.Application.ActiveSheet.Range("A4:I5").WrapText = True

        ' Because i ends one past the last data row, these ranges reach one extra row. For 3 data
        ' rows they run to row 9; for an empty table they run to row 6.
        excO.Application.ActiveSheet.Range("A1:I" & i).Font.Name = "Tahoma"
        ' The thousands-separator format covers only the numeric columns C to I, leaving the code
        ' and name columns unformatted.
        excO.Application.ActiveSheet.Range("C6:I" & i).NumberFormat = "#,##0"
        excO.Application.ActiveSheet.Range("A1:I" & i).Font.Size = 10
        ' Landscape orientation at 80% zoom fits the nine columns, about 190 width units in total,
        ' across the page together with the narrow margins set above.
        excO.Application.ActiveSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
        excO.Application.ActiveSheet.PageSetup.Zoom = 80

    End Sub
End Class

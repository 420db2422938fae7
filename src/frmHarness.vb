' A Windows Forms harness that turns a crosstab request XML document into a SQL Server query of
' order amounts, grouped by row item and time period, and renders the result as a grid, a list and
' a response XML document. Each control handler edits the request string by exact text replacement
' and mirrors the new value into a class field. TimeSeriesReport instead loads those same fields
' from a request document. WriteOrdersQuery and GenerateReport read only the shared fields (start
' date, interval, column count, row kind and totals flags), so the fields must be set before
' either is called. A separate button sends the request to a web service proxy and shows its reply
' and elapsed time beside the local query time.
Option Explicit On 

Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports VB = Microsoft.VisualBasic
Imports IXVERAReports = CT_Harness.IXVERAReports

Public Class frmHarness

    ''' <summary>
    ''' The combo items are added in the order that cboInterval_SelectedIndexChanged expects for its
    ''' index cases: 0 Quarter, 1 Month, 2 Week, 3 Day.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Initialize defaults
        cboInterval.Items.Add("Quarter")
        cboInterval.Items.Add("Month")
        cboInterval.Items.Add("Week")
        cboInterval.Items.Add("Day")
        cboInterval.SelectedIndex = 0

        ' The element order here must match the sequence that TimeSeriesReport reads. The handlers
        ' later find values by exact substrings such as "<interval>Quarter</interval>", so the
        ' tags must stay on single lines with no spaces inside them.
        strXML = "<crosstab xmlns='http://miralix.ws/services/crosstabs/request' >" _
               & strCrLf & "   <title>2001 Quarterly Orders by State</title>" _
               & strCrLf & "   <timeseries> " _
               & strCrLf & "      <datatable>Orders</datatable>" _
               & strCrLf & "      <rowsby>State</rowsby>" _
               & strCrLf & "      <startdate>1/1/2001</startdate>" _
               & strCrLf & "      <starttime>00:00:00AM</starttime>" _
               & strCrLf & "      <interval>Quarter</interval>" _
               & strCrLf & "      <datacolumns>4</datacolumns>" _
               & strCrLf & "      <count>No</count>" _
               & strCrLf & "      <avgvalue>No</avgvalue>" _
               & strCrLf & "      <rowtotals>Yes</rowtotals>" _
               & strCrLf & "      <coltotals>Yes</coltotals>" _
               & strCrLf & "      <nulltozero>Yes</nulltozero>" _
               & strCrLf & "      <format>XML</format>" _
               & strCrLf & "   </timeseries>" _
               & strCrLf & "</crosstab>"
        ' The fields are seeded from the controls so that the first Replace in each handler
        ' matches the text now in strXML.
        txtDoc.Text = strXML
        strTitle = txtTitle.Text
        strInterval = cboInterval.Items(0).ToString
        strDataCols = updDataCols.Value.ToString
        strStartDate = txtStartDate.Text
    End Sub

#Region " Declarations "

    'Constants and variables
    Private strXML As String                ' XML Request Document
    ''' <summary>
    ''' Used for every line break in the request, response and SQL strings.
    ''' </summary>
    Private strCrLf As String = vbCrLf      ' carriage return/linefeed constant
    Private strTitle As String = "2001 Quarterly Orders by State"   ' report title
    Private blnNullToZero As Boolean = True
    Private blnRowTotals As Boolean = True
    Private blnColTotals As Boolean = True

    ''' <summary>
    ''' Holds the VB Timer reading in seconds at the start of a run, and then the elapsed seconds
    ''' that are displayed.
    ''' </summary>
    Private dblTimer As Double
    ''' <summary>
    ''' These public values form the connection string in GenerateReport.
    ''' </summary>
    Public ServerName As String = "(local)"
    Public UserName As String = "CustUser"
    Public Password As String = "<password>"

    ' Request Document Timeseries Element
    Private strStartDate As String = "1/1/2001"
    ''' <summary>
    ''' The parsed form of strStartDate. The query's end date and the grid's column headers are
    ''' counted from it.
    ''' </summary>
    Private datStartDate As Date = #1/1/2001#
    Private strStartTime As String = "00:00:00 AM"
    Private strInterval As String = "Quarter"
    ''' <summary>
    ''' The interval adjective currently in the title. The interval handler swaps it in both strXML
    ''' and txtTitle.
    ''' </summary>
    Private strTitleInt As String = "Quarterly"
    ''' <summary>
    ''' The number of period columns, kept as text and converted with CInt wherever it is used.
    ''' </summary>
    Private strDataCols As String = "4"
    ''' <summary>
    ''' The SQL built by the query button and later run by the execute button.
    ''' </summary>
    Private strQuery As String
    ''' <summary>
    ''' True groups the rows by State. False groups them by the first four characters of SKU.
    ''' </summary>
    Private blnStates As Boolean = True

#End Region

#Region " Main Entry Point "

    ''' <summary>
    ''' STAThread gives the UI thread the single-threaded apartment that Windows Forms needs.
    ''' </summary>
    <STAThread()> Shared Sub Main()
        Application.Run(New frmHarness())
    End Sub

#End Region

#Region " Methods and Functions for Class Modularity "

    ' Wrapper function for calling proxy class
    Function TimeSeriesReport(ByVal RequestDoc As String) As String
        ' Declare local variables
        Dim strReader As IO.StringReader = Nothing
        Dim xmlReader As XmlTextReader = Nothing
        Dim strReport As String
        Dim strSQL As String

        'use the reader to obtain report parameters from the request doc
        Try
            ' Initialize document reader for request document
            strReader = New IO.StringReader(RequestDoc)
            ' The reader walks the string sequentially, so each parameter is taken in document
            ' order. The fields it sets are the same ones the form's handlers maintain, so a call
            ' replaces the form's current parameters.
            xmlReader = New XmlTextReader(strReader)

            With xmlReader
                ' Traverse XML
                .MoveToContent()
                ' The reader expects the elements in exactly this order; ReadElementString skips
                ' whitespace before each one. An element that is out of order or missing raises an
                ' exception that is passed on to the caller, and no report is built.
                .Read()
                strTitle = .ReadElementString("title")
                ' These two reads move past the whitespace after the title and the timeseries
                ' start tag, so the next ReadElementString sees the first child of timeseries.
                .Read()
                .Read()

                ' The datatable, count and avgvalue elements are read only to advance the reader,
                ' and their values are discarded.
                .ReadElementString("datatable")
                ' Only the exact text "State" selects states. Any other value, including "state",
                ' selects categories.
                If .ReadElementString("rowsby") = "State" Then
                    blnStates = True
                Else
                    blnStates = False
                End If
                strStartDate = .ReadElementString("startdate")
                ' CDate parses with the current culture. Text it cannot parse raises an exception
                ' before any query is built.
                datStartDate = CDate(strStartDate)
                strStartTime = .ReadElementString("starttime")
                ' This must be one of the four names that WriteOrdersQuery and GenerateReport
                ' match in their Select Case.
                strInterval = .ReadElementString("interval")
                strDataCols = .ReadElementString("datacolumns")
                .ReadElementString("count")
                .ReadElementString("avgvalue")
                ' These comparisons are case-sensitive, so only "Yes" turns an option on.
                If .ReadElementString("rowtotals") = "Yes" Then
                    blnRowTotals = True
                Else
                    blnRowTotals = False
                End If
                If .ReadElementString("coltotals") = "Yes" Then
                    blnColTotals = True
                Else
                    blnColTotals = False
                End If
                If .ReadElementString("nulltozero") = "Yes" Then
                    blnNullToZero = True
                Else
                    blnNullToZero = False
                End If
            End With

        Finally
            ' Clean up reader and XML connection objects
            strReader.Close()
            xmlReader.Close()
        End Try

        ' Generate report
        strSQL = WriteOrdersQuery()
        ' Both calls use the fields set above rather than any parameters, so they must follow the
        ' parse.
        strReport = GenerateReport(strSQL)

        Return strReport

    End Function

    ' Function to generate the SQL script
    Private Function WriteOrdersQuery() As String
        Dim strItem As String
        Dim strGroup As String
        Dim strOrder As String
        Dim strHeader As String
        Dim strSelect As String
        Dim strPeriod As String
        Dim strWhere As String
        Dim strSQL As String
        ' The query is assembled as separate SELECT, FROM, WHERE, GROUP BY and ORDER BY strings
        ' and joined at the end.
        Dim strItemID As String
        ' The end date is counted from datStartDate, the start date of the form or of the request
        ' document.
        Dim datEndDate As Date = datStartDate

        ' Write-in ending date
        strItemID = "DATEPART(year, OrderDate)"

        ' Create FROM clause
        strSQL = "FROM Customers INNER JOIN Orders " _
               & "ON Customers.CustID = Orders.CustID " _
               & "INNER JOIN LineItems " _
               & "ON Orders.OrderID = LineItems.OrderID "

        ' Create WHERE and GROUP BY clauses
        strWhere = "WHERE (OrderDate BETWEEN '" & Replace(strStartDate, "'", "''") & " " _
                 & Replace(strStartTime, "'", "''") & "' AND '"
        ' The WHERE clause is left open after AND. The end bound is appended once the interval
        ' case has computed it. Single quotes in the date and time are doubled so they stay inside
        ' the SQL literal.
        strGroup = "GROUP BY "
        strOrder = "ORDER BY "

        ' Create SELECT clause and compute header for SELECT clause
        strSelect = "SELECT TOP 100 PERCENT "
        ' Item values for rows
        If blnStates Then
            ' The same row expression goes into SELECT, GROUP BY and ORDER BY, as grouping
            ' requires for a column that is not aggregated.
            strItem = "State"
            strSelect = strSelect & strItem & ", "
        Else
            strItem = "SUBSTRING(SKU, 1, 4)"
            strSelect = strSelect & strItem & " AS Category, "
        End If
        strGroup = strGroup & strItem & ", "
        strOrder = strOrder & strItem & ", "

        ' Item values for columns
        Select Case strInterval
            ' Each case chooses a header expression whose text must equal the labels
            ' GenerateReport writes into row 0. It also pushes the end date forward by the number
            ' of columns. Quarter with 4 columns from 1/1/2001 gives 1/1/2002.
            Case "Quarter"
                strHeader = "DATENAME(year, OrderDate) + 'Q' + DATENAME(quarter, OrderDate)"
                strPeriod = "DATEPART(quarter, OrderDate)"
                datEndDate = datEndDate.AddMonths(3 * CInt(strDataCols))
            Case "Month"
                strHeader = "SUBSTRING(DATENAME(month, OrderDate), 1, 3) + ' ' + DATENAME(year, OrderDate)"
                strPeriod = "DATEPART(month, OrderDate)"
                datEndDate = datEndDate.AddMonths(CInt(strDataCols))
            Case "Week"
                strHeader = "DATENAME(year, OrderDate) + 'W' + DATENAME(week, OrderDate)"
                strPeriod = "DATEPART(week, OrderDate)"
                datEndDate = datEndDate.AddDays(7 * CInt(strDataCols))
            Case "Day"
                strHeader = "CAST(DATEPART(mm, OrderDate) AS varchar) + '/' + " _
                          & "CAST(DATEPART(dd, OrderDate) AS varchar) + '/' + " _
                          & "CAST(DATEPART(yy, OrderDate) AS varchar)"
                strPeriod = "DATEPART(dy, OrderDate)"
                datEndDate = datEndDate.AddDays(CInt(strDataCols))
        End Select
        ' Stepping back one second keeps BETWEEN from including the first instant of the next
        ' period. 1/1/2002 becomes 12/31/2001 11:59:59 PM.
        datEndDate = datEndDate.AddSeconds(-1)

        ' Finish GROUP BY and ORDER BY
        strGroup = strGroup & strPeriod & ", " & strItemID & ", " & strHeader & " "
        strOrder = strOrder & strPeriod & ", " & strItemID & ", " & strHeader & " "

        ' Complete SELECT, FROM, WHERE, GROUP BY and ORDER BY clauses
        strPeriod = strPeriod & " AS Period, " & strItemID & " AS Year "
        ' The result columns are ordered item, Header, Orders, Amount, Period, Year.
        ' GenerateReport reads ordinals 0, 1 and 3, so this order must not change.
        strSelect = strSelect & strHeader _
                  & " AS Header, COUNT(Orders.OrderID) AS Orders, " _
                  & "ROUND(SUM(Quantity * UnitPrice), 0) AS Amount, " & strPeriod
        ' With the quarterly example this appends '12/31/2001 11:59:59 PM' to close the BETWEEN
        ' range. The filter also drops line items whose Deleted flag is set.
        strWhere = strWhere & Format(datEndDate, "M/d/yyyy hh:mm:ss tt") & "') " _
                 & "AND LineItems.Deleted = 0 "
        strSQL = strSelect & strCrLf & strSQL & strCrLf & strWhere & strCrLf & strGroup _
               & strCrLf & strOrder

        Return strSQL

    End Function

    ' Populates array, calls function to execute script, and assembles XML report document
    Private Function GenerateReport(ByVal strSQL As String) As String
        ' Declare variables for SQL Server
        Dim conSQL As New SqlConnection
        Dim cmdSQL As SqlCommand
        Dim readSQL As SqlDataReader
        Dim strDR As String
        Dim strReportDoc As String
        Dim i As Integer
        Dim j As Integer
        Dim lngTotal As Integer

        ' Declare and dimension the reporting array
        dblTimer = VB.Timer
        ' Column headers are computed from this start date, independently of the SQL, and must
        ' produce identical strings for cells to match.
        Dim datTemp As Date = datStartDate
        Dim astrArray(,) As String

        ' Special case for states
        If blnStates Then
            ' The grid has rows 0 to 13 and columns 0 to N+1. Row 0 holds headers, rows 1 to 12
            ' hold a fixed list of items and row 13 holds totals. Column 0 holds labels, columns 1
            ' to N hold periods and column N+1 holds totals. With N = 4 that is 14 by 6 cells.
            ReDim astrArray(13, CInt(strDataCols) + 1)
            astrArray(0, 0) = "State"
            astrArray(1, 0) = "CO"
            astrArray(2, 0) = "IA"
            astrArray(3, 0) = "KS"
            astrArray(4, 0) = "MO"
            astrArray(5, 0) = "MT"
            astrArray(6, 0) = "ND"
            astrArray(7, 0) = "NE"
            astrArray(8, 0) = "NM"
            astrArray(9, 0) = "OK"
            astrArray(10, 0) = "SD"
            astrArray(11, 0) = "TX"
            astrArray(12, 0) = "WY"
            astrArray(13, 0) = "Totals"
            ' Case for categories
        Else
            ReDim astrArray(13, CInt(strDataCols) + 1)
            astrArray(0, 0) = "Category"
            astrArray(1, 0) = "AMPL"
            astrArray(2, 0) = "CAMC"
            astrArray(3, 0) = "CASD"
            astrArray(4, 0) = "CDPL"
            astrArray(5, 0) = "DVDP"
            astrArray(6, 0) = "RCVA"
            astrArray(7, 0) = "RCVH"
            astrArray(8, 0) = "SPKA"
            astrArray(9, 0) = "SPKB"
            astrArray(10, 0) = "SPKF"
            astrArray(11, 0) = "SPKS"
            astrArray(12, 0) = "TVRC"
            astrArray(13, 0) = "Totals"
        End If

        ' Populate column headers
        For j = 1 To CInt(strDataCols)
            Select Case strInterval
                Case "Quarter"
                    ' The quarter label must equal the SQL text DATENAME(year) + 'Q' +
                    ' DATENAME(quarter). Starting at 1/1/2001, j = 2 gives April and "2001Q2".
                    datTemp = datStartDate.AddMonths(3 * (j - 1))
                    ' A month's quarter: March gives (3 - 1) \ 3 + 1 = 1, and October gives
                    ' (10 - 1) \ 3 + 1 = 4.
                    astrArray(0, j) = datTemp.Year & "Q" & CStr(((datTemp.Month - 1) \ 3) + 1)
                Case "Month"
                    datTemp = datStartDate.AddMonths(j - 1)
                    ' Format "MMM" gives names such as "Jan", matching the first three letters of
                    ' DATENAME(month) when both use English month names.
                    astrArray(0, j) = Format(datTemp, "MMM") & " " & CStr(datTemp.Year)
                Case "Week"
                    datTemp = datStartDate.AddDays(7 * (j - 1))
                    ' A weekly run started on 12/31/2000, the date the interval handler sets for
                    ' Week, labels its first column "2001W1" instead of using that date's own
                    ' year.
                    If datStartDate = #12/31/2000# And j = 1 Then
                        astrArray(0, j) = "2001W1"
                    Else
                        ' The week number is DayOfYear \ 7 + 1. For 1/7/2001, DayOfYear is 7, so 7
                        ' \ 7 + 1 gives "2001W2".
                        astrArray(0, j) = datTemp.Year & "W" & CStr((datTemp.DayOfYear \ 7) + 1)
                    End If
                Case "Day"
                    datTemp = datStartDate.AddDays(j - 1)
                    astrArray(0, j) = Format(datTemp, "M/d/yyyy")
            End Select
        Next j
        astrArray(0, CInt(strDataCols) + 1) = "Totals"

        ' Fill rest of array with zeroes
        For i = 1 To UBound(astrArray, 1)
            ' Every cell starts as "0" so the totals loops can CInt each cell, including periods
            ' and items that have no orders.
            For j = 1 To UBound(astrArray, 2)
                astrArray(i, j) = "0"
            Next j
        Next i

        ' create and open the connection object
        With conSQL
            ' The database name is fixed. Server and login come from the public fields.
            .ConnectionString = "Data Source=" & ServerName & ";" _
                 & "Initial Catalog=IXVERA_Cust;" _
                 & "UID=" & UserName & ";" _
                 & "PWD=" & Password
            ' The connection is opened before the Try, so a failure to open raises without
            ' reaching the Finally.
            .Open()
        End With

        ' The connection is closed, with its reader, also when the query or reading a row fails.
        Try
            ' Create the command and result objects
            cmdSQL = conSQL.CreateCommand()

            'execute the SQL command against the connection object
            With cmdSQL
                .CommandType = CommandType.Text
                .CommandText = strSQL
                readSQL = .ExecuteReader
            End With

            ' populate the array object with values returned by the query
            With readSQL
                While .Read()
                    ' Set up for row positioning and look up and set row number
                    For i = 1 To UBound(astrArray, 1)
                        If readSQL.GetString(0) = astrArray(i, 0) Then Exit For
                    Next i
                    ' Set up for column positioning and look up and set column number
                    For j = 1 To UBound(astrArray, 2)
                        If readSQL.GetString(1) = astrArray(0, j) Then Exit For
                    Next j
                    ' Update cells if data is in usable time interval
                    If i < UBound(astrArray, 1) And j < UBound(astrArray, 2) Then
                        ' Only the rounded Amount at ordinal 3 is stored, converted to Int32. Rows
                        ' for items or periods outside the grid are not placed in it.
                        astrArray(i, j) = CStr(Convert.ToInt32(readSQL.GetDecimal(3)))
                    Else
                        strDR = readSQL.GetString(0) & ", " _
                              & readSQL.GetString(1) & ", " _
                              & CStr(readSQL.GetDecimal(3))
                    End If
                End While

                ' Clean up the SQL objects
                .Close()
            End With
        Finally
            ' Closing the connection here also covers the reader when a read throws before its own
            ' Close.
            conSQL.Close()
        End Try

        ' Compute row and column totals
        For i = 1 To UBound(astrArray, 1) - 1
            ' The row totals sum period columns 1 to N into column N+1, while every cell still
            ' holds a plain integer string.
            lngTotal = 0
            For j = 1 To UBound(astrArray, 2) - 1
                lngTotal += CInt(astrArray(i, j))
            Next j
            astrArray(i, UBound(astrArray, 2)) = CStr(lngTotal)
        Next i
        For j = 1 To UBound(astrArray, 2)
            ' The column totals sum rows 1 to 12 and include column N+1, so the bottom-right cell
            ' becomes the grand total.
            lngTotal = 0
            For i = 1 To UBound(astrArray, 1) - 1
                lngTotal += CInt(astrArray(i, j))
            Next i
            astrArray(UBound(astrArray, 1), j) = CStr(lngTotal)
        Next j

        ' Format array
        For i = 1 To UBound(astrArray, 1)
            For j = 1 To UBound(astrArray, 2)
                ' The first data row, the totals row and the totals column get a dollar sign, and
                ' the other cells get only digit grouping. For example, 12345 becomes "$12,345" or
                ' "12,345".
                If i = 1 Or i = UBound(astrArray, 1) Or j = UBound(astrArray, 2) Then
                    ' Format total amounts below
                    astrArray(i, j) = Format(CInt(astrArray(i, j)), "$#,##0")
                Else
                    ' Format orders below
                    astrArray(i, j) = Format(CInt(astrArray(i, j)), "#,##0")
                End If
            Next j
        Next i
        ' The list shows the formatted grid before it is written as XML.
        PopulateList(astrArray)

        ' Initialize variable for XML report document
        strReportDoc = "<crosstab xmlns='http://miralix.ws/services/crosstabs/response' >" _
                     & strCrLf

        ' Populate Header Element
        For i = 0 To UBound(astrArray, 1)
            ' When column totals are off, the totals row is left out of the response.
            If i = UBound(astrArray, 1) And Not blnColTotals Then Exit For
            ' Row 0 becomes the header element. The title is escaped, and ids look like
            ' hdr_col_2001Q1 with 1-based cells such as R1C2.
            If i = 0 Then
                strReportDoc = strReportDoc & "   <title>" _
                             & Security.SecurityElement.Escape(strTitle) & "</title>" & strCrLf _
                             & "   <header>" & strCrLf _
                             & Space(6) & "<row>" & strCrLf
                For j = 0 To UBound(astrArray, 2)
                    ' When row totals are off, the last column is left out of every row.
                    If j = UBound(astrArray, 2) And Not blnRowTotals Then Exit For
                    strDR = "id='hdr_col_" & astrArray(0, j) & "' " _
                          & "cell='R1C" & CStr(j + 1) & "'"
                    strReportDoc = strReportDoc & Space(9) _
                                 & "<col " & strDR & ">" & astrArray(i, j) _
                                 & "</col>" & strCrLf
                Next j
                strReportDoc = strReportDoc & Space(6) & "</row>" & strCrLf _
                             & "   </header>" & strCrLf
                ' Begin Data Element and nested Row Element
                strReportDoc = strReportDoc & "   <data>" & strCrLf
            Else
                strReportDoc = strReportDoc & Space(6) & "<row>" & strCrLf
                For j = 0 To UBound(astrArray, 2)
                    If j = UBound(astrArray, 2) And Not blnRowTotals Then Exit For
                    ' The totals row and totals column share the id "total". Other cells get ids
                    ' such as st_CO_2001Q1 with cell R2C2, or hdr_row_CO for the label column.
                    If i = UBound(astrArray, 1) Or j = UBound(astrArray, 2) Then
                        ' Column totals and final total
                        strDR = "id='total' " _
                              & "cell='R" & CStr(i + 1) & "C" & CStr(j + 1) & "'"
                    Else
                        If j > 0 Then
                            ' Normal rows
                            If blnStates Then
                                strDR = "id='st_"
                            Else
                                strDR = "id='cat_"
                            End If
                            strDR = strDR & astrArray(i, 0) _
                                  & "_" & astrArray(0, j)
                        Else
                            ' First element in row
                            strDR = "id='hdr_row_" & astrArray(i, 0)
                        End If
                        strDR = strDR & "' cell='R" & CStr(i + 1) _
                              & "C" & CStr(j + 1) & "'"
                    End If
                    ' When nulltozero is off, cells holding "0" or "$0" are written as empty col
                    ' elements.
                    If (astrArray(i, j) = "0" Or astrArray(i, j) = "$0") _
                       And Not blnNullToZero Then
                        strReportDoc = strReportDoc & Space(9) _
                                     & "<col " & strDR & "></col>" & strCrLf
                    Else
                        strReportDoc = strReportDoc & Space(9) _
                                     & "<col " & strDR & ">" & astrArray(i, j) _
                                     & "</col>" & strCrLf
                    End If
                Next j
                strReportDoc = strReportDoc & Space(6) & "</row>" & strCrLf
            End If
        Next i
        strReportDoc = strReportDoc & "   </data>" & strCrLf
        strReportDoc = strReportDoc & "</crosstab>"

        ' VB Timer counts seconds since midnight, so this difference is the time spent building
        ' the report.
        dblTimer = VB.Timer - dblTimer
        txtQueryTime.Text = Format(dblTimer, "0.0000")
        txtDoc.Text = strReportDoc

        Return strReportDoc

    End Function

    ''' <summary>
    ''' Each grid row becomes one list line, with its cells separated by three spaces.
    ''' </summary>
    Private Sub PopulateList(ByVal astrArray(,) As String)
        ' Populate list for testing purposes
        Dim i As Integer, j As Integer
        Dim strListLine As String
        Dim strList As String

        lstArray.Items.Clear()

        For i = 0 To UBound(astrArray, 1)
            strListLine = ""
            For j = 0 To UBound(astrArray, 2)
                strListLine = strListLine _
                            & astrArray(i, j) & "   "
            Next j
            lstArray.Items.Add(strListLine)
            strList = strList + strListLine + strCrLf
        Next i
    End Sub

#End Region

#Region " Control Event Handlers "

    ' Tests WSProxy DLL that was created from web service
    Private Sub cmdResponse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResponse.Click
        ' This path runs the report through the web service proxy with the current request,
        ' instead of querying locally.
        Dim wsReports As New IXVERAReports.ReportsWS
        Dim wsAuthenticate As New IXVERAReports.Authenticate

        dblTimer = VB.Timer

        With wsAuthenticate
            .ServerName = "(local)"
            .UserName = "CustUser"
            .Password = "<password>"
        End With

        wsReports.AuthenticateValue = wsAuthenticate
        ' The reply's bare LF line endings are turned into CRLF so the multiline TextBox shows
        ' separate lines.
        txtDoc.Text = Replace(wsReports.TimeSeriesReport(strXML), vbLf, strCrLf)
        dblTimer = VB.Timer - dblTimer
        txtWSTime.Text = Format(dblTimer, "0.0000")
    End Sub

    ' Restores XML across round trips to web service
    Private Sub cmdRequest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRequest.Click
        ' This puts the request back in the text box after it has shown SQL or a response.
        txtDoc.Text = strXML
    End Sub

    ' Develops and displays a SQL request based on document parameters
    Private Sub cmdQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdQuery.Click
        ' The query is built from the current fields and kept for the execute button. Every
        ' parameter handler disables that button again, so a stale query is not run.
        strQuery = WriteOrdersQuery()
        txtDoc.Text = strQuery
        cmdExecute.Enabled = True
    End Sub

    ' Executes SQL script stored as string
    Private Sub cmdExecute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExecute.Click
        ' The returned document is discarded because GenerateReport already shows it, along with
        ' the grid and the timing.
        GenerateReport(strQuery)
    End Sub

    ' Writes the cleartext XML document to a file
    ' and opens the file with Internet Explorer
    Private Sub txtDoc_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtDoc.MouseDown
        Dim strFileName As String
        Dim strExecFile As String
        Dim sw As IO.StreamWriter

        ' A right click saves the displayed document. Text that begins with "SELECT" is SQL and is
        ' skipped, and text containing "<data>" is saved as the response rather than the request.
        If e.Button = MouseButtons.Right Then
            ' Only do something if an XML document is present
            If Mid(txtDoc.Text, 1, 6) = "SELECT" Then
                ' Do nothing if a SQL script is present
            Else
                ' Set file name
                If InStr(txtDoc.Text, "<data>") > 0 Then
                    strFileName = Application.StartupPath & "\Response.xml"
                Else
                    strFileName = Application.StartupPath & "\Request.xml"
                End If
                ' Delete existing document, if any
                If IO.File.Exists(strFileName) Then
                    IO.File.Delete(strFileName)
                End If
                ' Write the file and close it
                sw = IO.File.CreateText(strFileName)
                sw.Write(txtDoc.Text)
                sw.Close()
                ' Launch Internet Explorer with file
                strExecFile = "\Program Files\Internet Explorer\iexplore.exe " & strFileName
                ' Shell starts the browser with the saved file path as its argument, maximized and
                ' with focus.
                Shell(strExecFile, AppWinStyle.MaximizedFocus)
            End If
        End If
    End Sub

    ' Modify the title in the XML Request Document
    Private Sub txtTitle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTitle.TextChanged
        ' The old title is found in its escaped form because that is how it sits in strXML. A
        ' title "A & B" is stored as "A &amp; B". strTitle must hold the title currently in the
        ' document for the match to succeed.
        strXML = Replace(strXML, "<title>" & Security.SecurityElement.Escape(strTitle) _
                      & "</title>", "<title>" & Security.SecurityElement.Escape(txtTitle.Text) _
                      & "</title>")
        strTitle = txtTitle.Text
        txtDoc.Text = strXML
        cmdExecute.Enabled = False
    End Sub

    ' Modify the start date in the XML Request Document
    Private Sub txtStartDate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStartDate.TextChanged
        ' Parse errors from a date that is only partly typed are swallowed, and the last valid
        ' date stays in effect.
        Try
            ' Be sure date is valid before attempting to format it
            If InStr(txtStartDate.Text, "//") = 0 Then
                Dim datTyped As Date = CDate(txtStartDate.Text)
                If datTyped.Month > 0 And datTyped.Day > 0 Then
                    ' Only dates from 1/1/2000 to 1/1/2005 inclusive reach the document and the
                    ' query.
                    If datTyped >= #1/1/2000# And datTyped <= #1/1/2005# Then
                        datStartDate = datTyped
                        ' The old start date is matched by the stored text. strStartDate is then
                        ' reformatted as M/d/yyyy so the next edit matches too. Typing
                        ' "01/05/2001" stores "1/5/2001".
                        strXML = Replace(strXML, "<startdate>" _
                                 & strStartDate & "</startdate>", "<startdate>" _
                                 & Format(datStartDate, "M/d/yyyy") & "</startdate>")
                        strStartDate = Format(datStartDate, "M/d/yyyy")
                        txtDoc.Text = strXML
                    End If
                End If
            End If
        Catch
        End Try
        ' The execute button is disabled even when the typed text was rejected.
        cmdExecute.Enabled = False
    End Sub

    ' Modify the interval and its title in the XML Request Document
    Private Sub cboInterval_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboInterval.SelectedIndexChanged
        ' Setting the text raises txtStartDate_TextChanged, which rewrites startdate in the
        ' request. The Week case below overrides it with 12/31/2000.
        txtStartDate.Text = "1/1/2001"
        Dim strTitleIntVal As String

        ' Maximum is set before Value so the new Value falls in range. Each change can raise
        ' updDataCols_ValueChanged, which rewrites datacolumns.
        With updDataCols
            Select Case cboInterval.SelectedIndex
                Case 0
                    .Maximum = 4
                    .Value = 4
                    strTitleIntVal = "Quarterly"
                Case 1
                    .Maximum = 12
                    .Value = 12
                    strTitleIntVal = "Monthly"
                Case 2
                    .Maximum = 52
                    .Value = 13
                    strTitleIntVal = "Weekly"
                    txtStartDate.Text = "12/31/2000"
                Case 3
                    .Maximum = 28
                    .Value = 7
                    strTitleIntVal = "Daily"
            End Select
        End With

        ' strInterval still holds the old name here, so the old element text is found. It is
        ' updated only afterwards.
        strXML = Replace(strXML, "<interval>" & strInterval & "</interval>", _
                    "<interval>" & cboInterval.SelectedItem.ToString & "</interval>")
        ' Every occurrence of the old adjective in the request is swapped. "2001 Quarterly Orders
        ' by State" becomes "2001 Monthly Orders by State". Because strXML changes first, the
        ' title handler raised by the next line finds nothing left to replace and only updates
        ' strTitle.
        strXML = Replace(strXML, strTitleInt, strTitleIntVal)
        txtTitle.Text = Replace(txtTitle.Text, strTitleInt, strTitleIntVal)
        strTitleInt = strTitleIntVal
        strInterval = cboInterval.SelectedItem.ToString
        txtDoc.Text = strXML
        cmdExecute.Enabled = False
    End Sub

    ' Modify the number of interval columns in the XML Request Document
    Private Sub updDataCols_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles updDataCols.ValueChanged
        ' The Decimal Value is concatenated as its text. Moving from 4 to 12 turns
        ' "<datacolumns>4</datacolumns>" into "<datacolumns>12</datacolumns>".
        strXML = Replace(strXML, "<datacolumns>" & strDataCols & "</datacolumns>", _
                  "<datacolumns>" & updDataCols.Value & "</datacolumns>")
        strDataCols = updDataCols.Value
        txtDoc.Text = strXML
        cmdExecute.Enabled = False
    End Sub

    ' Modify the categories/states rows in the XML Request Document
    Private Sub optStates_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optStates.CheckedChanged
        ' The title edit raises txtTitle_TextChanged, which carries "Orders by State" or "Orders
        ' by Category" into the request's title element.
        If optStates.Checked Then
            strXML = Replace(strXML, "<rowsby>Category</rowsby>", "<rowsby>State</rowsby>")
            txtTitle.Text = Replace(txtTitle.Text, "Category", "State")
            blnStates = True
        Else
            strXML = Replace(strXML, "<rowsby>State</rowsby>", "<rowsby>Category</rowsby>")
            txtTitle.Text = Replace(txtTitle.Text, "State", "Category")
            blnStates = False
        End If
        txtDoc.Text = strXML
        cmdExecute.Enabled = False
    End Sub

    ''' <summary>
    ''' This flag changes only which columns GenerateReport writes to the response. The totals are
    ''' still computed in the grid.
    ''' </summary>
    Private Sub chkRowTotals_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRowTotals.CheckedChanged
        If chkRowTotals.Checked Then
            strXML = Replace(strXML, "<rowtotals>No</rowtotals>", "<rowtotals>Yes</rowtotals>")
            blnRowTotals = True
        Else
            strXML = Replace(strXML, "<rowtotals>Yes</rowtotals>", "<rowtotals>No</rowtotals>")
            blnRowTotals = False
        End If
        txtDoc.Text = strXML
        cmdExecute.Enabled = False
    End Sub

    ''' <summary>
    ''' This flag changes only whether the totals row is written to the response.
    ''' </summary>
    Private Sub chkColTotals_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkColTotals.CheckedChanged
        If chkColTotals.Checked Then
            strXML = Replace(strXML, "<coltotals>No</coltotals>", "<coltotals>Yes</coltotals>")
            blnColTotals = True
        Else
            strXML = Replace(strXML, "<coltotals>Yes</coltotals>", "<coltotals>No</coltotals>")
            blnColTotals = False
        End If
        txtDoc.Text = strXML
        cmdExecute.Enabled = False
    End Sub

    ''' <summary>
    ''' This flag decides whether zero cells in the response are written as values or left empty.
    ''' The query itself does not change.
    ''' </summary>
    Private Sub chkNullToZero_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkNullToZero.CheckedChanged
        If chkNullToZero.Checked Then
            strXML = Replace(strXML, "<nulltozero>No</nulltozero>", "<nulltozero>Yes</nulltozero>")
            blnNullToZero = True
        Else
            strXML = Replace(strXML, "<nulltozero>Yes</nulltozero>", "<nulltozero>No</nulltozero>")
            blnNullToZero = False
        End If
        txtDoc.Text = strXML
        cmdExecute.Enabled = False
    End Sub

#End Region

End Class

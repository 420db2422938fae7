' Drives the real frmHarness, as Sub Main creates it, shown under the display.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class HarnessTests

    Private Shared Function NewHarness() As frmHarness
        Dim frm As New frmHarness()
        ' Show raises the form's Load event, so what the form fills in on load is there before a
        ' test reads txtDoc or the option controls.
        frm.Show()
        Return frm
    End Function

    <Fact>
    Public Sub StartShowsTheDefaultRequestDocument()
        Using frm As frmHarness = NewHarness()
            Dim doc As String = frm.txtDoc.Text
            Assert.Contains("<title>2001 Quarterly Orders by State</title>", doc)
            Assert.Contains("<interval>Quarter</interval>", doc)
            Assert.Contains("<datacolumns>4</datacolumns>", doc)
            Assert.Contains("<startdate>1/1/2001</startdate>", doc)
        End Using
    End Sub

    <Fact>
    Public Sub IntervalAndRowsRewriteTheDocumentAndTitle()
        Using frm As frmHarness = NewHarness()
            ' Index 1 is Month, as the asserts show: one change rewrites the interval, the column
            ' count (4 quarters become 12 months) and the title together.
            frm.cboInterval.SelectedIndex = 1
            Assert.Contains("<interval>Month</interval>", frm.txtDoc.Text)
            Assert.Contains("<datacolumns>12</datacolumns>", frm.txtDoc.Text)
            Assert.Contains("<title>2001 Monthly Orders by State</title>", frm.txtDoc.Text)
            frm.optCategories.Checked = True
            Assert.Contains("<rowsby>Category</rowsby>", frm.txtDoc.Text)
            Assert.Contains("<title>2001 Monthly Orders by Category</title>", frm.txtDoc.Text)
            Assert.Equal("2001 Monthly Orders by Category", frm.txtTitle.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CheckboxesWriteNo()
        Using frm As frmHarness = NewHarness()
            frm.chkRowTotals.Checked = False
            frm.chkColTotals.Checked = False
            frm.chkNullToZero.Checked = False
            Assert.Contains("<rowtotals>No</rowtotals>", frm.txtDoc.Text)
            Assert.Contains("<coltotals>No</coltotals>", frm.txtDoc.Text)
            Assert.Contains("<nulltozero>No</nulltozero>", frm.txtDoc.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OnlyValidDatesInRangeReachTheDocumentAndTheQuery()
        Using frm As frmHarness = NewHarness()
            ' A start of 1/1/1999 or a non-date leaves 1/1/2001 in the document, so such values
            ' are refused; 1/1/2006 is refused too, and the query keeps 6/1/2002, whose year-long
            ' range ends on 5/31/2003 11:59:59 PM.
            frm.txtStartDate.Text = "1/1/1999"
            Assert.Contains("<startdate>1/1/2001</startdate>", frm.txtDoc.Text)
            frm.txtStartDate.Text = "no date"
            Assert.Contains("<startdate>1/1/2001</startdate>", frm.txtDoc.Text)
            frm.txtStartDate.Text = "6/1/2002"
            Assert.Contains("<startdate>6/1/2002</startdate>", frm.txtDoc.Text)
            frm.txtStartDate.Text = "1/1/2006"
            frm.cmdQuery.PerformClick()
            Assert.Contains("BETWEEN '6/1/2002 00:00:00 AM' AND '5/31/2003 11:59:59 PM'", frm.txtDoc.Text)
        End Using
    End Sub

    <Fact>
    Public Sub QueryShowsSqlAndEnablesExecuteUntilAnOptionChanges()
        Using frm As frmHarness = NewHarness()
            frm.cmdQuery.PerformClick()
            Assert.StartsWith("SELECT", frm.txtDoc.Text)
            Assert.Contains("BETWEEN '1/1/2001 00:00:00 AM' AND '12/31/2001 11:59:59 PM'", frm.txtDoc.Text)
            Assert.True(frm.cmdExecute.Enabled)
            ' Any option change makes the shown SQL stale, so Execute stays off until Query is
            ' pressed again.
            frm.chkColTotals.Checked = False
            Assert.False(frm.cmdExecute.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub RequestShowsTheRequestDocumentAgainAfterQuery()
        Using frm As frmHarness = NewHarness()
            ' Captured before Query replaces the text with SQL, so Request must rebuild the
            ' identical document.
            Dim request As String = frm.txtDoc.Text
            frm.cmdQuery.PerformClick()
            frm.cmdRequest.PerformClick()
            Assert.Equal(request, frm.txtDoc.Text)
        End Using
    End Sub

    ' Execute runs the query on the SQL Server stand-in's sample IXVERA_Cust database.
    Private Shared Function Execute(ByVal frm As frmHarness) As String
        frm.cmdQuery.PerformClick()
        frm.cmdExecute.PerformClick()
        Return frm.txtDoc.Text
    End Function

    <Fact>
    Public Sub ExecuteFillsTheCrosstabFromTheDatabase()
        Using frm As frmHarness = NewHarness()
            Dim doc As String = Execute(frm)
            ' Cells count from R1C1: row 1 holds the column headers and column 1 the state labels,
            ' so quarters Q1 to Q4 are columns 2 to 5, the total is column 6, and with 12 state
            ' rows the totals row is 14, which matches the 14 lines in lstArray.
            Assert.Contains("<col id='st_CO_2001Q1' cell='R2C2'>$220</col>", doc)
            Assert.Contains("<col id='st_KS_2001Q1' cell='R4C2'>400</col>", doc)
            Assert.Contains("<col id='st_IA_2001Q4' cell='R3C5'>520</col>", doc)
            Assert.Contains("<col id='total' cell='R2C6'>$520</col>", doc)
            ' Dollar formatting shows on row 2 and in the totals, while other state rows, such as
            ' KS and IA, show plain numbers.
            Assert.Contains("<col id='total' cell='R14C2'>$1,287</col>", doc)
            Assert.Contains("<col id='total' cell='R14C6'>$2,738</col>", doc)
            Assert.Equal(14, frm.lstArray.Items.Count)
            Assert.NotEqual("", frm.txtQueryTime.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExecuteByCategoryPlacesCategoryRowsAndLeavesOutTheDeletedItem()
        Using frm As frmHarness = NewHarness()
            frm.optCategories.Checked = True
            Dim doc As String = Execute(frm)
            Assert.Contains("<col id='cat_CAMC_2001Q1' cell='R3C2'>799</col>", doc)
            Assert.Contains("<col id='cat_DVDP_2001Q1' cell='R6C2'>267</col>", doc)
            ' The SPKB row is still placed at R10 but holds 0 and a $0 total, so the deleted
            ' item's orders are not counted.
            Assert.Contains("<col id='cat_SPKB_2001Q1' cell='R10C2'>0</col>", doc)
            Assert.Contains("<col id='total' cell='R10C6'>$0</col>", doc)
        End Using
    End Sub

    <Fact>
    Public Sub ExecuteLeavesZeroCellsEmptyAndTotalsOutWhenTheyAreOff()
        Using frm As frmHarness = NewHarness()
            frm.chkNullToZero.Checked = False
            frm.chkRowTotals.Checked = False
            frm.chkColTotals.Checked = False
            Dim doc As String = Execute(frm)
            ' With nulltozero off, a cell with no orders is empty instead of 0, and with both
            ' totals off neither column 6 nor row 14 is written.
            Assert.Contains("<col id='st_CO_2001Q3' cell='R2C4'></col>", doc)
            Assert.Contains("<col id='st_CO_2001Q1' cell='R2C2'>$220</col>", doc)
            Assert.DoesNotContain("hdr_col_Totals", doc)
            Assert.DoesNotContain("cell='R2C6'", doc)
            Assert.DoesNotContain("cell='R14C", doc)
        End Using
    End Sub

    <Fact>
    Public Sub QuarterReportFromMarchLabelsAndFillsItsFirstColumnAsQ1()
        Using frm As frmHarness = NewHarness()
            frm.txtStartDate.Text = "3/1/2001"
            Dim doc As String = Execute(frm)
            ' A quarterly report started on 3/1/2001 still labels its first column 2001Q1 and puts
            ' that quarter's orders in it.
            Assert.Contains("<col id='hdr_col_2001Q1' cell='R1C2'>2001Q1</col>", doc)
            Assert.Contains("<col id='st_TX_2001Q1' cell='R12C2'>267</col>", doc)
        End Using
    End Sub

    <Fact>
    Public Sub ConsumeShowsTheSameResponseAsExecuteThroughTheWebService()
        Using frm As frmHarness = NewHarness()
            frm.cboInterval.SelectedIndex = 1
            frm.optCategories.Checked = True
            frm.txtStartDate.Text = "4/1/2001"
            Dim executed As String = Execute(frm)
            frm.cmdResponse.PerformClick()
            ' The web service answer must match the Execute result character for character;
            ' monthly columns are labelled like Apr 2001.
            Assert.Equal(executed, frm.txtDoc.Text)
            Assert.Contains("<col id='cat_RCVA_Apr 2001' cell='R7C2'>300</col>", executed)
            Assert.NotEqual("", frm.txtWSTime.Text)
        End Using
    End Sub

    Private Shared Function RequestDoc(ByVal frm As frmHarness, ByVal title As String, ByVal start As String) As String
        ' Each Replace depends on the default title, Quarter interval and 1/1/2001 start still
        ' being in txtDoc; if any text is absent, that part of the document stays unchanged
        ' without an error.
        Return frm.txtDoc.Text.Replace("2001 Quarterly Orders by State", title) _
            .Replace("<interval>Quarter</interval>", "<interval>Month</interval>") _
            .Replace("<startdate>1/1/2001</startdate>", "<startdate>" & start & "</startdate>")
    End Function

    <Fact>
    Public Sub TimeSeriesReportFollowsTheRequestDocumentNotTheForm()
        Using frm As frmHarness = NewHarness()
            ' The report takes its title and June start from the passed document, even though the
            ' form still shows the default title and start.
            Dim report As String = frm.TimeSeriesReport(RequestDoc(frm, "Own Title", "6/1/2001"))
            Assert.Contains("<title>Own Title</title>", report)
            Assert.Contains("<col id='hdr_col_Jun 2001' cell='R1C2'>Jun 2001</col>", report)
        End Using
    End Sub

    <Fact>
    Public Sub TimeSeriesReportWithAMissingElementRaisesTheParseError()
        Using frm As frmHarness = NewHarness()
            ' With the interval element removed, parsing the request raises an XmlException and
            ' TimeSeriesReport lets it through.
            Dim request As String = RequestDoc(frm, "Short Request", "6/1/2001").Replace("<interval>Month</interval>", "")
            Assert.Throws(Of Xml.XmlException)(Function() frm.TimeSeriesReport(request))
        End Using
    End Sub

    ' A mouse button pressed on the document box, as the window passes it on.
    Private Shared Sub MouseDown(ByVal frm As frmHarness, ByVal button As MouseButtons)
        ' OnMouseDown is protected on Control, so reflection calls it on txtDoc to raise its
        ' MouseDown handlers as one real click at 10,10 would.
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
            .Invoke(frm.txtDoc, New Object() {New MouseEventArgs(button, 1, 10, 10, 0)})
    End Sub

    ' The text of the document saved beside the program since the given time, or Nothing.
    Private Shared Function SavedSince(ByVal since As Date, ByVal name As String) As String
        Dim file As String = IO.Path.Combine(Application.StartupPath, name)
        ' A file left by an earlier run is older than since and gives Nothing; for a missing file
        ' GetLastWriteTimeUtc gives a time long before since, so that also gives Nothing.
        If IO.File.GetLastWriteTimeUtc(file) < since Then Return Nothing
        Return IO.File.ReadAllText(file)
    End Function

    <Fact>
    Public Sub RightClickSavesTheRequestAndOpensIt()
        ' Taken before the form exists, so any save made by this test is newer.
        Dim since As Date = Date.UtcNow
        Using frm As frmHarness = NewHarness()
            MouseDown(frm, MouseButtons.Right)
            Assert.Equal(frm.txtDoc.Text, SavedSince(since, "Request.xml"))
        End Using
    End Sub

    <Fact>
    Public Sub RightClickSavesTheResponseAndNothingForSqlOrALeftClick()
        Dim since As Date = Date.UtcNow
        Using frm As frmHarness = NewHarness()
            MouseDown(frm, MouseButtons.Left)
            Assert.Null(SavedSince(since, "Request.xml"))
            frm.cmdQuery.PerformClick()
            MouseDown(frm, MouseButtons.Right)
            ' While the SQL is shown, a right click saves neither document.
            Assert.Null(SavedSince(since, "Request.xml"))
            Assert.Null(SavedSince(since, "Response.xml"))
            frm.cmdExecute.PerformClick()
            MouseDown(frm, MouseButtons.Right)
            ' Once Execute has shown the response, a right click saves it as Response.xml.
            Assert.Equal(frm.txtDoc.Text, SavedSince(since, "Response.xml"))
        End Using
    End Sub

End Class

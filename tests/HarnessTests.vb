' Drives the real frmHarness, as Sub Main creates it, shown under the display.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class HarnessTests

    Private Shared Function NewHarness() As frmHarness
        Dim frm As New frmHarness()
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
    Public Sub OnlyValidDatesInRangeReachTheDocument()
        Using frm As frmHarness = NewHarness()
            frm.txtStartDate.Text = "1/1/1999"
            Assert.Contains("<startdate>1/1/2001</startdate>", frm.txtDoc.Text)
            frm.txtStartDate.Text = "no date"
            Assert.Contains("<startdate>1/1/2001</startdate>", frm.txtDoc.Text)
            frm.txtStartDate.Text = "6/1/2002"
            Assert.Contains("<startdate>6/1/2002</startdate>", frm.txtDoc.Text)
        End Using
    End Sub

    <Fact>
    Public Sub QueryShowsSqlAndEnablesExecuteUntilAnOptionChanges()
        Using frm As frmHarness = NewHarness()
            frm.cmdQuery.PerformClick()
            Assert.StartsWith("SELECT", frm.txtDoc.Text)
            Assert.Contains("BETWEEN '1/1/2001 00:00:00 AM' AND '12/31/2001 11:59:59 PM'", frm.txtDoc.Text)
            Assert.True(frm.cmdExecute.Enabled)
            frm.chkColTotals.Checked = False
            Assert.False(frm.cmdExecute.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub RequestShowsTheRequestDocumentAgainAfterQuery()
        Using frm As frmHarness = NewHarness()
            Dim request As String = frm.txtDoc.Text
            frm.cmdQuery.PerformClick()
            frm.cmdRequest.PerformClick()
            Assert.Equal(request, frm.txtDoc.Text)
        End Using
    End Sub

End Class

''' <summary>The Outstanding Quotations screen on the database: Show, Print, Export, look-ups, buttons.</summary>
Public Class ReportTests
    ''' <summary>
    ''' Each test row appends value tuples in this column order, so every tuple must give all 16
    ''' values in this sequence.
    ''' </summary>
    Private Const Q As String = "insert into ictran (brancode,vochtype,vochno,vochdate,tranno,itemcode,qty,rate,amount,discamnt,staxamnt,netamnt,drcrsign,pctrcode,pctrdesc,iscancel) values "
    ''' <summary>
    ''' The form under test is built in the constructor for admin on branch 1, and tests that
    ''' restart the form replace it.
    ''' </summary>
    Private frm As OEOutsQuote

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test starts from a freshly seeded
    ''' database and a new form.
    ''' </summary>
    Public Sub New()
        ' Q1 (branch 1, September): I1 sold (drcrsign -1), I2 with drcrsign 1, I3 cancelled.
        ' Q2 closed by a CSL. Q3 (branch 12, November). Q4 after the report date.
        Seed("insert into icitems values ('I1','Pipe','B1','Apex','Pipes','C'),('I2','Elbow','B2','Flow','Fittings','C'),('I3','Valve','B1','Apex','Valves','C')",
             "insert into glaccts values (1,'C1','Cust One'),(12,'C2','Cust Two'),(1,'S1','Sales One'),(12,'S2','Sales Two')",
             "insert into glmast (brancode,vochtype,vochno,vochdate,corrcode,reference,spercode,projcode,squoteno) values (1,'SQT','Q1','2026-09-10','C1','ALPHA-1','S1',1,null),(1,'SQT','Q2','2026-10-05','C1','X','S1',1,null),(12,'SQT','Q3','2026-11-20','C2','BETA','S2',2,null),(1,'SQT','Q4','2026-12-16','C1','X','S1',1,null),(1,'CSL','S9','2026-10-06','C1',null,null,null,'Q2')",
             Q & "(1,'SQT','Q1','2026-09-10',1,'I1',10,10,100,0,0,100,-1,1,'P1',0),(1,'SQT','Q1','2026-09-10',2,'I2',5,10,50,0,0,50,1,2,'P2',null),(1,'SQT','Q1','2026-09-10',3,'I3',7,10,70,0,0,70,-1,1,'P1',1)",
             Q & "(1,'SQT','Q2','2026-10-05',1,'I1',1,10,10,0,0,10,-1,1,'P1',0),(12,'SQT','Q3','2026-11-20',1,'I1',3,10,30,0,0,30,-1,1,'P1',0),(1,'SQT','Q4','2026-12-16',1,'I1',1,10,10,0,0,10,-1,1,'P1',0)",
             "update adsetup set rptlimitdays=10 where brancode=2")
        frm = Start("admin", 1)
        frm.Show()
        ' Branch 1 is already checked as the session branch, and index 2 in the seed order 1, 2,
        ' 12 is branch 12, so branch 2 stays unchecked.
        frm.BranchList.SetItemChecked(2, True)
        ' With 15 Dec 2026 as the report date, Q1 to Q3 fall on or before it and Q4 (16 Dec) falls
        ' after it.
        frm.calcdate.Value = #12/15/2026#
    End Sub

    ''' <summary>
    ''' Runs Show and returns each grid row as vochno/tranno, the keys the assertions compare.
    ''' </summary>
    Private Function ShowRows() As String()
        frm.cmdShowReport.PerformClick()
        Return frm.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("vochno").Value & "/" & r.Cells("tranno").Value)).ToArray()
    End Function

    <Fact>
    Public Sub ShowListsOpenLinesWithTotalsAndKeepsTheDate()
        ' CSL-closed Q2, the cancelled line, Q4 after the date and branch 2 stay out; branch 12 is in.
        Assert.Equal({"Q1/1", "Q1/2", "Q3/1"}, ShowRows())
        ' The sign comes from drcrsign: the drcrsign 1 line counts negative.
        Assert.Equal({10D, -5D, 3D}, frm.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CDec(r.Cells("qty").Value)))
        ' Totals use the signed lines: quantity 10 − 5 + 3 = 8 and amount 100 − 50 + 30 = 80.
        Assert.Equal("8.00", frm.tqty.Text)
        Assert.Equal("80.00", frm.tamount.Text)
        Assert.True(frm.cmdPrnt.Enabled)
        Assert.Equal(65, frm.DataGridView1.Columns("netamnt").Width)
        ' Show writes the date to parameters/calcdate.txt as yyyy-MM-dd, and the restart below
        ' must read it back.
        Assert.Equal("2026-12-15", IO.File.ReadAllText(IO.Path.Combine(sStartupPath, "parameters", "calcdate.txt")))
        frm.Close()
        frm = Start("admin", 1)
        ' The saved date is read when the form is shown, so the folder is set before Show.
        sStartupPath = IO.Path.Combine(IO.Path.GetTempPath(), "oeq-test")
        frm.Show()
        Assert.Equal(#12/15/2026#, frm.calcdate.Value.Date)
        frm.Close()
    End Sub

    <Fact>
    Public Sub EachFilterNarrowsTheRows()
        ' Each filter box is paired with the text typed into it and the rows expected; refcode LPH
        ' matches ALPHA-1 by substring, and brand B1 skips I3 only because that line is cancelled.
        Dim cases = New Dictionary(Of TextBox, String()) From {
            {frm.itemcdfm, {"I2", "Q1/2"}}, {frm.brandcdfm, {"B1", "Q1/1", "Q3/1"}}, {frm.acctcdfm, {"C2", "Q3/1"}},
            {frm.spercode, {"S1", "Q1/1", "Q1/2"}}, {frm.refcode, {"LPH", "Q1/1", "Q1/2"}},
            {frm.pctrcode, {"2", "Q1/2"}}, {frm.projcode, {"2", "Q3/1"}}}
        For Each c In cases
            c.Key.Text = c.Value(0)
            Assert.Equal(c.Value.Skip(1), ShowRows())
            ' The box is cleared after each case so the filters do not stack.
            c.Key.Text = ""
        Next
        ' Checking month item 10 keeps only Q3, the one quotation dated November, and MonthNone
        ' brings all three rows back.
        frm.MonthList.SetItemChecked(10, True)
        Assert.Equal({"Q3/1"}, ShowRows())
        frm.MonthNone.PerformClick()
        Assert.Equal(3, ShowRows().Length)
        frm.Close()
    End Sub

    <Fact>
    Public Sub BranchRulesAndTheLimitCheck()
        ' Branch 12 alone is read as 12, not 1.
        frm.BranchList.SetItemChecked(0, False)
        Assert.Equal({"Q3/1"}, ShowRows())
        frm.BranchList.SetItemChecked(2, False)
        ' With no branch checked, Show refuses, and Answer returns the message box that Dismiss
        ' closed.
        Dim box = Answer(Sub() ShowRows(), AddressOf Dismiss)
        Assert.Equal("Invalid Branch Selection!", MessageOf(box))
        frm.Close()
        ' Branch 2 allows 10 days back: an older date is refused and reset to one that Show takes.
        frm = Start("admin", 2)
        frm.Show()
        frm.calcdate.Value = Today.AddDays(-20)
        box = Answer(Sub() ShowRows(), AddressOf Dismiss)
        Assert.Equal("Please dont use date beyond { " & Format(Today.AddDays(-9), sDTDefaultFMT) & " } ", MessageOf(box))
        Assert.Equal(Today.AddDays(-9), frm.calcdate.Value.Date)
        ' After the reset no message opens, and since the seed has no branch 2 quotations Print
        ' stays disabled.
        Assert.Null(Answer(Sub() ShowRows(), AddressOf Dismiss))
        Assert.False(frm.cmdPrnt.Enabled)
        frm.Close()
    End Sub

    <Fact>
    Public Sub PrintShowsTheReportWithTotalsUnderTheirColumns()
        ShowRows()
        ' Print opens the HTML report modally, and Dismiss closes it so the test can go on.
        Assert.IsType(Of ShowHTMLRpt)(Answer(Sub() frm.cmdPrnt.PerformClick(), AddressOf Dismiss))
        ' The HTML is taken straight from the private builder so its text can be checked.
        Dim html As String = CallPrivate(frm, "ConvertToHtmlFile")
        Assert.Contains("<h1>DEMO CO PRINT</center>", html)
        ' The header shows the report date as dd/MMM/yyyy, while voucher dates in the cells use
        ' dd-MM-yyyy.
        Assert.Contains("As on Dated : 15/Dec/2026", html)
        Assert.Contains(">10-09-2026</td>", html)
        Assert.Contains("<td align='right' valign='top' style='border: solid 1px blue;'>-50.00</td>", html)
        Dim rows = html.Split({"<tr"}, StringSplitOptions.None)
        ' Splitting on <tr gives the text before the table, the header row, three data rows and
        ' the totals row.
        Assert.Equal(1 + 1 + 3 + 1, rows.Length)
        Dim totals = rows.Last.Split({"<td"}, StringSplitOptions.None).Skip(1).ToArray()
        Dim header = rows(1).Split({"<td"}, StringSplitOptions.None).Skip(1).ToArray()
        ' After the leading piece is skipped, the same cell index points at a column's header and
        ' its total: 12 for qty and 19 for netamnt.
        Assert.Contains(">qty<", header(12))
        Assert.Contains(">8.00<", totals(12))
        Assert.Contains(">netamnt<", header(19))
        Assert.Contains(">80.00<", totals(19))
        frm.Close()
    End Sub

    <Fact>
    Public Sub ExportWritesTheGridToTheChosenFile()
        ' Export before any Show is refused, because the grid has no rows.
        Dim box = Answer(Sub() frm.ExportToExcelToolStripMenuItem.PerformClick(), AddressOf Dismiss)
        Assert.Equal("No Data Exist to Export!", MessageOf(box))
        ShowRows()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "oeq-export")
        IO.Directory.CreateDirectory(dir)
        Dim file = IO.Path.Combine(dir, "quotes.xls")
        ' Any earlier file is removed so the lines read below come from this export.
        IO.File.Delete(file)
        Answer(Sub() frm.ExportToExcelToolStripMenuItem.PerformClick(),
               Sub(f)
                   ' The save dialog's nested controls are walked to find the file name box with
                   ' its default name, and the test path is put in its place.
                   Controls(f).OfType(Of ComboBox).First(Function(c) c.Text = "OEOutsQuote.xls").Text = file
                   Controls(f).OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
               End Sub)
        Dim lines = IO.File.ReadAllLines(file)
        Assert.StartsWith("rowid,brancode,vochtype,vochno,vochdate,prtyname,reference,tranno,itemcode", lines(0))
        ' The output is a header line plus one comma-separated line per grid row, even though the
        ' name ends in .xls.
        Assert.Equal(4, lines.Length)
        Assert.StartsWith("3,12,SQT,Q3,", lines(3))
        frm.Close()
    End Sub

    Private Shared Function Controls(ByVal c As Control) As IEnumerable(Of Control)
        ' Recursive and depth-first: each control comes before all of its descendants.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Controls(x)))
    End Function

    <Fact>
    Public Sub LookupsPutTheChosenCodeInTheirBox()
        ' Each lookup button is paired with the box it fills and the code in the last row of its
        ' list.
        Dim cases = New List(Of Tuple(Of Button, TextBox, String)) From {
            Tuple.Create(frm.h_itemcdfm, frm.itemcdfm, "I3"), Tuple.Create(frm.h_brandcdfm, frm.brandcdfm, "B2"),
            Tuple.Create(frm.h_acctcdfm, frm.acctcdfm, "S1"), Tuple.Create(frm.h_spercode, frm.spercode, "S1"),
            Tuple.Create(frm.h_refcode, frm.refcode, "X"), Tuple.Create(frm.h_pctrcode, frm.pctrcode, "2"),
            Tuple.Create(frm.h_projcode, frm.projcode, "1")}
        For Each c In cases
            Answer(Sub() c.Item1.PerformClick(), AddressOf PickLast)
            Assert.Equal(c.Item3, c.Item2.Text)
        Next
        ' F2 opens the item list too; Esc leaves the box as it was.
        Answer(Sub() frm.itemcdfm.Focus(), Sub(f) f.Close())
        frm.itemcdfm.Text = "ZZ"
        ' Cancelling the F2 list writes nothing back.
        Answer(Sub() CallPrivate(frm, "itemcdfm_KeyDown", frm.itemcdfm, New KeyEventArgs(Keys.F2)), Sub(f) f.DialogResult = DialogResult.Cancel)
        Assert.Equal("ZZ", frm.itemcdfm.Text)
        frm.Close()
    End Sub

    ''' <summary>
    ''' Selects the first cell of the last row and sets OK, which closes the modal list with that
    ''' row chosen.
    ''' </summary>
    Private Shared Sub PickLast(ByVal f As Form)
        Dim grid = f.Controls.OfType(Of DataGridView).First()
        grid.CurrentCell = grid.Rows(grid.Rows.Count - 1).Cells(0)
        f.DialogResult = DialogResult.OK
    End Sub

    <Fact>
    Public Sub BranchAndMonthButtonsEnterAndClose()
        frm.BranAll.PerformClick()
        Assert.Equal(3, frm.BranchList.CheckedItems.Count)
        ' BranDefault checks only the session branch, so changing sBranCode moves the default to
        ' branch 12.
        sBranCode = "12"
        frm.BranDefault.PerformClick()
        Assert.Equal({"12 - Harbour"}, frm.BranchList.CheckedItems.Cast(Of Object).Select(Function(o) o.ToString))
        frm.MonthAll.PerformClick()
        Assert.Equal(12, frm.MonthList.CheckedItems.Count)
        frm.MonthNone.PerformClick()
        Assert.Equal(0, frm.MonthList.CheckedItems.Count)
        ' Enter in a text box is taken (it sends Tab); in the grid it is left to the grid.
        frm.itemcdfm.Focus()
        ' &H100 is WM_KEYDOWN, sent to the item box with Enter as the key.
        Dim key = Message.Create(frm.itemcdfm.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero)
        Assert.True(CallPrivate(frm, "ProcessCmdKey", key, Keys.Enter))
        frm.DataGridView1.Focus()
        Assert.False(CallPrivate(frm, "ProcessCmdKey", key, Keys.Enter))
        ' Each closer must hide the form, and a fresh form is started so the next closer has one
        ' to act on.
        For Each closer As Action In {Sub() frm.cmdExt.PerformClick(), Sub() frm.ExitToolStripMenuItem.PerformClick(), Sub() frm.ExitToolStripMenuItem2.PerformClick()}
            frm.Show()
            closer()
            Assert.False(frm.Visible)
            frm = Start("admin", 1)
        Next
    End Sub
End Class

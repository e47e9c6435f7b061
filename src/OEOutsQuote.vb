' Lists outstanding sales quotations: lines of voucher type SQT dated up to a chosen day for which
' no CSL voucher in the same branch names the quotation in squoteno. The Load handler sets access
' flags, restores the last used date from a parameter file and fills the branch list.
' cmdShowReport_Click builds one SQL string from the filters, loads the result through getdataseq
' into dtTable, shows it in DataGridView1 and computes the totals. Printing and export read only
' what the grid holds, so the report has to be shown first. RefrPrnt turns the grid into an HTML
' page through ConvertToHtmlFile and shows it in a ShowHTMLRpt dialog, and a double-click on a row
' opens its voucher through ShowSourceDoc.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Text
Imports System.IO
Public Class OEOutsQuote
    ''' <summary>
    ''' mQuery is rebuilt from nothing on each report run and holds the SQL of the last run.
    ''' </summary>
    Private misErrors As Integer, mQuery As String
    Private AlowAdd, AlowEdt, AlowDel, AlowPrnt As Boolean
    ''' <summary>
    ''' dtTable holds the last query result; the grid shows its DefaultView and the totals are
    ''' computed from it.
    ''' </summary>
    Private dtTable As DataTable
    Private AlowExport, AlowEmail As Boolean
    ''' <summary>
    ''' MMonthList holds the checked months as quoted two-character codes, such as "'01','02'",
    ''' matched against the voucher month in the query. It is cleared at the start of each run.
    ''' </summary>
    Private MMonthList As String = ""
    ''' <summary>
    ''' Enter is turned into Tab for text boxes, combo boxes and date pickers, so it moves focus to
    ''' the next control, and True marks the key as handled so the control never sees it. Any other
    ''' key or control goes to the base handler.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Dim iKeyCode As Keys = msg.WParam.ToInt32
        Select Case iKeyCode
            Case Keys.Enter
                ' The type name is compared in upper case, so only controls of exactly these three
                ' types match; a subclass with another type name keeps the normal Enter behaviour.
                Dim sControlName As String = Me.ActiveControl.GetType.Name.ToUpper
                If sControlName = "TextBox".ToUpper Then
                    SendKeys.Send("{tab}")
                    Return True
                ElseIf sControlName = "ComboBox".ToUpper Then
                    SendKeys.Send("{tab}")
                    Return True
                ElseIf sControlName = "DateTimePicker".ToUpper Then
                    SendKeys.Send("{tab}")
                    Return True
                End If
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    Private Sub OEOutsQuote_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The release number is the file version of the DLL named after this assembly in
        ' sComponentPath. If that file is absent, VerNo stays empty and the title ends in "Rel. ".
        Dim VerNo As String = "", DLLNm As String = Me.GetType.Assembly.GetName.Name
        DLLNm = DLLNm + ".dll"
        If System.IO.File.Exists(sComponentPath & "\" & DLLNm) Then
            Dim vi1 = System.Diagnostics.FileVersionInfo.GetVersionInfo(sComponentPath & "\" & DLLNm)
            VerNo = vi1.FileVersion.ToString
        End If
        Me.Text = sMenudesc + " @ " + sCompName + " (" + sUserId + ") Rel. " + VerNo
        ' Each flag is True only when its character of sAccess is "1". Mid returns an empty string
        ' past the end, so a short string leaves the later flags False. For example "1101" allows
        ' add, edit and print but not delete. Position 5 is not read here.
        AlowAdd = Mid(sAccess, 1, 1) = "1"
        AlowEdt = Mid(sAccess, 2, 1) = "1"
        AlowDel = Mid(sAccess, 3, 1) = "1"
        AlowPrnt = Mid(sAccess, 4, 1) = "1"
        AlowExport = Mid(sAccess, 6, 1) = "1"
        AlowEmail = Mid(sAccess, 7, 1) = "1"
        Me.Tag = sFormpara
        ' The print button is shown only with the print right, while its Enabled state is later
        ' set by the report run according to the row count.
        cmdPrnt.Visible = AlowPrnt
        cmdPrnt.Enabled = True
        ' A missing, unreadable or unparsable calcdate.txt is skipped, and mcalcdate keeps
        ' whatever value it already had.
        On Error Resume Next
        If System.IO.File.Exists(sStartupPath & "\parameters\calcdate.txt") Then
            mcalcdate = CDate(System.IO.File.ReadAllText(sStartupPath & "\parameters\calcdate.txt"))
        End If
        On Error GoTo 0
        calcdate.Value = mcalcdate
        BranchList.Enabled = True
        BranchList.Items.Clear()
        Dim i As Integer
        ' Each branch row becomes an item "code - desc", so the item index equals the row index,
        ' and the branch equal to sBranCode is checked by that index.
        For i = 0 To dtbranches.Rows.Count - 1
            BranchList.Items.Add(dtbranches.Rows(i).Item("brancode") & " - " & dtbranches.Rows(i).Item("brandesc"))
            If dtbranches.Rows(i).Item("brancode") = sBranCode Then
                BranchList.SetItemCheckState(i, CheckState.Checked)
            End If
        Next
        ' With a single branch, the list and its two buttons are hidden, but the current branch
        ' stays checked, so the report still gets a branch code.
        BranchList.Visible = (snoofbranches > 1)
        BranAll.Visible = (snoofbranches > 1)
        BranDefault.Visible = (snoofbranches > 1)
    End Sub
    ''' <summary>
    ''' HelpShow opens the item lookup and its return value replaces the field text; the F2 key in
    ''' the field below does the same.
    ''' </summary>
    Private Sub h_itemcdfm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles h_itemcdfm.Click
        itemcdfm.Text = HelpShow("itemcode", Me.Name, itemcdfm.Text, "itemcode", sBranCode, "")
        itemcdfm.Focus()
    End Sub
    Private Sub itemcdfm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles itemcdfm.KeyDown
        If e.KeyCode = Keys.F2 Then
            itemcdfm.Text = HelpShow("itemcode", Me.Name, itemcdfm.Text, "itemcode", sBranCode, "")
            itemcdfm.Focus()
        End If
    End Sub
    Private Sub h_brandcdfm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles h_brandcdfm.Click
        brandcdfm.Text = HelpShow("itembrand", Me.Name, brandcdfm.Text, "brandcode", sBranCode, "")
        brandcdfm.Focus()
    End Sub
    Private Sub brandcdfm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles brandcdfm.KeyDown
        If e.KeyCode = Keys.F2 Then
            brandcdfm.Text = HelpShow("itembrand", Me.Name, brandcdfm.Text, "brandcode", sBranCode, "")
            brandcdfm.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Changing the account filter through the lookup disables printing, because the grid no longer
    ''' matches the filters until the report is run again. The item and brand lookups do not do
    ''' this.
    ''' </summary>
    Private Sub h_acctcdfm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles h_acctcdfm.Click
        cmdPrnt.Enabled = False
        acctcdfm.Text = HelpShow("acctcode", Me.Name, acctcdfm.Text, "acctcode", sBranCode, "")
        acctcdfm.Focus()
    End Sub
    Private Sub acctcdfm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles acctcdfm.KeyDown
        If e.KeyCode = Keys.F2 Then
            acctcdfm.Text = HelpShow("acctcode", Me.Name, acctcdfm.Text, "acctcode", sBranCode, "")
            acctcdfm.Focus()
        End If
    End Sub
    Private Sub cmdShowReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdShowReport.Click
        ' The picker value goes out as text in sDTDefaultFMT and back through CDate, so mcalcdate
        ' keeps only the parts that format holds.
        mcalcdate = CDate(Format(calcdate.Value, sDTDefaultFMT))
        On Error Resume Next
        ' The saved date is what Load restores next time; a failed write is skipped.
        System.IO.File.WriteAllText(sStartupPath & "\parameters\calcdate.txt", Format(mcalcdate, sDtQuery))
        On Error GoTo 0
        ' A limit of zero turns the date check off.
        If sReportLimitDays <> 0 Then
            Dim mDateDiff As Integer = 0
            ' The count includes both ends. For a date 10 days back, DateDiff gives 10 and this
            ' makes it 11, so a limit of 10 rejects it. The picker is then reset to Now minus 9
            ' days, the earliest date the limit accepts, and no query runs.
            mDateDiff = DateDiff(DateInterval.Day, mcalcdate, Now)
            mDateDiff += 1
            If mDateDiff > sReportLimitDays Then
                mcalcdate = Now.AddDays((sReportLimitDays - 1) * (-1))
                MsgBox("Please dont use date beyond { " & Format(mcalcdate, sDTDefaultFMT) & " } ")
                calcdate.Value = mcalcdate
                Exit Sub
            End If
        End If
        ' sbranlist is rebuilt from the checked branches. With none checked, the run stops with a
        ' message before any query.
        sbranlist = "" : Dim itm
        For Each itm In BranchList.CheckedItems
            If Len(Trim(sbranlist)) <> 0 Then sbranlist = sbranlist + ","
            ' The code before " - " in "code - desc" is taken as the branch code. For example,
            ' "12 - Harbour" gives 12. The codes go unquoted into the IN list, such as "3,12".
            sbranlist = sbranlist + Microsoft.VisualBasic.Left(UCase(itm.ToString), InStr(itm.ToString, " - ") - 1)
        Next
        If Not Len(Trim(sbranlist)) > 0 Then
            MsgBox("Invalid Branch Selection!")
            Exit Sub
        End If
        MMonthList = ""
        Dim isel As Object
        ' Each checked month adds the first two characters of its item text in quotes, so an item
        ' starting "03" gives '03'. With no month checked, no month filter is added and every
        ' month passes.
        For Each isel In MonthList.CheckedItems
            If Len(Trim(MMonthList)) <> 0 Then MMonthList = MMonthList + ","
            MMonthList = MMonthList + "'" + Microsoft.VisualBasic.Left(UCase(isel.ToString), 2) + "'"
        Next
        misErrors = Nothing
        If misErrors > 0 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        ' Each signed column is abs(value)*drcrsign*-1, so the sign is the opposite of drcrsign.
        ' For example a quantity of 5 shows as 5 when drcrsign is -1 and as -5 when it is 1.
        mQuery = "select b.BranCode,b.VochType,b.Vochno,b.VochDate,d.acctdesc as PrtyName,a.reference,"
        mQuery = mQuery + "b.TranNo,b.ItemCode,c.ItemDesc,c.BrandDesc,c.CateDesc,"
        mQuery = mQuery + "abs(b.qty)*b.drcrsign*-1 as Qty,b.Rate,abs(b.amount)*b.drcrsign*-1 as Amount,"
        mQuery = mQuery + "b.DiscPct,abs(isnull(b.discamnt,0))*b.drcrsign*-1 as DiscAmnt,"
        mQuery = mQuery + "b.StaxPct,abs(isnull(b.staxamnt,0))*b.drcrsign*-1 as StaxAmnt,"
        mQuery = mQuery + "abs(isnull(b.NetAmnt,0))*b.drcrsign*-1 as NetAmnt,b.PctrCode,b.PctrDesc "
        ' sYearTag is appended to ictran, glmast and glaccts to pick that year's tables; icitems
        ' has no tag, and the glmast in the not-exists test below has none either.
        mQuery = mQuery + "from (((ictran" + sYearTag + " b "
        ' The voucher header in glmast gives the reference, corrcode, spercode and projcode. The
        ' left join keeps lines without a header, but any filter set on a header column then drops
        ' them.
        mQuery = mQuery + "left join glmast" + sYearTag + " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno) "
        mQuery = mQuery + "left join icitems c on c.itemcode=b.itemcode) "
        mQuery = mQuery + "left join glaccts" + sYearTag + " d on d.brancode=a.brancode and d.acctcode=a.corrcode) "
        ' A line counts as cancelled only when iscancel is above zero; null or zero keeps it.
        mQuery = mQuery + "where (b.iscancel is null or b.iscancel<=0) "
        ' The date filter is an upper bound only, compared against the date as text in sDtQuery,
        ' so every older quotation still without a CSL voucher is listed.
        mQuery = mQuery + "and b.vochdate<='" + Format(mcalcdate, sDtQuery) + "' "
        ' A quotation is outstanding as long as no CSL voucher of the same branch carries its
        ' number in squoteno.
        mQuery = mQuery + "and not exists(select 1 from glmast x where x.brancode=b.brancode and x.vochtype='CSL' and x.squoteno=b.vochno) "
        If Len(Trim(MMonthList)) > 0 Then
            mQuery = mQuery + "and format(b.vochdate,'MM') in(" + MMonthList + ") "
        End If
        If Len(Trim(sbranlist)) > 0 Then
            mQuery = mQuery + "and b.brancode in(" + sbranlist + ") "
        End If
        mQuery = mQuery + "and b.vochtype in('SQT') "
        ' Both ends of the range are the same text, so only that exact item code passes. Single
        ' quotes are doubled to keep the SQL literal intact.
        If Not Len(Trim(itemcdfm.Text)) = 0 And Not Len(Trim(itemcdfm.Text)) = 0 Then
            mQuery = mQuery + "and b.itemcode between '" + Replace(itemcdfm.Text, "'", "''") + "' and '" + Replace(itemcdfm.Text, "'", "''") + "' "
        End If
        If Not Len(Trim(acctcdfm.Text)) = 0 And Not Len(Trim(acctcdfm.Text)) = 0 Then
            mQuery = mQuery + "and a.corrcode between '" + Replace(acctcdfm.Text, "'", "''") + "' and '" + Replace(acctcdfm.Text, "'", "''") + "' "
        End If
        If Not Len(Trim(brandcdfm.Text)) = 0 And Not Len(Trim(brandcdfm.Text)) = 0 Then
            mQuery = mQuery + "and c.brandcode between '" + Replace(brandcdfm.Text, "'", "''") + "' and '" + Replace(brandcdfm.Text, "'", "''") + "' "
        End If
        ' The salesperson must match exactly after trimming, while the reference below matches
        ' anywhere inside the text through like with % on both sides.
        If Not Len(Trim(spercode.Text)) = 0 Then
            mQuery = mQuery + "and a.spercode='" + Replace(Trim(spercode.Text), "'", "''") + "' "
        End If
        If Not Len(Trim(refcode.Text)) = 0 Then
            mQuery = mQuery + "and a.reference like '%" + Replace(Trim(refcode.Text), "'", "''") + "%' "
        End If
        ' Val turns the text into a number, and non-numeric text gives 0. With
        ' isnull(b.pctrcode,0), a value of 0 also matches lines that have no profit centre code.
        ' For example "abc" lists only lines whose code is null or zero.
        If Not Len(Trim(pctrcode.Text)) = 0 Then
            mQuery = mQuery & "and (isnull(b.pctrcode,0) in (" & Val(pctrcode.Text) & ")) "
        End If
        If Not Len(Trim(projcode.Text)) = 0 Then
            mQuery = mQuery & "and (isnull(a.projcode,0) in (" & Val(projcode.Text) & ")) "
        End If
        ' This order keeps the lines of one quotation together and in tranno order within each
        ' branch and date.
        mQuery = mQuery + "order by b.brancode,b.vochdate,b.vochtype,b.vochno,b.tranno "
        dtTable = getdataseq(dsnCompType, dsnCompStr, mQuery)
        DataGridView1.DataSource = dtTable.DefaultView()
        ' The grid is read-only and allows multiple cell selection.
        With DataGridView1
            .ReadOnly = True
            .AllowUserToAddRows = False : .AllowUserToDeleteRows = False
            .AllowUserToResizeColumns = True : .ColumnHeadersVisible = True
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = True
        End With
        With DataGridView1
            ' Columns are found by their exact name as the query returns it (lower case), so
            ' renaming an alias in the query means renaming it here too.
            .Columns("rowid").Width = 35 : .Columns("brancode").Width = 35
            .Columns("vochtype").Width = 35 : .Columns("vochno").Width = 75
            .Columns("vochdate").Width = 75 : .Columns("prtyname").Width = 100
            .Columns("tranno").Width = 35
            .Columns("itemcode").Width = 70 : .Columns("itemdesc").Width = 150
            .Columns("branddesc").Width = 50 : .Columns("catedesc").Width = 50
            .Columns("qty").Width = 45 : .Columns("qty").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("rate").Width = 45 : .Columns("rate").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("amount").Width = 65 : .Columns("amount").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("discpct").Width = 45 : .Columns("discpct").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("discamnt").Width = 65 : .Columns("discamnt").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("staxpct").Width = 45 : .Columns("staxpct").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("staxamnt").Width = 65 : .Columns("staxamnt").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("netamnt").Width = 65 : .Columns("netamnt").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("pctrcode").Width = 50 : .Columns("pctrdesc").Width = 50
        End With
        Me.Cursor = Cursors.Default
        On Error Resume Next
        ' The totals are summed from qty and netamnt, not from amount. Any error from Compute or
        ' from assigning its result is skipped, and the text box then keeps its previous value.
        tqty.Text = dtTable.Compute("sum(qty)", "")
        tamount.Text = dtTable.Compute("sum(netamnt)", "")
        On Error GoTo 0
        Me.Cursor = Cursors.Default
        ' Printing is enabled only when the query returned rows, which undoes the disabling done
        ' by the lookup buttons.
        If DataGridView1.RowCount > 0 Then
            cmdPrnt.Enabled = True
        Else
            cmdPrnt.Enabled = False
        End If
    End Sub
    Private Sub cmdPrvw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RefrPrnt(1)
    End Sub
    Private Sub cmdPrnt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrnt.Click
        RefrPrnt(2)
    End Sub
    ''' <summary>
    ''' destout 1 and 2 both show the same HTML page in a modal dialog; any other value does
    ''' nothing. An empty grid stops with a message first.
    ''' </summary>
    Private Sub RefrPrnt(ByVal destout As Integer)
        misErrors = Nothing
        If misErrors > 0 Then
            Exit Sub
        End If
        If DataGridView1.Rows.Count <= 0 Then
            Me.Cursor = Cursors.Default
            MsgBox("Data not exist for selected criteria")
            Exit Sub
        End If
        If destout = 1 Or destout = 2 Then
            Dim strHtml As String = ""
            Me.Cursor = Cursors.Default
            strHtml = ConvertToHtmlFile()
            Me.Cursor = Cursors.Default
            ' The dialog is modal, so Dispose runs only after the user closes it.
            With New ShowHTMLRpt
                .WebBrowser1.DocumentText = strHtml
                .ShowDialog()
                .Dispose()
            End With
        End If
    End Sub
    Private Sub OEOutsQuote_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExt.Click
        Me.Close()
    End Sub
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    End Sub
    ''' <summary>
    ''' Errors are skipped while reading the cells. A double-click on the header row (RowIndex -1)
    ''' therefore leaves branch 0 and empty voucher values, which are still passed to ShowSourceDoc.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        Dim mBranCode As Decimal = 0.0 : Dim mVochTyp As String, mVochno As String
        With DataGridView1
            On Error Resume Next
            mBranCode = Val(.Rows(e.RowIndex).Cells("brancode").Value)
            mVochTyp = .Rows(e.RowIndex).Cells("vochtype").Value
            mVochno = .Rows(e.RowIndex).Cells("vochno").Value
        End With
        Call ShowSourceDoc(mBranCode, mVochTyp, mVochno)
    End Sub
    ''' <summary>
    ''' The suggested file name is the form name with .xls, and ExportToCsV writes the grid contents
    ''' to the chosen path; cancelling the dialog writes nothing.
    ''' </summary>
    Private Sub ExportToExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToExcelToolStripMenuItem.Click
        If DataGridView1.Rows.Count <= 0 Then
            MsgBox("No Data Exist to Export!")
            Exit Sub
        End If
        Dim saveFileDialog1 As New SaveFileDialog()
        saveFileDialog1.Filter = "Excel Documents (*.xls)|*.xls"
        saveFileDialog1.FileName = Trim(Me.Name) & ".xls"
        If saveFileDialog1.ShowDialog() = DialogResult.OK Then
            ExportToCsV(DataGridView1, saveFileDialog1.FileName)
        End If
    End Sub
    Private Sub ExitToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem2.Click
        Me.Close()
    End Sub
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Checks every branch; the report then lists all of them.
    ''' </summary>
    Private Sub BranAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BranAll.Click
        Dim ifx As Integer
        BranchList.ClearSelected()
        For ifx = 0 To BranchList.Items.Count - 1
            BranchList.SetItemCheckState(ifx, CheckState.Checked)
        Next
    End Sub
    ''' <summary>
    ''' Rechecks only the current branch sBranCode and unchecks all the others, giving the same
    ''' state as when the form opened.
    ''' </summary>
    Private Sub BranDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BranDefault.Click
        Dim ifx As Integer
        BranchList.ClearSelected()
        For ifx = 0 To BranchList.Items.Count - 1
            BranchList.SelectedItem = ifx
            ' A branch is compared by the numeric value of its code before " - " against
            ' sBranCode. Every other branch is unchecked.
            If Val(Microsoft.VisualBasic.Left(UCase(BranchList.Items(ifx).ToString), InStr(BranchList.Items(ifx).ToString, " - ") - 1)) = sBranCode Then
                BranchList.SetItemCheckState(ifx, CheckState.Checked)
            Else
                BranchList.SetItemCheckState(ifx, CheckState.Unchecked)
            End If
        Next
    End Sub
    Private Sub DataGridView1_CellContentClick_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
    End Sub
    ''' <summary>
    ''' Does the same as the Export to Excel menu item.
    ''' </summary>
    Private Sub cmdXLS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If DataGridView1.Rows.Count <= 0 Then
            MsgBox("No Data Exist to Export!")
            Exit Sub
        End If
        Dim saveFileDialog1 As New SaveFileDialog()
        saveFileDialog1.Filter = "Excel Documents (*.xls)|*.xls"
        saveFileDialog1.FileName = Trim(Me.Name) & ".xls"
        If saveFileDialog1.ShowDialog() = DialogResult.OK Then
            ExportToCsV(DataGridView1, saveFileDialog1.FileName)
        End If
    End Sub
    ''' <summary>
    ''' Builds a whole HTML page from the grid as it is shown: the company name, the title and the
    ''' as-on date, then a table with a header row of the visible column headers, one row per grid
    ''' row, and a last row with the totals. Column order and visibility follow the grid, so hiding
    ''' a grid column removes it from the page.
    ''' </summary>
    Private Function ConvertToHtmlFile() As String
        Dim sb As New System.Text.StringBuilder
        sb.Append("<html xmlns='http://www.w3.org/1999/xhtml'>")
        sb.Append("<head>")
        sb.Append("<title>")
        sb.Append("</title>")
        sb.Append("<style>")
        sb.Append("p.ex1 {")
        sb.Append("padding-bottom: 25px;")
        sb.Append("}")
        sb.Append("</style>")
        sb.Append("</head>")
        sb.Append("<body>")
        sb.Append("<br />")
        sb.Append("<center><h1>" + scompnameprint + "</center></h1>")
        sb.Append("<center><h3>Outstanding Quotations</center></h3>")
        sb.Append("<center><h3>As on Dated : " + Format(calcdate.Value, sDTDefaultFMT) + "</center></h3>")
        sb.Append("<br />")
        sb.Append("<p class='ex1'>")
        sb.Append("<table width='100%' align='center' border='1px' cellpadding='5' cellspacing='0' ")
        sb.Append("style='border: solid 1px blue; font-size: x-small;'>")
        sb.Append("<tr align='center' valign='top'>")
        For ifld As Integer = 0 To DataGridView1.Columns.Count - 1
            If DataGridView1.Columns(ifld).Visible = True Then
                sb.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
                sb.Append(DataGridView1.Columns(ifld).HeaderText)
                sb.Append("</td>")
            End If
        Next
        sb.Append("</tr>")
        For ic As Integer = 0 To DataGridView1.Rows.Count - 1
            sb.Append("<tr align='left' valign='top'>")
            For icn As Integer = 0 To DataGridView1.Columns.Count - 1
                If DataGridView1.Columns(icn).Visible = True Then
                    ' Columns whose name contains DATE are centred and written as dd-MM-yyyy,
                    ' whatever sDTDefaultFMT is. Columns set to MiddleRight by the report are
                    ' right-aligned and all others left-aligned. A null or blank value becomes
                    ' &nbsp so that the cell keeps its border.
                    If DataGridView1.Columns(icn).Name.ToUpper.Contains("DATE") Then
                        sb.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
                        If IsDBNull(DataGridView1.Rows(ic).Cells(icn).Value) = True Then
                            sb.Append("&nbsp")
                        Else
                            If Len(Trim(DataGridView1.Rows(ic).Cells(icn).Value)) <= 0 Then
                                sb.Append("&nbsp")
                            Else
                                sb.Append(Format(DataGridView1.Rows(ic).Cells(icn).Value, "dd-MM-yyyy"))
                            End If
                        End If
                        sb.Append("</td>")

                    ElseIf DataGridView1.Columns(icn).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight Then
                        sb.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
                        If IsDBNull(DataGridView1.Rows(ic).Cells(icn).Value) = True Then
                            sb.Append("&nbsp")
                        Else
                            If Len(Trim(DataGridView1.Rows(ic).Cells(icn).Value)) <= 0 Then
                                sb.Append("&nbsp")
                            Else
                                sb.Append(DataGridView1.Rows(ic).Cells(icn).Value)
                            End If
                        End If
                        sb.Append("</td>")
                    Else
                        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
                        If IsDBNull(DataGridView1.Rows(ic).Cells(icn).Value) = True Then
                            sb.Append("&nbsp")
                        Else
                            If Len(Trim(DataGridView1.Rows(ic).Cells(icn).Value)) <= 0 Then
                                sb.Append("&nbsp")
                            Else
                                sb.Append(DataGridView1.Rows(ic).Cells(icn).Value)
                            End If
                        End If
                        sb.Append("</td>")
                    End If
                End If
            Next
            sb.Append("</tr>")
        Next
        ' The cells are placed at fixed positions that follow the query's select list, rowid
        ' and reference included. Total quantity sits in cell 12 (Qty) and total amount in cell
        ' 19 (NetAmnt), counting from 0. Adding or removing a column before them shifts them.
        sb.Append("<tr align='center' valign='top'>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        ' The label sits in the cell just before the quantity cell, with one empty cell between
        ' them.
        sb.Append("Total : ")
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='center' valign='top' style='border: solid 1px black;'>")
        ' The totals are the text of tqty and tamount as filled by the last report run, so the
        ' page shows the same figures as the screen.
        sb.Append(tqty.Text)
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        sb.Append("</td>")
        sb.Append("<td align='right' valign='top' style='border: solid 1px black;'>")
        sb.Append(tamount.Text)
        sb.Append("</td>")
        sb.Append("</tr>")
        sb.Append("</table>")
        sb.Append("</p>")
        sb.Append("</body>")
        sb.Append("</html>")
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Changing the salesperson, reference, profit centre or project filter through its lookup
    ''' disables printing until the report is run again.
    ''' </summary>
    Private Sub h_spercode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles h_spercode.Click
        cmdPrnt.Enabled = False
        spercode.Text = HelpShow("spercode", Me.Name, spercode.Text, "acctcode", sBranCode, "")
        spercode.Focus()
    End Sub
    Private Sub h_refcode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles h_refcode.Click
        cmdPrnt.Enabled = False
        ' The reference lookup returns its refdesc column, which the query then matches as a
        ' substring.
        refcode.Text = HelpShow("reference", Me.Name, refcode.Text, "refdesc", sBranCode, "")
        refcode.Focus()
    End Sub
    Private Sub h_pctrcode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles h_pctrcode.Click
        cmdPrnt.Enabled = False
        pctrcode.Text = HelpShow("pctrcode", Me.Name, pctrcode.Text, "acctcode", sBranCode, "")
        pctrcode.Focus()
    End Sub
    Private Sub h_projcode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles h_projcode.Click
        cmdPrnt.Enabled = False
        projcode.Text = HelpShow("projcode", Me.Name, projcode.Text, "acctcode", sBranCode, "")
        projcode.Focus()
    End Sub
    Private Sub MonthAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonthAll.Click
        Dim ifx As Integer
        MonthList.ClearSelected()
        For ifx = 0 To MonthList.Items.Count - 1
            MonthList.SetItemCheckState(ifx, CheckState.Checked)
        Next
    End Sub
    ''' <summary>
    ''' Unchecking every month removes the month filter altogether, so the next report includes all
    ''' months.
    ''' </summary>
    Private Sub MonthNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonthNone.Click
        Dim ifx As Integer
        MonthList.ClearSelected()
        For ifx = 0 To MonthList.Items.Count - 1
            MonthList.SetItemCheckState(ifx, CheckState.Unchecked)
        Next
    End Sub
End Class

''' <summary>ShowSourceDoc from a grid row through ExecDLL, and ShowSource by menu text (src/ADLINK.vb).</summary>
Public Class LinkTests
    ''' <summary>
    ''' Each test opens a fresh report form through StartWithQuotation and closes it at the end.
    ''' </summary>
    Private frm As OEOutsQuote

    Private Sub StartWithQuotation(ByVal user As String, ParamArray statements() As String)
        ' The quotation Q7 belongs to branch 12, and its customer is C1.
        Seed({"insert into glmast (brancode,vochtype,vochno,vochdate,corrcode) values (12,'SQT','Q7','2026-11-20','C1')",
              "insert into ictran (brancode,vochtype,vochno,vochdate,tranno,itemcode,qty,netamnt,drcrsign) values (12,'SQT','Q7','2026-11-20',1,'I1',2,20,-1)"}.Concat(statements).ToArray())
        frm = Start(user, 12)
        frm.Show()
        ' The report date is set after the document date, and row 0 of the grid then leads to Q7.
        frm.calcdate.Value = #12/15/2026#
        frm.cmdShowReport.PerformClick()
        ' Clearing the block means a later assert sees only what a double-click passed.
        OESQTENTRY.MainClass.LastBlock = ""
    End Sub

    Private Function DoubleClick(ByVal row As Integer) As Form
        ' The private handler is called for column 3 of the given row; the result is the form or
        ' message box that the click shows, or Nothing when none is shown.
        Return Answer(Sub() CallPrivate(frm, "DataGridView1_CellDoubleClick", frm.DataGridView1, New DataGridViewCellEventArgs(3, row)), AddressOf Dismiss)
    End Function

    <Fact>
    Public Sub DoubleClickOpensTheSqtEntryComponentWithTheLink()
        ' A parent menu row, with no form type or parameter, comes first and is passed over.
        StartWithQuotation("admin", "insert into admenu (moduleid,menuid,menulevel,menudesc,submenu) values ('OE','OE',1,'Sales',1)")
        Dim screen = DoubleClick(0)
        Assert.Equal("OESQTENTRY", screen.Name)
        Assert.Equal("Sales Quotation", screen.Text)
        Dim block = OESQTENTRY.MainClass.LastBlock
        ' The admin gets 1111100 and FPAR carries SQT, which the opened screen needs to know its
        ' voucher type.
        For Each part In {"<BID>12</BID>", "<LINKBRANCH>12</LINKBRANCH>", "<LINKDOC>Q7</LINKDOC>", "<ACCESS>1111100</ACCESS>", "<FPAR>SQT</FPAR>", "<UID>admin</UID>", "<YID>2026</YID>"}
            Assert.Contains(part, block)
        Next
        frm.Close()
    End Sub

    <Fact>
    Public Sub PlainUserGetsTheRightsOfTheSqtMenu()
        StartWithQuotation("clerk")
        Assert.NotNull(DoubleClick(0))
        ' A plain user gets the flags of their own OESQT rights row.
        Assert.Contains("<ACCESS>1010100</ACCESS>", OESQTENTRY.MainClass.LastBlock)
        frm.Close()
    End Sub

    <Fact>
    Public Sub GuardsOpenNothing()
        ' Without view rights, neither a header click (row -1) nor row 0 opens the component.
        StartWithQuotation("clerk", "update aduserauth set alowview=0 where menuid='OESQT'")
        Assert.Null(DoubleClick(-1))
        Assert.Null(DoubleClick(0))
        Assert.Equal("", OESQTENTRY.MainClass.LastBlock)
        frm.Close()
        ' A menu that names a missing DLL sets sDllExist to False and shows nothing.
        StartWithQuotation("admin", "update admenu set dllname='NOSUCHDLL' where menuid='OESQT'")
        Assert.Null(DoubleClick(0))
        Assert.False(sDllExist)
        frm.Close()
        ' A component file without a MainClass fails, and its error is shown.
        StartWithQuotation("admin", "update admenu set dllname='xunit.core' where menuid='OESQT'")
        Dim box = DoubleClick(0)
        Assert.Contains("MainClass", MessageOf(box))
        frm.Close()
    End Sub

    <Fact>
    Public Sub ShowSourceOpensTheMenusFormWithItsRights()
        ' With edit at 0 and print null, the clerk's five flags come out as 10101.
        Seed("update aduserauth set alowedt=0,alowprnt=null where menuid='OEOUTSQUOTE'")
        Start("clerk", 1).Dispose()
        ' The menu text is matched without regard to case.
        Dim opened = Answer(Sub() ShowSource("outstanding QUOTATIONS", "D1", 1), AddressOf Dismiss)
        Assert.IsType(Of OEOutsQuote)(opened)
        Assert.Equal({"OEOUTSQUOTE", "Outstanding Quotations", "OEOutsQuote", "", "OE", "OEOUTSQUOTE_IXVOTIA", "10101", "D1"},
                     {sMenuid, sMenudesc, sFormname, sFormpara, sModuleId, sDLLName, sAccess, sLinkDoc})
        Start("admin", 1).Dispose()
        Assert.NotNull(Answer(Sub() ShowSource("Outstanding Quotations", "D2", 1), AddressOf Dismiss))
        Assert.Equal("11111", sAccess)
        Assert.Null(Answer(Sub() ShowSource("No Such Menu", "D3", 1), AddressOf Dismiss))
        ' An unknown menu blanks sMenuid but keeps sAccess from the previous call, while sMenudesc
        ' and sLinkDoc take the values passed in.
        Assert.Equal({"", "11111", "No Such Menu", "D3"}, {sMenuid, sAccess, sMenudesc, sLinkDoc})
    End Sub
End Class

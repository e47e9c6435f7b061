''' <summary>GenrGLLink and RemoveGLLink (src/ADGLLink.vb) on the database, one voucher per family.</summary>
Public Class GlLinkTests
    ''' <summary>
    ''' Column lists for the ictran lines and glmast headers; each test appends its own value tuples
    ''' in this column order.
    ''' </summary>
    Private Const Lines As String = "insert into ictran (brancode,vochtype,vochno,vochdate,tranno,trantype,itemcode,qty,amount,netamnt,costamnt,amtbcomm2,commamnt,pctrcode,pctrdesc) values "
    Private Const Head As String = "insert into glmast (brancode,vochtype,vochno,vochdate,fmbrancode,tobrancode,corrcode,prtyname,refno,spercode,cartcode,cartamnt,commcode2,commamnt2,plumbcode,plumbchgs,cardcode,cardchgs,adjcode,adjamnt,cashcode,collcash,cheqcode,collcheq,cardcd,collcard) values "

    ''' <summary>
    ''' The module's session values point at the test database, and the empty year tag makes the
    ''' posting code use tables without a year suffix.
    ''' </summary>
    Public Sub New()
        dsnCompType = "PGSQL" : dsnCompStr = ConnStr : sYearTag = ""
    End Sub

    ''' <summary>Items I1 and I2 share control C1; I3 has control C2.</summary>
    Private Sub Voucher(ParamArray statements() As String)
        ' Every voucher starts from the same item setup: control C1 gives the accounts PUR1, SAL1,
        ' CON1 and COM1, and C2 gives PUR2, SAL2, CON2 and COM2. The expected rows use them as the
        ' purchase, sales, consumption and commission accounts, and branch 1's COMMPAY is the
        ' commission-payable account.
        Reset({"insert into icitemctrl values ('C1','PUR1','SAL1','CON1','COM1'),('C2','PUR2','SAL2','CON2','COM2')",
               "insert into icitems values ('I1','Pipe','B','B','C','C1'),('I2','Elbow','B','B','C','C1'),('I3','Valve','B','B','C','C2')",
               "insert into adsetup values (1,'COMMPAY',0)"}.Concat(statements).ToArray())
    End Sub

    ''' <summary>GenrGLLink, failing the test with the message it shows.</summary>
    Private Sub Post(ByVal branch As Integer, ByVal type As String, ByVal number As String)
        ' Dismiss answers any dialog that GenrGLLink raises; a non-null box means it showed a
        ' message, and that message becomes the failure.
        Dim box = Answer(Sub() GenrGLLink(branch, type, number), AddressOf Dismiss)
        If box IsNot Nothing Then Assert.Fail(MessageOf(box))
    End Sub

    ''' <summary>The live gltranlink rows of a type as "tranno dr>cr dramount/cramount drremarks|crremarks".</summary>
    Private Function Links(ByVal type As String) As String()
        ' The type is joined into the SQL. Ordering null tranno first puts the summed COGS and
        ' receivable rows of a sale ahead of the item rows, and iscancel=0 hides rows that were
        ' cancelled.
        Return Rows("select * from gltranlink where vochtype='" & type & "' and iscancel=0 order by tranno nulls first,dracctcode,cracctcode").Rows.Cast(Of DataRow).Select(
            Function(r) CStr(r("tranno") & " " & r("dracctcode") & ">" & r("cracctcode") & " " & r("dramount") & "/" & r("cramount") & " " & r("drremarks") & "|" & r("crremarks"))).ToArray()
    End Function

    Private Function Memo(ByVal type As String) As String()
        ' One element means every row of the type carries the same debit and credit memo.
        Return Rows("select distinct drremarksm||'|'||crremarksm as m from gltranlink where vochtype='" & type & "'").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("m"))).ToArray()
    End Function

    <Fact>
    Public Sub TransfersPostPerItemAndARerunLeavesOneSet()
        ' Branch 1 sends T1 to branch 2 under the account TRF. Branch 2's lines are I1 for 100 and
        ' I3 for 50, and branch 1's line is I1 for 30.
        Voucher(Head & "(1,'INT','T1','2026-05-01',1,2,'TRF','Branch Two','R1',null,null,0,null,0,null,0,null,0,null,0,null,0,null,0,null,0)",
                Lines & "(2,'INT','T1','2026-05-01',1,null,'I1',2,100,100,0,0,0,1,'P'),(2,'INT','T1','2026-05-01',2,null,'I3',1,50,50,0,0,0,1,'P'),(1,'INT','T1','2026-05-01',1,null,'I1',3,30,30,0,0,0,1,'P')")
        ' Each posting is run twice; the expected single set shows that a rerun replaces the
        ' earlier rows.
        Post(2, "INT_ADD", "T1")
        Post(2, "INT_ADD", "T1")
        ' The receiving side debits each item's purchase account (PUR1 for I1, PUR2 for I3)
        ' against TRF, and prtyname fills the Vendor text.
        Assert.Equal({"1 PUR1>TRF 100.00/100.00 Purchased Item: Pipe Vendor: Branch Two|Purchased Item: Pipe Vendor: Branch Two",
                      "2 PUR2>TRF 50.00/50.00 Purchased Item: Valve Vendor: Branch Two|Purchased Item: Valve Vendor: Branch Two"}, Links("INT"))
        Post(1, "INT_LESS", "T1")
        Post(1, "INT_LESS", "T1")
        ' The sending side credits the sales account and uses "Customer" in its remarks; Contains
        ' is needed because Links also returns branch 2's rows.
        Assert.Contains("1 TRF>SAL1 30.00/30.00 Sold Item: Pipe Customer: Branch Two|Sold Item: Pipe Customer: Branch Two", Links("INT"))
        ' Three rows in total, counting cancelled ones: the two reruns add no rows.
        Assert.Equal(3, Rows("select * from gltranlink").Rows.Count)
    End Sub

    <Fact>
    Public Sub ConsumptionReturnsAndAdjustmentsPostOneSummedRowPerGroup()
        ' Each case pairs a voucher type with its expected first row. RET swaps the accounts of
        ' DSP, and ADJ keeps DSP's direction with its own memo.
        For Each c In {({"DSP", "1 CON1>PUR1 50.00/50.00 TO RECORD CONSUMPTION |TO RECORD CONSUMPTION "}),
                       ({"RET", "1 PUR1>CON1 50.00/50.00 TO RECORD CONSUMPTION |TO RECORD CONSUMPTION "}),
                       ({"ADJ", "1 CON1>PUR1 50.00/50.00 TO RECORD ADJUSTMENT |TO RECORD ADJUSTMENT "})}
            ' I1 (cost -30) and I2 (cost 20) share control C1 and profit centre 1. The expected
            ' 50.00 equals 30 + 20, so the costs are summed without their sign. I3 is in C2 and
            ' centre 2, which gives the second row.
            Voucher("insert into glmast (brancode,vochtype,vochno,vochdate,refno) values (1,'" & c(0) & "','V1','2026-05-01','R1')",
                    Lines & "(1,'" & c(0) & "','V1','2026-05-01',1,null,'I1',2,0,0,-30,0,0,1,'P'),(1,'" & c(0) & "','V1','2026-05-01',2,null,'I2',1,0,0,20,0,0,1,'P'),(1,'" & c(0) & "','V1','2026-05-01',3,null,'I3',1,0,0,5,0,0,2,'Q')")
            Post(1, c(0), "V1")
            Assert.Equal(c(1), Links(c(0)).First)
            Assert.Equal(2, Links(c(0)).Length)
            ' A summed row carries no item: its item number is 0, its item code is blank and its
            ' quantity is 0. Only refno comes from the glmast header.
            Dim row = Rows("select ictranno,itemcode,qty,refno from gltranlink where pctrcode=1").Rows(0)
            Assert.Equal({"0", "", "0.00", "R1"}, row.ItemArray.Select(Function(v) CStr(v.ToString)))
            ' The memo is the text after the "|" of the expected row, on both sides.
            Assert.Equal({c(1).Split("|"c).Last & "|" & c(1).Split("|"c).Last}, Memo(c(0)))
        Next
    End Sub

    <Fact>
    Public Sub ImportPostsOneSidedItemRowsAndTheAccountsRows()
        ' The first line has amount 90 and netamnt 100. The second line is typed ACCOUNTS, and the
        ' ictranaccts row adds FREIGHT 15 at tranno 5.
        Voucher(Head & "(1,'IMP','M1','2026-05-01',null,null,'VEND','Acme','R1',null,null,0,null,0,null,0,null,0,null,0,null,0,null,0,null,0)",
                Lines & "(1,'IMP','M1','2026-05-01',1,null,'I1',2,90,100,0,0,0,1,'P'),(1,'IMP','M1','2026-05-01',2,'ACCOUNTS','I2',1,7,7,0,0,0,1,'P')",
                "insert into ictranaccts values (1,'IMP','M1','2026-05-01',5,'ACCOUNTS','FREIGHT',15,0)")
        Post(1, "IMP", "M1")
        ' Import rows are one-sided: VEND is credited with the amount (90), and PUR1 is debited
        ' with netamnt (100) in a separate row. The ACCOUNTS-typed item line posts nothing, and
        ' the freight row credits FREIGHT.
        Assert.Equal({"1 >VEND 0.00/90.00 |Purchased Item: Pipe Vendor: Acme", "1 PUR1> 100.00/0.00 Purchased Item: Pipe Vendor: Acme|",
                      "5 >FREIGHT 0.00/15.00 |Import Purchased Vendor: Acme"}, Links("IMP"))
    End Sub

    <Fact>
    Public Sub PurchasesAndReturnsPostItemsAndCartage()
        ' Each case pairs PUR or PRT with its first item row. PRT swaps the vendor and purchase
        ' accounts and adds "Returned" to the text.
        For Each c In {({"PUR", "1 PUR1>VEND 100.00/100.00 Purchased Item: Pipe Vendor: Acme"}), ({"PRT", "1 VEND>PUR1 100.00/100.00 Purchased Returned Item: Pipe Vendor: Acme"})}
            Voucher(Head & "(1,'" & c(0) & "','P1','2026-05-01',null,null,'VEND','Acme','R1',null,'CART',12,null,0,null,0,null,0,null,0,null,0,null,0,null,0)",
                    Lines & "(1,'" & c(0) & "','P1','2026-05-01',1,null,'I1',2,90,100,0,0,0,1,'P'),(1,'" & c(0) & "','P1','2026-05-01',2,null,'I3',1,40,40,0,0,0,1,'P')")
            ' Posting twice must still leave three rows: I1, I3 and cartage.
            Post(1, c(0), "P1")
            Post(1, c(0), "P1")
            Dim got = Links(c(0))
            Assert.Equal(3, got.Length)
            Assert.StartsWith(c(1), got(0))
            ' Cartage goes to tranno 101 as CART debited against VEND, and the shared prefix shows
            ' that this is so for both PUR and PRT.
            Assert.StartsWith("101 CART>VEND 12.00/12.00 To Record Cartage Expenses", got(2))
            Assert.Equal({"TO RECORD PURCHASES |TO RECORD PURCHASES "}, Memo(c(0)))
        Next
    End Sub

    <Fact>
    Public Sub SalesPostReceivableItemsCommissionChargesCollectionsAndCogs()
        ' The header sets every charge and collection, from cartage 1 up to card collection 8. I1
        ' has cost -60, amtbcomm2 110 and commission 3; I2 has cost 40, amtbcomm2 55 and no
        ' commission.
        Voucher(Head & "(1,'CSL','S1','2026-05-01',null,null,'CUST','Buyer','R1','SPER','CART',1,'COMM2',2,'PLMB',3,'CARD',4,'ADJ',5,'CASH',6,'CHEQ',7,'CRDC',8)",
                Lines & "(1,'CSL','S1','2026-05-01',1,null,'I1',2,100,100,-60,110,3,1,'P'),(1,'CSL','S1','2026-05-01',2,null,'I2',1,50,50,40,55,0,1,'P')")
        Post(1, "CSL", "S1")
        ' COGS sums to 100 (60 + 40) and the receivable to 165 (110 + 55), both without a tranno.
        ' Sales are credited per item at netamnt. Only I1 has a commission row, and header rows
        ' run from 101 on, with 106 left out because the rounding of 5 is positive.
        Assert.Equal({" CON1>PUR1 100.00/100.00 To Record COGS Customer: Buyer|To Record COGS Customer: Buyer",
                      " CUST> 165.00/0.00 To Record Receivable Customer: Buyer|",
                      "1 >SAL1 0.00/100.00 |Sold Item: Pipe Customer: Buyer",
                      "1 COM1>SPER 3.00/3.00 To Record Commission Item: Pipe Vendor: Buyer|To Record Commission Item: Pipe Vendor: Buyer",
                      "2 >SAL1 0.00/50.00 |Sold Item: Elbow Customer: Buyer",
                      "101 >COMM2 0.00/2.00 |To Record Commission Payable",
                      "102 CUST>CART 1.00/1.00 To Record Cartage Expenses|To Record Cartage Expenses",
                      "103 CUST>PLMB 3.00/3.00 To Record Plumbering Expenses|To Record Plumbering Expenses",
                      "104 CUST>CARD 4.00/4.00 To Record Card Expenses|To Record Card Expenses",
                      "105 CUST>ADJ 5.00/5.00 To Record Rounding Adjustment|To Record Rounding Adjustment",
                      "107 CASH>CUST 6.00/6.00 To Record Cash Collection|To Record Cash Collection",
                      "108 CHEQ>CUST 7.00/7.00 To Record Cheque Collection|To Record Cheque Collection",
                      "109 CRDC>CUST 8.00/8.00 To Record Collection via Debit/Credit Card|To Record Collection via Debit/Credit Card"}, Links("CSL"))
        Assert.Equal({"TO RECORD SALES |TO RECORD SALES "}, Memo("CSL"))
        ' A negative rounding goes to 106 with the accounts swapped; zero amounts write no header row.
        exec_sql(dsnCompType, ConnStr, "update glmast set adjamnt=-0.25,cartamnt=0,commamnt2=0,plumbchgs=null,cardchgs=0,collcash=0,collcheq=null,collcard=0")
        Post(1, "CSL", "S1")
        ' Item rows start with "1 " or "2 ", so the "10" filter keeps only header rows; the single
        ' row left is 106, with ADJ debited.
        Assert.Equal({"106 ADJ>CUST 0.25/0.25 To Record Rounding Adjustment|To Record Rounding Adjustment"}, Links("CSL").Where(Function(l) l.StartsWith("10")))
    End Sub

    <Fact>
    Public Sub SalesReturnsReverseTheSalesRows()
        ' The rounding here is -5, and I2's cost is 0.
        Voucher(Head & "(1,'SRT','R1','2026-05-01',null,null,'CUST','Buyer','R1','SPER','CART',1,'COMM2',2,'PLMB',3,'CARD',4,'ADJ',-5,'CASH',6,'CHEQ',7,'CRDC',8)",
                Lines & "(1,'SRT','R1','2026-05-01',1,null,'I1',2,100,100,-60,110,3,1,'P'),(1,'SRT','R1','2026-05-01',2,null,'I2',1,50,50,0,55,0,1,'P')")
        Post(1, "SRT", "R1")
        ' Returns post COGS per item and skip I2, whose cost is 0. They credit CUST per item with
        ' no receivable row and reverse the commission. The -5 rounding appears at 105 as CUST>ADJ
        ' with nothing at 104, and the commission payable moves from COMM2 to branch 1's COMMPAY
        ' at 109.
        Assert.Equal({"1 PUR1>CON1 60.00/60.00 To Record COGS Item: Pipe Vendor: Buyer|To Record COGS Item: Pipe Vendor: Buyer",
                      "1 SAL1>CUST 100.00/100.00 Sold Returned Item: Pipe Customer: Buyer|Sold Returned Item: Pipe Customer: Buyer",
                      "1 SPER>COM1 3.00/3.00 To Record Commission Item: Pipe Vendor: Buyer|To Record Commission Item: Pipe Vendor: Buyer",
                      "2 SAL1>CUST 50.00/50.00 Sold Returned Item: Elbow Customer: Buyer|Sold Returned Item: Elbow Customer: Buyer",
                      "101 CART>CUST 1.00/1.00 To Record Cartage Expenses|To Record Cartage Expenses",
                      "102 PLMB>CUST 3.00/3.00 To Record Plumbering Expenses|To Record Plumbering Expenses",
                      "103 CARD>CUST 4.00/4.00 To Record Card Expenses|To Record Card Expenses",
                      "105 CUST>ADJ 5.00/5.00 To Record Rounding Adjustment|To Record Rounding Adjustment",
                      "106 CUST>CASH 6.00/6.00 To Record Cash Collection|To Record Cash Collection",
                      "107 CUST>CHEQ 7.00/7.00 To Record Cheque Collection|To Record Cheque Collection",
                      "108 CUST>CRDC 8.00/8.00 To Record Collection via Debit/Credit Card|To Record Collection via Debit/Credit Card",
                      "109 COMM2>COMMPAY 2.00/2.00 To Record Commission Payable|To Record Commission Payable"}, Links("SRT"))
        Assert.Equal({"TO RECORD SALES RETURNS |TO RECORD SALES RETURNS "}, Memo("SRT"))
    End Sub

    <Fact>
    Public Sub PayrollVouchersPostPerEmployee()
        ' Two advance lines for E1 (10 and 15) and two loan lines for E2 (40 and 60). The payroll
        ' lines give E1 net pay of 100 and 20, and E2 net pay of 0.
        Voucher("insert into hrtran (brancode,vochtype,vochno,vochdate,empcode,corrcode,advamnt,loanamnt,netpay,remarks,bremarks,cheqno) values " &
                "(1,'HRADV','H1','2026-05-01','E1','BANK',10,0,0,'adv','bank adv','C9'),(1,'HRADV','H1','2026-05-01','E1','BANK',15,0,0,'adv','bank adv','C9')," &
                "(1,'HRLOAN','H2','2026-05-01','E2','BANK',0,40,0,'loan','bank loan','C8'),(1,'HRLOAN','H2','2026-05-01','E2','BANK',0,60,0,'loan','bank loan','C8')," &
                "(1,'HRPRL','H3','2026-05-01','E1',null,0,0,100,'','',''),(1,'HRPRL','H3','2026-05-01','E1',null,0,0,20,'','',''),(1,'HRPRL','H3','2026-05-01','E2',null,0,0,0,'','','')")
        Post(1, "HRADV", "H1")
        Post(1, "HRLOAN", "H2")
        Post(1, "HRPRL", "H3")
        ' Lines of one employee are summed (10 + 15 = 25), and remarks and bremarks become the
        ' debit and credit remarks.
        Assert.Equal({"1 E1>BANK 25.00/25.00 adv|bank adv"}, Links("HRADV"))
        ' For advances, refno takes the cheque number from hrtran.
        Assert.Equal("C9", Rows("select refno from gltranlink where vochtype='HRADV'").Rows(0)(0))
        Assert.Equal({"1 E2>BANK 100.00/100.00 loan|bank loan"}, Links("HRLOAN"))
        ' Payroll debits 410024 with the employee's summed net pay (120) and credits the employee;
        ' E2's zero pay writes no row.
        Assert.Equal({"1 410024>E1 120.00/120.00 TO RECORD SALARY PAYABLE |TO RECORD SALARY PAYABLE "}, Links("HRPRL"))
    End Sub

    <Fact>
    Public Sub RemoveFlagsTheVoucherAndAFailingStatementStops()
        ' P1 has one link row whose iscancel is null, so the test checks that the null flag is set
        ' too.
        Voucher("insert into gltran values (1,'PUR','P1',0),(1,'PUR','P2',0)",
                "insert into gltranlink (brancode,vochtype,vochno,tranno,iscancel) values (1,'PUR','P1',1,0),(1,'PUR','P1',2,null),(1,'PUR','P2',1,0)")
        ' Only P1 is flagged, in both gltran and gltranlink; P2 stays at 0.
        RemoveGLLink(1, "PUR", "P1")
        Assert.Equal({"P1 1", "P2 0"}, Rows("select vochno||' '||iscancel as v from gltran order by 1").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Assert.Equal({"P1 1", "P1 1", "P2 0"}, Rows("select vochno||' '||iscancel as v from gltranlink order by 1").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        ' With the link table dropped, the cancel statement on gltranlink is bound to fail.
        exec_sql(dsnCompType, ConnStr, "drop table gltranlink")
        Dim box = Answer(Sub() GenrGLLink(1, "PUR", "P2"), AddressOf Dismiss)
        Assert.Contains("gltranlink", MessageOf(box))
        ' After " - ", the message holds the statement that failed.
        Assert.StartsWith("update gltranlink set iscancel=1", MessageOf(box).Split({" - "}, StringSplitOptions.None)(1))
        ' gltran's flag was set before the failing statement, and it stays at 1.
        Assert.Equal("1", Rows("select iscancel from gltran where vochno='P2'").Rows(0)(0).ToString)
    End Sub
End Class

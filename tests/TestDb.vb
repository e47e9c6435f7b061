<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
''' <summary>
''' Test helpers: a fresh PostgreSQL test database with the shipped schema and the T-SQL
''' stand-ins, a seeded session, the component started as the host starts it, and a timer that
''' answers a modal window.
''' </summary>
Module TestDb
    Public Const ConnStr As String = "Host=localhost;Username=oeq;Password=oeq;Database=oeq_test"
    Public ReadOnly RepoDir As String = FindRepo()
    Private Function FindRepo() As String
        Dim d As String = AppDomain.CurrentDomain.BaseDirectory
        While Not IO.File.Exists(IO.Path.Combine(d, "src", "schema.sql"))
            d = IO.Path.GetDirectoryName(d)
        End While
        Return d
    End Function
    ''' <summary>Empty tables, then the statements given, one per string.</summary>
    Public Sub Reset(ParamArray statements() As String)
        Dim sql As String = "drop schema public cascade; create schema public;" & IO.File.ReadAllText(IO.Path.Combine(RepoDir, "src", "schema.sql")) & IO.File.ReadAllText(IO.Path.Combine(RepoDir, "stubs", "tsql.sql"))
        For Each s As String In {sql}.Concat(statements)
            Assert.Equal("", exec_sql("PGSQL", ConnStr, s))
        Next
    End Sub
    Public Function Rows(ByVal sql As String) As DataTable
        Return getdata("PGSQL", ConnStr, sql)
    End Function
    ''' <summary>A company with branches 1, 2 and 12, the admin (A) and clerk (plain) users, the menus.</summary>
    Public Sub Seed(ParamArray statements() As String)
        Reset({"insert into adcomp values ('1','Demo Co','DEMO CO PRINT')",
              "insert into adbranch values ('1',1,'Main'),('1',2,'North'),('1',12,'Harbour')",
              "insert into adyear values ('2026','')",
              "insert into aduser values ('admin','Admin','A'),('clerk','Clerk','U')",
              "insert into adsetup values (1,'220100',0),(2,'220100',0),(12,'220100',0)",
              "insert into admenu values ('OE','OEOUTSQUOTE',2,'Outstanding Quotations',0,0,0,'OEOUTSQUOTE_IXVOTIA','OEQ','R','OEOutsQuote','',0,0,'1'),('OE','OESQT',2,'Sales Quotation',0,0,0,'OESQTENTRY','SQT','T','OESQTENTRY','SQT',0,0,'1')",
              "insert into aduserauth values ('clerk','OESQT',1,1,0,1,0,1,1,1),('clerk','OEOUTSQUOTE',1,1,1,1,1,1,1,1)"}.Concat(statements).ToArray())
    End Sub
    ''' <summary>The component started as the host starts it, with its folders pointed at the test's.</summary>
    Public Function Start(ByVal user As String, ByVal branch As Integer, Optional ByVal access As String = "1111111") As OEOutsQuote
        Dim block As String = "<CTYPE>PGSQL</CTYPE><CSTR>" & ConnStr & "</CSTR><CID>1</CID><BID>" & branch & "</BID><UID>" & user & "</UID>"
        block &= "<MDES>Outstanding Quotations</MDES><FPAR></FPAR><YID>2026</YID><ACCESS>" & access & "</ACCESS><LINKDOC></LINKDOC>"
        Dim frm As OEOutsQuote = New MainClass().callform(block)
        sComponentPath = AppDomain.CurrentDomain.BaseDirectory
        sStartupPath = IO.Path.Combine(IO.Path.GetTempPath(), "oeq-test")
        IO.Directory.CreateDirectory(IO.Path.Combine(sStartupPath, "parameters"))
        Return frm
    End Function
    ''' <summary>Runs act on the first modal window that opens while run runs, and returns it.</summary>
    Public Function Answer(ByVal run As Action, ByVal act As Action(Of Form)) As Form
        Dim seen As Form = Nothing
        Dim t As New Timer With {.Interval = 150}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Modal AndAlso seen Is Nothing Then
                                       t.Stop()
                                       seen = f
                                       act(f)
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        run()
        t.Stop()
        Return seen
    End Function
    Public Function MessageOf(ByVal box As Form) As String
        Return box.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
    End Function
    ''' <summary>Calls one of the form's private members, as its events and keys do.</summary>
    Public Function CallPrivate(ByVal frm As OEOutsQuote, ByVal name As String, ParamArray args() As Object) As Object
        Return GetType(OEOutsQuote).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, args)
    End Function
    Public Sub Dismiss(ByVal f As Form)
        f.Close()
    End Sub
End Module

''' <summary>
''' The component's start. The host loads this DLL, creates MainClass late-bound and calls
''' callform with its tag block (see ShowSource and ShowSourceDoc for the tags), then shows the
''' form that it returns.
''' </summary>
Public Class MainClass
    Public Function callform(ByVal mstrPass As String) As Object
        ' The host loads this DLL from its components folder; what it references (the toolbar
        ' images' resource reader among them) is looked for there too.
        RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf FromComponentFolder
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf FromComponentFolder
        dsnCompType = GetTag(mstrPass, "CTYPE")
        dsnCompStr = GetTag(mstrPass, "CSTR")
        sCompCode = GetTag(mstrPass, "CID")
        sBranCode = GetTag(mstrPass, "BID")
        sUserId = GetTag(mstrPass, "UID")
        sMenudesc = GetTag(mstrPass, "MDES")
        sFormpara = GetTag(mstrPass, "FPAR")
        sYearId = GetTag(mstrPass, "YID")
        sAccess = GetTag(mstrPass, "ACCESS")
        sLinkDoc = GetTag(mstrPass, "LINKDOC")
        sStartupPath = Application.StartupPath
        sComponentPath = System.IO.Path.Combine(sStartupPath, "components")
        sDTDefaultFMT = "dd/MMM/yyyy"
        sDtQuery = "yyyy-MM-dd"
        mcalcdate = Today
        Dim dt As DataTable = getdata(dsnCompType, dsnCompStr, "select compname,compnameprint from adcomp where compcode=@p0", sCompCode)
        If dt.Rows.Count > 0 Then
            sCompName = dt.Rows(0)("compname") & ""
            scompnameprint = dt.Rows(0)("compnameprint") & ""
        End If
        dtbranches = getdata(dsnCompType, dsnCompStr, "select brancode,brandesc from adbranch where compcode=@p0 order by brancode", sCompCode)
        snoofbranches = dtbranches.Rows.Count
        sYearTag = getitem(dsnCompType, dsnCompStr, "select yeartag from adyear where yearid=@p0", sYearId).Trim
        sUserType = getitem(dsnCompType, dsnCompStr, "select usertype from aduser where userid=@p0", sUserId).Trim
        sReportLimitDays = Val(getitem(dsnCompType, dsnCompStr, "select rptlimitdays from adsetup where brancode=@p0", CInt(Val(sBranCode))))
        Return New OEOutsQuote
    End Function
    Private Shared Function FromComponentFolder(ByVal sender As Object, ByVal e As ResolveEventArgs) As System.Reflection.Assembly
        Dim mFile As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(MainClass).Assembly.Location), New System.Reflection.AssemblyName(e.Name).Name & ".dll")
        Return If(System.IO.File.Exists(mFile), System.Reflection.Assembly.LoadFrom(mFile), Nothing)
    End Function
    Private Function GetTag(ByVal mstrPass As String, ByVal mTag As String) As String
        Dim mStart As Integer = mstrPass.IndexOf("<" & mTag & ">")
        If mStart < 0 Then Return ""
        mStart += mTag.Length + 2
        Dim mEnd As Integer = mstrPass.IndexOf("</" & mTag & ">", mStart)
        Return If(mEnd < 0, "", mstrPass.Substring(mStart, mEnd - mStart))
    End Function
End Class

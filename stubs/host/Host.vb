''' <summary>
''' Stand-in for the ERP's main program (the host), which is not part of this component. It builds
''' the tag block for the user, branch and PostgreSQL connection it is given, loads
''' components\OEOUTSQUOTE_IXVOTIA.dll from its own folder, calls MainClass.callform and shows
''' the form with ShowDialog.
''' Use: Host.exe user branch connection-string
''' </summary>
Module Host
    Sub Main(ByVal args() As String)
        Dim sUser As String = args(0), sBranch As String = args(1), sConn As String = args(2)
        Const MenuId As String = "OEOUTSQUOTE"
        Dim sMenuDesc As String = "", sAccess As String = "", sCompCode As String = "", sYearId As String = ""
        Using cn As New Npgsql.NpgsqlConnection(sConn)
            cn.Open()
            Dim sUserType As String = Scalar(cn, "select usertype from aduser where userid=@p0", sUser)
            sMenuDesc = Scalar(cn, "select menudesc from admenu where menuid=@p0", MenuId)
            sCompCode = Scalar(cn, "select compcode from adbranch where brancode=@p0", CInt(sBranch))
            sYearId = Scalar(cn, "select max(yearid) from adyear", Nothing)
            If sUserType = "A" Or sUserType = "S" Then
                sAccess = "1111111"
            Else
                Using cmd As New Npgsql.NpgsqlCommand("select alowadd,alowedt,alowdel,alowprnt,alowview,alowexport,alowemail from aduserauth where userid=@p0 and menuid=@p1", cn)
                    cmd.Parameters.AddWithValue("p0", sUser)
                    cmd.Parameters.AddWithValue("p1", MenuId)
                    Using rd = cmd.ExecuteReader()
                        Dim bRow As Boolean = rd.Read()
                        For i As Integer = 0 To 6
                            sAccess &= If(bRow AndAlso Val(rd(i) & "") >= 1, "1", "0")
                        Next
                    End Using
                End Using
            End If
        End Using
        Dim sPass As String = "<CTYPE>PGSQL</CTYPE><CSTR>" & sConn & "</CSTR><CID>" & sCompCode & "</CID>"
        sPass &= "<BID>" & sBranch & "</BID><UID>" & sUser & "</UID><MDES>" & sMenuDesc & "</MDES>"
        sPass &= "<FPAR></FPAR><YID>" & sYearId & "</YID><ACCESS>" & sAccess & "</ACCESS><LINKDOC></LINKDOC>"
        Dim sDll As String = System.IO.Path.Combine(Application.StartupPath, "components", "OEOUTSQUOTE_IXVOTIA.dll")
        Dim mAsm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sDll)
        Dim mInstance As Object = Activator.CreateInstance(mAsm.GetType("OEOUTSQUOTE_IXVOTIA.MainClass"))
        Dim obj As Object = mInstance.callform(sPass)
        obj.ShowDialog()
    End Sub
    Private Function Scalar(ByVal cn As Npgsql.NpgsqlConnection, ByVal sSql As String, ByVal oValue As Object) As String
        Using cmd As New Npgsql.NpgsqlCommand(sSql, cn)
            If oValue IsNot Nothing Then cmd.Parameters.AddWithValue("p0", oValue)
            Return cmd.ExecuteScalar() & ""
        End Using
    End Function
End Module

''' <summary>
''' Session values that MainClass.callform fills from the host's tag block and the database, and
''' the data functions, export and component loader that the forms and modules call.
''' </summary>
Module ADGlobal
    Public dsnCompType As String = "", dsnCompStr As String = ""
    Public sCompCode As String = "", sCompName As String = "", scompnameprint As String = ""
    Public sBranCode As String = "", dtbranches As New DataTable, snoofbranches As Integer = 0
    Public sUserId As String = "", sUserType As String = ""
    Public sYearId As String = "", sYearTag As String = ""
    Public sMenuid As String = "", sMenudesc As String = "", sMenuTag As String = "", sModuleId As String = ""
    Public sFormname As String = "", sFormpara As String = "", sDLLName As String = ""
    Public sAccess As String = "", sLinkDoc As String = ""
    Public sStartupPath As String = "", sComponentPath As String = ""
    Public mcalcdate As Date
    Public sDTDefaultFMT As String = "", sDtQuery As String = ""
    Public sReportLimitDays As Integer = 0
    Public sbranlist As String = ""
    Public sDLLNoofErrors As Integer = 0, sDLLErrMessage As String = ""
    ''' <summary>
    ''' The connection that the type names: MYSQL through MySql.Data, PGSQL through Npgsql (the
    ''' stand-in for SQL Server here), anything else through OleDb. Values in mParams go in as
    ''' @p0, @p1 and so on; OleDb takes them by position as ?.
    ''' </summary>
    Private Function OpenCommand(ByVal mType As String, ByVal mConnStr As String, ByVal mSql As String, ByVal mParams() As Object) As IDbCommand
        Dim cn As IDbConnection
        Select Case UCase(Trim(mType))
            Case "MYSQL" : cn = New MySql.Data.MySqlClient.MySqlConnection(mConnStr)
            Case "PGSQL" : cn = New Npgsql.NpgsqlConnection(mConnStr)
            Case Else
                cn = New System.Data.OleDb.OleDbConnection(mConnStr)
                mSql = System.Text.RegularExpressions.Regex.Replace(mSql, "@p\d+", "?")
        End Select
        cn.Open()
        Dim cmd As IDbCommand = cn.CreateCommand()
        cmd.CommandText = mSql
        For i As Integer = 0 To mParams.Length - 1
            Dim prm As IDbDataParameter = cmd.CreateParameter()
            prm.ParameterName = "@p" & i
            prm.Value = mParams(i)
            cmd.Parameters.Add(prm)
        Next
        Return cmd
    End Function
    Public Function getdata(ByVal mType As String, ByVal mConnStr As String, ByVal mSql As String, ByVal ParamArray mParams() As Object) As DataTable
        Dim dt As New DataTable
        Using cmd As IDbCommand = OpenCommand(mType, mConnStr, mSql, mParams), cn As IDbConnection = cmd.Connection, rd As IDataReader = cmd.ExecuteReader()
            For i As Integer = 0 To rd.FieldCount - 1
                dt.Columns.Add(rd.GetName(i), rd.GetFieldType(i))
            Next
            While rd.Read()
                Dim mValues(rd.FieldCount - 1) As Object
                rd.GetValues(mValues)
                dt.Rows.Add(mValues)
            End While
        End Using
        Return dt
    End Function
    ''' <summary>getdata with a first column "rowid" that numbers the rows from 1.</summary>
    Public Function getdataseq(ByVal mType As String, ByVal mConnStr As String, ByVal mSql As String, ByVal ParamArray mParams() As Object) As DataTable
        Dim dt As DataTable = getdata(mType, mConnStr, mSql, mParams)
        dt.Columns.Add("rowid", GetType(Integer)).SetOrdinal(0)
        For i As Integer = 0 To dt.Rows.Count - 1
            dt.Rows(i)("rowid") = i + 1
        Next
        Return dt
    End Function
    ''' <summary>The first value of the first row as text, "" when there is none.</summary>
    Public Function getitem(ByVal mType As String, ByVal mConnStr As String, ByVal mSql As String, ByVal ParamArray mParams() As Object) As String
        Dim dt As DataTable = getdata(mType, mConnStr, mSql, mParams)
        If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return ""
        Return dt.Rows(0)(0).ToString
    End Function
    ''' <summary>Runs a statement; returns "" when it succeeds, else the error's text.</summary>
    Public Function exec_sql(ByVal mType As String, ByVal mConnStr As String, ByVal mSql As String, ByVal ParamArray mParams() As Object) As String
        Try
            Using cmd As IDbCommand = OpenCommand(mType, mConnStr, mSql, mParams), cn As IDbConnection = cmd.Connection
                cmd.ExecuteNonQuery()
            End Using
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    ''' <summary>Writes the grid's header and rows to the file as comma-separated text.</summary>
    Public Sub ExportToCsV(ByVal mGrid As DataGridView, ByVal mFileName As String)
        Dim sb As New System.Text.StringBuilder
        Dim mCells As New List(Of String)
        For Each col As DataGridViewColumn In mGrid.Columns
            mCells.Add(CsvField(col.HeaderText))
        Next
        sb.AppendLine(String.Join(",", mCells))
        For Each row As DataGridViewRow In mGrid.Rows
            mCells.Clear()
            For Each cell As DataGridViewCell In row.Cells
                mCells.Add(CsvField(cell.FormattedValue & ""))
            Next
            sb.AppendLine(String.Join(",", mCells))
        Next
        System.IO.File.WriteAllText(mFileName, sb.ToString)
    End Sub
    Private Function CsvField(ByVal mText As String) As String
        If mText.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return mText
        Return """" & Replace(mText, """", """""") & """"
    End Function
    ''' <summary>
    ''' Opens another component of the ERP: loads components\name.dll, creates its MainClass,
    ''' calls callform with the tag block and shows the form it returns. sDllExist is False when
    ''' the file is not there; a failure sets sDLLNoofErrors and sDLLErrMessage.
    ''' </summary>
    Public Function ExecDLL(ByVal mDLLName As String, ByVal mstrPass As String, ByVal mRetType As String) As String
        sDLLNoofErrors = 0 : sDLLErrMessage = ""
        Dim mFile As String = System.IO.Path.Combine(sComponentPath, mDLLName & ".dll")
        sDllExist = System.IO.File.Exists(mFile)
        If Not sDllExist Then Return ""
        Try
            Dim mAsm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(mFile)
            Dim mInstance As Object = Activator.CreateInstance(mAsm.GetType(mDLLName & ".MainClass", True, True))
            Dim obj As Object = mInstance.callform(mstrPass)
            If mRetType = "FORM" Then
                obj.ShowDialog()
                obj.Dispose()
            End If
        Catch ex As Exception
            sDLLNoofErrors = 1
            sDLLErrMessage = If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ex.Message)
        End Try
        Return ""
    End Function
End Module

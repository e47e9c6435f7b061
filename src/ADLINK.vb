''' <summary>
''' Looks up a menu entry in admenu and opens the form it names as a modal dialog. For users who are
''' not type "A" or "S", the rights come from a join with aduserauth. ShowSource picks one entry by
''' its description. ShowSourceDoc picks voucher forms by their formpara and opens each one on a
''' given voucher. Both methods fill the shared globals (sMenuid, sFormname, sAccess and others) and
''' build a tag-delimited parameter string. Forms are created by reflection from the product name
''' plus the form name. The module fields mQuery and dtMenu are overwritten on every call.
''' </summary>
Module ADLink
''' <summary>
''' Read in ShowSourceDoc after ExecDLL: DLL errors are reported only while this is True.
''' </summary>
Public sDllExist As Boolean = True
Private FrmExist As Boolean = False
Private DLLExist As Boolean = False
Private mstrPass As String
Private mQuery As String
''' <summary>
''' Holds the result of the most recent menu query from either method, replaced on each call.
''' </summary>
Public dtMenu As DataTable
''' <summary>
''' Finds the first row in menuid order whose menudesc matches mMenuName and fills the globals from
''' it. The match is case-insensitive. If a row matches, the method opens that row's form by
''' reflection.
''' </summary>
Public Sub ShowSource(ByVal mMenuName As String, ByVal mlinkdoc As String, ByVal mlinkbran As Decimal)
    FrmExist = False
    DLLExist = False
    '----------------------------------------------------------------------------------
    sMenuid = ""
    sMenudesc = mMenuName
    sFormname = ""
    sFormpara = ""
    sModuleId = ""
    sDLLName = ""
    ' This default survives only when no row matches, and in that case FrmExist stays False and no
    ' form is shown.
    sAccess = "11111"
    ' Users of type "A" or "S" see every active, shown menu row with all rights forced to 1. Other
    ' users only get rows that have a matching aduserauth row with alowview of at least 1.
    If sUserType = "A" Or sUserType = "S" Then
        mQuery = "select a.moduleid,a.menuid,a.menulevel,a.menudesc,a.iconno,a.submenu,a.notshow,a.dllname,a.menutag,"
        mQuery = mQuery & "a.formtype, a.formname, a.formpara, a.iscancel,isnull(a.shortcut,0) as shortcut,a.productversion,"
        mQuery = mQuery & "1 as alowview,1 as alowadd,1 as alowedt,1 as alowdel,1 as alowprnt,1 as alowchck,"
        mQuery = mQuery & "1 as alowexport, 1 as alowemail "
        mQuery = mQuery & "from admenu a "
        mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) "
        mQuery = mQuery & "and (a.notshow is null or a.notshow<=0) "
        mQuery = mQuery & "order by a.menuid "
    Else
        mQuery = "select a.moduleid,a.menuid,a.menulevel,a.menudesc,a.iconno,a.submenu,a.notshow,a.dllname,a.menutag,"
        mQuery = mQuery & "a.formtype, a.formname, a.formpara, a.iscancel,isnull(a.shortcut,0) as shortcut,a.productversion,"
        mQuery = mQuery & "b.alowview,b.alowadd,b.alowedt,b.alowdel,b.alowprnt,b.alowchck,"
        mQuery = mQuery & "b.alowexport,b.alowemail "
        mQuery = mQuery & "from admenu a, aduserauth b "
        mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) "
        mQuery = mQuery & "and (a.notshow is null or a.notshow<=0) and (b.alowview is not null and b.alowview>=1) "
        ' Single quotes are doubled so the user id stays inside the SQL literal, e.g. O'Neil
        ' becomes O''Neil.
        mQuery = mQuery & "and a.menuid = b.menuid and b.userid='" & Replace(sUserId, "'", "''") & "' "
        mQuery = mQuery & "order by a.menuid "
    End If
    dtMenu = getdata(dsnCompType, dsnCompStr, mQuery)
    Dim I As Integer
    For I = 0 To dtMenu.Rows.Count - 1
        ' A null menudesc compares as an empty string. Both sides are upper-cased, so "sales
        ' entry" matches "SALES ENTRY".
        If mMenuName.ToUpper = UCase(IIf(IsDBNull(dtMenu.Rows(I)("menudesc")) = True, "", dtMenu.Rows(I)("menudesc"))) Then
            FrmExist = True
            sAccess = ""
            sMenuid = IIf(IsDBNull(dtMenu.Rows(I).Item("menuid")) = True, "", dtMenu.Rows(I).Item("menuid"))
            sMenudesc = IIf(IsDBNull(dtMenu.Rows(I).Item("menudesc")) = True, "", dtMenu.Rows(I).Item("menudesc"))
            sFormname = IIf(IsDBNull(dtMenu.Rows(I).Item("formname")) = True, "", dtMenu.Rows(I).Item("formname"))
            sFormpara = IIf(IsDBNull(dtMenu.Rows(I).Item("formpara")) = True, "", dtMenu.Rows(I).Item("formpara"))
            sModuleId = IIf(IsDBNull(dtMenu.Rows(I).Item("moduleid")) = True, "", dtMenu.Rows(I).Item("moduleid"))
            sDLLName = IIf(IsDBNull(dtMenu.Rows(I).Item("DLLName")) = True, "", dtMenu.Rows(I).Item("DLLName"))

            ' Builds five flag characters in the order add, edit, delete, print, view. A null
            ' value turns into "" through ToString, Val gives 0, and the flag is "0". For example,
            ' alowadd=1, alowedt=0, alowdel=0, alowprnt=2 and alowview=1 give "10011".
            sAccess = sAccess & IIf(Val(dtMenu.Rows(I).Item("AlowAdd").ToString) >= 1, "1", "0")
            sAccess = sAccess & IIf(Val(dtMenu.Rows(I).Item("AlowEdt").ToString) >= 1, "1", "0")
            sAccess = sAccess & IIf(Val(dtMenu.Rows(I).Item("AlowDel").ToString) >= 1, "1", "0")
            sAccess = sAccess & IIf(Val(dtMenu.Rows(I).Item("AlowPrnt").ToString) >= 1, "1", "0")
            sAccess = sAccess & IIf(Val(dtMenu.Rows(I).Item("AlowView").ToString) >= 1, "1", "0")
            Exit For
        End If
    Next
    sLinkDoc = mlinkdoc
    Dim obj As Object
    mstrPass = ""
    ' Tagged key/value string handed to the opened component. Values are concatenated as they are,
    ' with no escaping of angle brackets.
    mstrPass = mstrPass & "<CTYPE>" & dsnCompType & "</CTYPE>"
    mstrPass = mstrPass & "<CSTR>" & dsnCompStr & "</CSTR>"
    mstrPass = mstrPass & "<CID>" & sCompCode & "</CID>"
    mstrPass = mstrPass & "<BID>" & sBranCode & "</BID>"
    mstrPass = mstrPass & "<UID>" & sUserId & "</UID>"
    mstrPass = mstrPass & "<MDES>" & sMenudesc & "</MDES>"
    mstrPass = mstrPass & "<FPAR>" & sFormpara & "</FPAR>"
    mstrPass = mstrPass & "<YID>" & sYearId & "</YID>"
    mstrPass = mstrPass & "<ACCESS>" & sAccess & "</ACCESS>"
    mstrPass = mstrPass & "<LINKDOC>" & sLinkDoc & "</LINKDOC>"
    '----------------------------------------------------------------------------------
    If sDLLName.Trim.Length > 0 Then
        If Not System.IO.File.Exists(sStartupPath & "\components\" & sDLLName & ".dll") Then
            DLLExist = False
        Else
            DLLExist = True
        End If
    End If
    DLLExist = False
    If DLLExist Then
        Dim mAsm As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(sStartupPath & "\components\" & sDLLName & ".dll")
        Dim mType As Type = mAsm.GetType(UCase(sDLLName & ".MainClass"))
        Dim mInstance As Object = Activator.CreateInstance(mType)
        obj = mInstance.callform(mstrPass)
        obj.Showdialog()
        obj.Dispose()
        Exit Sub
    Else
        If FrmExist Then
            Dim mframe As String
            ' For example, product name "App" and form name "frmItem" give "App.frmItem". GetType
            ' is called with throwOnError and ignoreCase both True, so an unknown name raises an
            ' exception instead of returning Nothing.
            mframe = Application.ProductName & "." & sFormname
            Dim frmobj1 As Type = System.Type.GetType(mframe, True, True)
            obj = CType(Activator.CreateInstance(frmobj1), Form)
            ' ShowDialog blocks until the user closes the form, and only then is the form
            ' disposed.
            obj.Showdialog()
            obj.Dispose()
            On Error GoTo 0
        End If
    End If
End Sub

''' <summary>
''' Parameters are untyped Objects. Returns without querying when the branch is 0 or less, or when
''' the voucher type or number is blank after trimming.
''' </summary>
Public Sub ShowSourceDoc(ByVal m_brancode, ByVal m_vochtype, ByVal m_vochno)
    If m_brancode <= 0 Or Len(Trim(m_vochtype)) <= 0 Or Len(Trim(m_vochno)) <= 0 Then Exit Sub
    '----------------------------------------------------------------------------------
    sLinkDoc = m_vochno
    If sUserType = "A" Or sUserType = "S" Then
        mQuery = "select a.moduleid,a.menuid,a.menulevel,a.menudesc,a.iconno,a.submenu,a.notshow,a.dllname,a.menutag,"
        mQuery = mQuery & "a.formtype, a.formname, a.formpara, a.iscancel,isnull(a.shortcut,0) as shortcut,a.productversion,"
        mQuery = mQuery & "1 as alowview,1 as alowadd,1 as alowedt,1 as alowdel,1 as alowprnt,1 as alowchck,"
        mQuery = mQuery & "1 as alowexport, 1 as alowemail "
        mQuery = mQuery & "from admenu a "
        mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) "
        mQuery = mQuery & "and (a.notshow is null or a.notshow<=0) "
        mQuery = mQuery & "order by a.menuid "
    Else
        mQuery = "select a.moduleid,a.menuid,a.menulevel,a.menudesc,a.iconno,a.submenu,a.notshow,a.dllname,a.menutag,"
        mQuery = mQuery & "a.formtype, a.formname, a.formpara, a.iscancel,isnull(a.shortcut,0) as shortcut,a.productversion,"
        mQuery = mQuery & "b.alowview,b.alowadd,b.alowedt,b.alowdel,b.alowprnt,b.alowchck,"
        mQuery = mQuery & "b.alowexport,b.alowemail "
        mQuery = mQuery & "from admenu a, aduserauth b "
        mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) "
        mQuery = mQuery & "and (a.notshow is null or a.notshow<=0) and (b.alowview is not null and b.alowview>=1) "
        mQuery = mQuery & "and a.menuid = b.menuid and b.userid='" & Replace(sUserId, "'", "''") & "' "
        mQuery = mQuery & "order by a.menuid "
    End If
    dtMenu = getdata(dsnCompType, dsnCompStr, mQuery)
    Dim I As Integer
    For I = 0 To dtMenu.Rows.Count - 1
        ' Only leaf rows (submenu 0) of form type "T" whose formpara equals the voucher type
        ' qualify; a null formtype or formpara reads as empty. The loop has no Exit For, so every
        ' qualifying row is opened in turn.
        If Val(dtMenu.Rows(I).Item("submenu")) = 0 And dtMenu.Rows(I).Item("formtype").ToString = "T" And dtMenu.Rows(I).Item("formpara").ToString = m_vochtype Then
            sAccess = ""
            sMenuid = IIf(IsDBNull(dtMenu.Rows(I).Item("menuid")) = True, "", dtMenu.Rows(I).Item("menuid"))
            sMenudesc = IIf(IsDBNull(dtMenu.Rows(I).Item("menudesc")) = True, "", dtMenu.Rows(I).Item("menudesc"))
            sFormname = IIf(IsDBNull(dtMenu.Rows(I).Item("formname")) = True, "", dtMenu.Rows(I).Item("formname"))
            sFormpara = IIf(IsDBNull(dtMenu.Rows(I).Item("formpara")) = True, "", dtMenu.Rows(I).Item("formpara"))
            sModuleId = IIf(IsDBNull(dtMenu.Rows(I).Item("moduleid")) = True, "", dtMenu.Rows(I).Item("moduleid"))
            sDLLName = IIf(IsDBNull(dtMenu.Rows(I).Item("DLLName")) = True, "", dtMenu.Rows(I).Item("DLLName"))
            ' Unlike ShowSource, this method also captures the menu tag.
            sMenuTag = IIf(IsDBNull(dtMenu.Rows(I).Item("menutag")) = True, "", dtMenu.Rows(I).Item("menutag"))

            sAccess = sAccess & IIf(Val(dtMenu.Rows(I).Item("AlowAdd").ToString) >= 1, "1", "0")
            sAccess = sAccess & IIf(Val(dtMenu.Rows(I).Item("AlowEdt").ToString) >= 1, "1", "0")
            sAccess = sAccess & IIf(Val(dtMenu.Rows(I).Item("AlowDel").ToString) >= 1, "1", "0")
            sAccess = sAccess & IIf(Val(dtMenu.Rows(I).Item("AlowPrnt").ToString) >= 1, "1", "0")
            sAccess = sAccess & IIf(Val(dtMenu.Rows(I).Item("AlowView").ToString) >= 1, "1", "0")

            ' Two fixed "0" characters extend the flags to seven. For example, an "A" user gets
            ' "1111100".
            sAccess = sAccess & "0"
            sAccess = sAccess & "0"

            Dim obj As Object
            ' This local shadows the module field of the same name, so the module-level mstrPass
            ' is left as ShowSource last set it.
            Dim mstrPass As String
            mstrPass = ""
            mstrPass = mstrPass & "<CTYPE>" & dsnCompType & "</CTYPE>"
            mstrPass = mstrPass & "<CSTR>" & dsnCompStr & "</CSTR>"
            mstrPass = mstrPass & "<CID>" & sCompCode & "</CID>"
            ' The caller's branch, not sBranCode, is passed both as BID and as LINKBRANCH.
            mstrPass = mstrPass & "<BID>" & m_brancode & "</BID>"
            mstrPass = mstrPass & "<UID>" & sUserId & "</UID>"
            mstrPass = mstrPass & "<MDES>" & sMenudesc & "</MDES>"
            mstrPass = mstrPass & "<FPAR>" & sFormpara & "</FPAR>"
            mstrPass = mstrPass & "<YID>" & sYearId & "</YID>"
            mstrPass = mstrPass & "<ACCESS>" & sAccess & "</ACCESS>"

            mstrPass = mstrPass & "<LINKBRANCH>" & m_brancode & "</LINKBRANCH>"
            mstrPass = mstrPass & "<LINKDOC>" & sLinkDoc & "</LINKDOC>"

            '----------------------------------------------------------------------------------
            DLLExist = False
            ' Rows with a DLL name are run through ExecDLL in "FORM" mode and never as a built-in
            ' form. If sDllExist is True and sDLLNoofErrors is positive, the error is shown and
            ' the whole method exits, so later qualifying rows are not opened.
            If Len(Trim(sDLLName)) > 0 Then
                Dim mRetStr As String
                mRetStr = ExecDLL(sDLLName, mstrPass, "FORM")
                If sDllExist = True Then
                    If sDLLNoofErrors > 0 Then
                        MsgBox(sDLLErrMessage)
                        Exit Sub
                    End If
                End If
                FrmExist = False
            Else
                ' With no DLL name, the row's own form is opened by reflection.
                FrmExist = True
            End If
            If FrmExist Then
                Dim mframe As String
                ' Same name rule as in ShowSource: product name plus "." plus formname, resolved
                ' case-insensitively and throwing if it is not found.
                mframe = Application.ProductName & "." & sFormname
                Dim frmobj1 As Type = System.Type.GetType(mframe, True, True)
                obj = CType(Activator.CreateInstance(frmobj1), Form)
                obj.Showdialog()
                obj.Dispose()
                On Error GoTo 0
            End If
        End If
    Next
End Sub
End Module

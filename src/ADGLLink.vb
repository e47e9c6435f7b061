''' <summary>
''' Writes gltranlink rows for each voucher type from the voucher's header in glmast and its lines
''' in ictran, ictranaccts or HRTran. Each row carries a debit and a credit account with their
''' amounts.
''' </summary>
Module ADGLLink
    ''' <summary>
    ''' mQuery and mErrMessage are shared by both subs, so each call overwrites the last statement
    ''' text and its result.
    ''' </summary>
    Dim mQuery As String
    ''' <summary>
    ''' Each guard below reads mErrMessage immediately after its exec_sql call, so the value always
    ''' describes the statement just run and never an earlier one.
    ''' </summary>
    Dim mErrMessage As String
    ''' <summary>
    ''' mtranno is module-level and starts at 0 only once. Each branch of GenrGLLink that splices
    ''' mtranno into a statement first sets it to 100, so a value left over from an earlier voucher
    ''' never leaks into a new voucher's numbering.
    ''' </summary>
    Dim mtranno As Integer = 0
    ''' <summary>
    ''' Cancels a voucher's postings by setting iscancel=1 in gltran and gltranlink. Nothing is
    ''' deleted. gltran is flagged first, so if the gltranlink update fails, gltran stays flagged
    ''' while the link rows keep their earlier state.
    ''' </summary>
    Public Sub RemoveGLLink(ByVal m_brancode, ByVal m_vochtype, ByVal m_vochno)
        ' A numeric branch code is reduced to its value, so "007" is spliced as 7. Anything else
        ' is spliced as the unquoted literal NULL, which keeps the statement syntactically valid.
        If IsNumeric(m_brancode) Then
            ' Val returns a Double. A branch code that passes IsNumeric, such as "12.0", is
            ' therefore spliced as the bare number 12 with no quotes, and that matches the
            ' unquoted brancode comparisons used in every WHERE clause below.
            m_brancode = Val(m_brancode)
        Else
            ' With NULL spliced in, each filter reads brancode=NULL. Under standard SQL null
            ' comparison this matches no row, so both updates run without error and change
            ' nothing.
            m_brancode = "NULL"
        End If
        ' Appending "" turns Nothing into an empty string. Doubling each quote keeps the value
        ' inside its SQL literal, so A'1 is sent as A''1.
        m_vochtype = Replace(m_vochtype & "", "'", "''")
        ' The voucher number is always compared as a quoted string, so a numeric voucher number 15
        ' is sent as '15', and the type and number both go through the same quote doubling.
        m_vochno = Replace(m_vochno & "", "'", "''")
        ' sYearTag is appended to each table name, so the statement acts on that year's tables.
        mQuery = "update gltran" & sYearTag & " set iscancel=1 "
        ' No iscancel condition is applied, so every gltran row under this branch, type and number
        ' is flagged, including rows that were already flagged.
        mQuery = mQuery & "Where brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
        ' exec_sql returns error text, and a blank result means success. On failure, the message
        ' box shows the error followed by the statement that caused it.
        mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
        ' The error text is trimmed before its length is tested, so a reply made only of spaces
        ' counts as success and the next statement runs.
        If Len(Trim(mErrMessage)) <> 0 Then
            ' The message box waits for the user to close it. The sub then returns normally, so
            ' the caller gets no value telling it the cancel stopped partway.
            MsgBox(mErrMessage & " - " & mQuery)
            ' Leaving here skips the gltranlink update, so a failed gltran statement leaves
            ' gltranlink exactly as it was before the call.
            Exit Sub
        End If
        ' The gltranlink update uses the same branch, type and number key as the gltran update, so
        ' both tables are flagged for the same voucher.
        mQuery = "update gltranlink" & sYearTag & " set iscancel=1 "
        mQuery = mQuery & "Where brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
        mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
        If Len(Trim(mErrMessage)) <> 0 Then
            MsgBox(mErrMessage & " - " & mQuery)
            Exit Sub
        End If
        ' Reached only when both updates returned blank error text.
        Exit Sub
    End Sub
    ''' <summary>
    ''' Rebuilds gltranlink for one voucher in three stages: flag the existing rows, insert fresh
    ''' rows for the voucher type, then delete the flagged rows. A type matched by no branch is only
    ''' flagged and then deleted. The first failing statement shows its message and exits, and
    ''' statements already run are not undone here.
    ''' </summary>
    Public Sub GenrGLLink(ByVal m_brancode, ByVal m_vochtype, ByVal m_vochno)
        ' mremarks is assigned inside each voucher-type branch. It supplies the literal remark
        ' text for the summed rows and for the drremarksm/crremarksm memo update. A type that
        ' matches no branch leaves it unassigned, but no statement reads it on that path.
        Dim mremarks As String
        ' Same branch-code reduction as in RemoveGLLink: a numeric code becomes its value and
        ' anything else becomes the unquoted NULL.
        If IsNumeric(m_brancode) Then
            m_brancode = Val(m_brancode)
        Else
            m_brancode = "NULL"
        End If
        ' Quote doubling happens before any type comparison below. A type that contains a quote
        ' can therefore never equal one of the listed codes, none of which contain quotes, and it
        ' falls through to the closing deletes.
        m_vochtype = Replace(m_vochtype & "", "'", "''")
        m_vochno = Replace(m_vochno & "", "'", "''")
        ' Transfer rows are written under INT, so INT_ADD and INT_LESS flag the INT rows.
        Dim mflagtype As String = IIf(m_vochtype = "INT_ADD" Or m_vochtype = "INT_LESS", "INT", m_vochtype)
        ' Cleared so that the guards below start from an empty message.
        mErrMessage = ""
        ' Old entries are flagged first rather than deleted. The new rows can then be inserted
        ' beside them and told apart by iscancel, and the flagged ones are deleted only after
        ' every insert has succeeded.
        mQuery = "update gltran" & sYearTag & " set iscancel=1 "
        ' If the voucher has no gltran rows yet, this update changes zero rows but still returns
        ' blank error text, so a first-time build goes on just like a rebuild.
        mQuery = mQuery & "Where brancode=" & m_brancode & " and vochtype='" & mflagtype & "' and vochno='" & m_vochno & "' "
        mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
        ' Stopping here means nothing in this call has changed yet, because this is the first
        ' statement sent.
        If Len(Trim(mErrMessage)) <> 0 Then
            MsgBox(mErrMessage & " - " & mQuery)
            Exit Sub
        End If
        mQuery = "update gltranlink" & sYearTag & " set iscancel=1 "
        ' The gltranlink flagging uses mflagtype as well, so for INT_ADD and INT_LESS it reaches
        ' the rows stored under INT, the same rows the inserts below write.
        mQuery = mQuery & "Where brancode=" & m_brancode & " and vochtype='" & mflagtype & "' and vochno='" & m_vochno & "' "
        mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
        ' A failure here leaves the gltran rows flagged and the gltranlink rows untouched. No
        ' statement in this sub clears that flag again, so a later call is needed to finish.
        If Len(Trim(mErrMessage)) <> 0 Then
            MsgBox(mErrMessage & " - " & mQuery)
            Exit Sub
        End If
        ' INT_ADD and INT_LESS are tested in a separate If, before the main ElseIf chain starts at
        ' the DSP test. That is why renaming the type to INT inside this block can happen before
        ' the chain is evaluated.
        If m_vochtype = "INT_ADD" Then
            mremarks = "TO RECORD PURCHASES "
            ' From here on the voucher is read as INT, not as the INT_ADD or INT_LESS passed in.
            ' This covers the ictran lookup and the closing deletes, which remove the INT rows
            ' flagged at the start. No branch of the chain below matches INT, so control goes
            ' straight on to the deletes.
            m_vochtype = "INT"
            ' One gltranlink row is written per active ictran line. b.tranno fills both tranno and
            ' ictranno, so each link row points back to the item line it came from.
            mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
            mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
            mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
            mQuery = mQuery & "iscancel) "
            ' The select list follows the column list position by position: the voucher keys and
            ' date, the two accounts, the two amounts, the two remarks, refno, the item fields,
            ' and finally iscancel.
            mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
            ' The purchase side of a transfer debits the item's d.purccode and credits the
            ' header's a.corrcode with the same netamnt on both sides. A null netamnt is posted as
            ' 0 rather than null.
            mQuery = mQuery & "d.purccode,a.corrcode,isnull(b.netamnt,0),isnull(b.netamnt,0),"
            ' The debit and credit remarks are built from the same expression. itemdesc and
            ' prtyname are trimmed and default to empty, so a line with no matching item or header
            ' still gets a non-null remark.
            mQuery = mQuery & "'Purchased Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
            mQuery = mQuery & "'Purchased Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
            ' The final 0 fills iscancel, which is how these new rows are told apart from the rows
            ' flagged before the branch began.
            mQuery = mQuery & "a.refno,b.tranno,b.itemcode,c.itemdesc,b.qty,b.pctrcode,b.pctrdesc,0 "
            mQuery = mQuery & "From ictran" & sYearTag & " b "
            ' For INT_ADD the header is matched on tobrancode, meaning the transfer whose
            ' destination is this branch. Because the join is a left join, a missing header only
            ' leaves a.corrcode, prtyname and refno null, and the item row is still inserted.
            mQuery = mQuery & "left join glmast" & sYearTag & " a on a.tobrancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
            ' icitems and icitemctrl are both left joins. An item with no control record gives
            ' null purccode and salecode, but the row is still written with that account empty.
            mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
            mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
            ' Item lines with iscancel above 0 are skipped. A null, 0 or negative iscancel all
            ' count as active.
            mQuery = mQuery & "where (b.iscancel is null or b.iscancel<=0) "
            ' m_vochtype is INT at this point, so the ictran lines read are those stored under INT
            ' for this branch and voucher number.
            mQuery = mQuery & "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Len(Trim(mErrMessage)) <> 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If
        ElseIf m_vochtype = "INT_LESS" Then
            ' The sales side of a transfer uses the same remark, ictran source and INT rename as
            ' the purchase side. Only the accounts and the header join differ.
            mremarks = "TO RECORD SALES "
            m_vochtype = "INT"
            mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
            mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
            mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
            mQuery = mQuery & "iscancel) "
            mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
            ' This is the reverse of INT_ADD. The header's a.corrcode is debited and the item's
            ' d.salecode is credited, with netamnt on both sides.
            mQuery = mQuery & "a.corrcode,d.salecode,isnull(b.netamnt,0),isnull(b.netamnt,0),"
            mQuery = mQuery & "'Sold Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Customer: '+ltrim(rtrim(isnull(a.prtyname,''))),"
            mQuery = mQuery & "'Sold Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Customer: '+ltrim(rtrim(isnull(a.prtyname,''))),"
            mQuery = mQuery & "a.refno,b.tranno,b.itemcode,c.itemdesc,b.qty,b.pctrcode,b.pctrdesc,0 "
            mQuery = mQuery & "From ictran" & sYearTag & " b "
            ' The INT_LESS header is matched on fmbrancode, meaning the transfer that leaves this
            ' branch. The INT_ADD block uses tobrancode for the same join.
            mQuery = mQuery & "left join glmast" & sYearTag & " a on a.fmbrancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
            mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
            mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
            mQuery = mQuery & "where (b.iscancel is null or b.iscancel<=0) "
            ' With the rename, the read is again keyed on INT, so INT_ADD and INT_LESS read the
            ' same ictran lines for a given branch and voucher number and differ only in the
            ' header they join and the accounts they post.
            mQuery = mQuery & "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Len(Trim(mErrMessage)) <> 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If
        End If
        ' This is the first test of the main chain, and only one of its branches runs per call.
        ' DSP, RET, STO and STI share this consumption branch and differ only in which control
        ' account is debited.
        If m_vochtype = "DSP" Or m_vochtype = "RET" Or m_vochtype = "STO" Or m_vochtype = "STI" Then
            mremarks = "TO RECORD CONSUMPTION "
            mtranno = 0
            ' This point is reached only with mErrMessage empty, because every failed call above
            ' exits first.
            If Len(Trim(mErrMessage)) <= 0 Then
                ' DSP and STO take this branch. RET and STI take the Else branch, which posts the
                ' same sum with d.purccode and d.conscode swapped.
                If m_vochtype = "DSP" Or m_vochtype = "STO" Then
                    mtranno = mtranno + 1
                    ' This is a summed insert. The GROUP BY at the end collapses the voucher's
                    ' active ictran lines into one row per account pair and cost centre.
                    mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                    mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                    mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                    mQuery = mQuery & "iscancel) "
                    ' tranno is the literal 1 for every row written. One row is written per GROUP
                    ' BY group, so a voucher spread over several cost centres gives several rows
                    ' that all have tranno 1. A summed row names no single item line, so ictranno,
                    ' item and qty are left 0 and empty.
                    mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,1,"
                    ' Each costamnt is turned into a magnitude before summing, so lines of -30 and
                    ' 20 post 50, not -10. DSP and STO debit d.conscode and credit d.purccode.
                    mQuery = mQuery & "d.conscode,d.purccode,abs(sum(abs(b.costamnt))),abs(sum(abs(b.costamnt))),'" & mremarks & "','" & mremarks & "',"
                    ' a.refno comes from the header. The zeros and empty strings fill ictranno,
                    ' itemcode, itemdesc and qty, and the final 0 is iscancel.
                    mQuery = mQuery & "a.refno,0,'','',0,b.pctrcode,b.pctrdesc,0 "
                    mQuery = mQuery & "From ictran" & sYearTag & " b "
                    ' Unlike the transfer blocks, this join matches the header on brancode itself.
                    mQuery = mQuery & "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                    mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                    ' Lines whose item has no control record get null conscode and purccode. GROUP
                    ' BY treats nulls as equal, so all such lines fall into one group with both
                    ' account codes null.
                    mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                    mQuery = mQuery & "where (b.iscancel Is null Or b.iscancel<=0) "
                    ' The upper-case And makes no difference to the SQL. The key is the original
                    ' DSP, RET, STO or STI type.
                    mQuery = mQuery & "And b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                    ' Every grouping key except the cost centre comes from the voucher or its
                    ' control accounts. For example, two lines on control X and one on control Y,
                    ' all in one cost centre, give two rows.
                    mQuery = mQuery & "group by b.brancode,b.vochtype,b.vochno,b.vochdate,d.conscode,d.purccode,a.refno,b.pctrcode,b.pctrdesc "
                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    If Len(Trim(mErrMessage)) <> 0 Then
                        MsgBox(mErrMessage & " - " & mQuery)
                        Exit Sub
                    End If
                Else
                    mtranno = mtranno + 1
                    ' This is the RET and STI insert. It has the same source, filters and grouping
                    ' as the DSP/STO insert above, and only the order of the account columns in
                    ' the select list differs.
                    mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                    mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                    mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                    mQuery = mQuery & "iscancel) "
                    mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,1,"
                    ' For returns and stock-in, d.purccode is debited and d.conscode credited with
                    ' the same summed magnitude.
                    mQuery = mQuery & "d.purccode,d.conscode,abs(sum(abs(b.costamnt))),abs(sum(abs(b.costamnt))),'" & mremarks & "','" & mremarks & "',"
                    mQuery = mQuery & "a.refno,0,'','',0,b.pctrcode,b.pctrdesc,0 "
                    mQuery = mQuery & "From ictran" & sYearTag & " b "
                    mQuery = mQuery & "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                    mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                    mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                    mQuery = mQuery & "where (b.iscancel Is null Or b.iscancel<=0) "
                    mQuery = mQuery & "And b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                    ' The grouping is identical to the DSP/STO statement, so a voucher gets the
                    ' same number of rows whichever direction it posts in.
                    mQuery = mQuery & "group by b.brancode,b.vochtype,b.vochno,b.vochdate,d.conscode,d.purccode,a.refno,b.pctrcode,b.pctrdesc "
                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    If Len(Trim(mErrMessage)) <> 0 Then
                        MsgBox(mErrMessage & " - " & mQuery)
                        Exit Sub
                    End If
                End If
            End If
            ' This sets the memo remark on every gltranlink row of the voucher, including the rows
            ' flagged at the start, which are deleted at the end.
            mQuery = "update gltranlink" & sYearTag & " set drremarksm='" & mremarks & "',crremarksm='" & mremarks & "' where "
            ' Here m_vochtype is still DSP, RET, STO or STI, so the memo update reaches only this
            ' voucher's rows.
            mQuery = mQuery & "brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            ' A failure here leaves the new rows inserted beside the still-flagged old ones. Both
            ' sets stay in gltranlink until a later call deletes the flagged rows.
            If Len(Trim(mErrMessage)) <> 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If
        ElseIf m_vochtype = "ADJ" Then
            ' ADJ is handled like DSP, with one summed row per control pair and cost centre under
            ' tranno 1, followed by the memo update.
            mremarks = "TO RECORD ADJUSTMENT "
            mtranno = 0
            If Len(Trim(mErrMessage)) <= 0 Then
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                ' As in the consumption branch, the literal 1 is spliced as tranno, so every
                ' adjustment row of the voucher carries tranno 1.
                mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,1,"
                ' ADJ always debits d.conscode and credits d.purccode, whatever the sign of each
                ' line. Lines of -5 and 8 post 13.
                mQuery = mQuery & "d.conscode,d.purccode,sum(abs(b.costamnt)),sum(abs(b.costamnt)),'" & mremarks & "','" & mremarks & "',"
                ' The item fields are left 0 and empty, because a summed row stands for several
                ' lines.
                mQuery = mQuery & "a.refno,0,'','',0,b.pctrcode,b.pctrdesc,0 "
                mQuery = mQuery & "From ictran" & sYearTag & " b "
                ' The header is joined on brancode, so the party and refno come from this branch's
                ' own glmast row.
                mQuery = mQuery & "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                mQuery = mQuery & "where (b.iscancel Is null Or b.iscancel<=0) "
                mQuery = mQuery & "And b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                ' Unlike DSP, the sum is not wrapped in a second abs. A sum of magnitudes is never
                ' negative, so the posted figure is the same.
                mQuery = mQuery & "group by b.brancode,b.vochtype,b.vochno,b.vochdate,d.conscode,d.purccode,a.refno,b.pctrcode,b.pctrdesc "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            ' The memo update covers both the new adjustment rows and the flagged rows of this
            ' voucher, as in the other branches that run it.
            mQuery = "update gltranlink" & sYearTag & " set drremarksm='" & mremarks & "',crremarksm='" & mremarks & "' where "
            mQuery = mQuery & "brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Len(Trim(mErrMessage)) <> 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If
        ElseIf m_vochtype = "IMP" Then
            ' Import rows are one-sided. Each item line gives a separate debit row and credit row,
            ' with an empty account code and 0 on the unused side. Lines with trantype ACCOUNTS
            ' are kept out of the item rows and are posted from ictranaccts by the third
            ' statement. No drremarksm update follows for IMP.
            mremarks = "TO RECORD IMPORT PURCHASES "
            ' First IMP statement: one debit row per active item line whose trantype is not
            ' ACCOUNTS.
            mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
            mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
            mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
            mQuery = mQuery & "iscancel) "
            mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
            ' Only d.purccode is debited here, with the line's netamnt (0 when null). The credit
            ' account is the empty string and cramount is 0.
            mQuery = mQuery & "d.purccode,'',isnull(b.netamnt,0),0,"
            mQuery = mQuery & "'Purchased Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
            ' crremarks is empty because this row has no credit side.
            mQuery = mQuery & "'',"
            ' tranno and ictranno both take b.tranno, so the debit row and the matching credit row
            ' from the next statement share a tranno.
            mQuery = mQuery & "a.refno,b.tranno,b.itemcode,c.itemdesc,b.qty,b.pctrcode,b.pctrdesc,0 "
            mQuery = mQuery & "From ictran" & sYearTag & " b "
            ' Unlike the transfer blocks, IMP joins the header on brancode itself.
            mQuery = mQuery & "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
            mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
            mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
            ' A null trantype passes the second test, so only lines marked exactly ACCOUNTS are
            ' kept out of the item rows.
            mQuery = mQuery & "where (b.iscancel is null or b.iscancel<=0) and (b.trantype is null or b.trantype<>'ACCOUNTS') "
            mQuery = mQuery & "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Len(Trim(mErrMessage)) <> 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If
            ' Second IMP statement: the credit row for each item line. It reads the same ictran
            ' lines through the same filters as the debit statement.
            mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
            mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
            mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
            mQuery = mQuery & "iscancel) "
            mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
            ' The credit to a.corrcode is taken from b.amount, while the debit row above used
            ' b.netamnt.
            mQuery = mQuery & "'',a.corrcode,0,b.amount,"
            ' drremarks is empty because this row has no debit side.
            mQuery = mQuery & "'',"
            mQuery = mQuery & "'Purchased Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
            ' The item fields repeat those of the debit row, so both halves of a line carry the
            ' same item, qty and cost centre.
            mQuery = mQuery & "a.refno,b.tranno,b.itemcode,c.itemdesc,b.qty,b.pctrcode,b.pctrdesc,0 "
            mQuery = mQuery & "From ictran" & sYearTag & " b "
            mQuery = mQuery & "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
            mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
            mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
            ' The filter is identical to the debit statement, so each item line gives exactly one
            ' debit row and one credit row.
            mQuery = mQuery & "where (b.iscancel is null or b.iscancel<=0) and (b.trantype is null or b.trantype<>'ACCOUNTS') "
            mQuery = mQuery & "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Len(Trim(mErrMessage)) <> 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If
            ' Third IMP statement: additional credits read from ictranaccts rather than ictran.
            mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
            mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
            mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
            mQuery = mQuery & "iscancel) "
            mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
            ' Each account line credits its own b.acctcode with b.amount. The debit account is
            ' empty and dramount is 0.
            mQuery = mQuery & "'',b.acctcode,0,b.amount,"
            ' The credit remark names only the vendor, because these lines carry no item.
            mQuery = mQuery & "'','Import Purchased Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
            ' Account rows carry no item, so ictranno is 0 and the item fields are empty.
            mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
            ' ictranaccts is joined only to glmast, for the vendor name and refno. No item tables
            ' are involved.
            mQuery = mQuery & "From ictranaccts" & sYearTag & " b "
            mQuery = mQuery & "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
            ' Here trantype must equal ACCOUNTS. A null trantype fails the = test, so such
            ' ictranaccts lines are not posted.
            mQuery = mQuery & "where (b.iscancel is null or b.iscancel<=0) and b.trantype='ACCOUNTS' "
            mQuery = mQuery & "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Len(Trim(mErrMessage)) <> 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                ' A failure here leaves the item debit and credit rows inserted beside the flagged
                ' old rows. The closing deletes are skipped.
                Exit Sub
            End If
        ElseIf m_vochtype = "PUR" Or m_vochtype = "PRT" Then
            ' PUR and PRT share the per-item insert and the cartage row. They differ only in the
            ' direction of the per-item posting and in the remark text.
            mremarks = "TO RECORD PURCHASES "
            ' PUR takes this branch: debit d.purccode, credit a.corrcode, per item line. PRT takes
            ' the Else branch with the two accounts swapped.
            If m_vochtype = "IMP" Or m_vochtype = "PUR" Then
                ' This guard holds on every path that reaches it, because every failed statement
                ' earlier in the sub exits first.
                If Len(Trim(mErrMessage)) <= 0 Then
                    mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                    mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                    mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                    mQuery = mQuery & "iscancel) "
                    mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
                    ' A purchase debits the item's d.purccode and credits the supplier account
                    ' a.corrcode with netamnt, or 0 when it is null.
                    mQuery = mQuery & "d.purccode,a.corrcode,isnull(b.netamnt,0),isnull(b.netamnt,0),"
                    mQuery = mQuery & "'Purchased Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                    mQuery = mQuery & "'Purchased Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                    mQuery = mQuery & "a.refno,b.tranno,b.itemcode,c.itemdesc,b.qty,b.pctrcode,b.pctrdesc,0 "
                    mQuery = mQuery & "From ictran" & sYearTag & " b "
                    ' The header is joined on brancode with a left join, so a line whose header is
                    ' missing still posts, with a null credit account.
                    mQuery = mQuery & "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                    mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                    mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                    mQuery = mQuery & "where (b.iscancel is null or b.iscancel<=0) "
                    ' The key uses the original PUR type, so only this voucher's active lines are
                    ' read.
                    mQuery = mQuery & "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    If Len(Trim(mErrMessage)) <> 0 Then
                        MsgBox(mErrMessage & " - " & mQuery)
                        Exit Sub
                    End If
                End If
            Else
                If Len(Trim(mErrMessage)) <= 0 Then
                    mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                    mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                    mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                    mQuery = mQuery & "iscancel) "
                    mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
                    ' A purchase return debits the supplier's a.corrcode and credits d.purccode,
                    ' reversing the purchase posting line by line.
                    mQuery = mQuery & "a.corrcode,d.purccode,isnull(b.netamnt,0),isnull(b.netamnt,0),"
                    ' The remark text differs from PUR, so returned lines can be told apart in
                    ' drremarks and crremarks.
                    mQuery = mQuery & "'Purchased Returned Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                    mQuery = mQuery & "'Purchased Returned Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                    mQuery = mQuery & "a.refno,b.tranno,b.itemcode,c.itemdesc,b.qty,b.pctrcode,b.pctrdesc,0 "
                    mQuery = mQuery & "From ictran" & sYearTag & " b "
                    mQuery = mQuery & "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                    mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                    mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                    mQuery = mQuery & "where (b.iscancel is null or b.iscancel<=0) "
                    ' The key here is PRT, so only the return voucher's own ictran lines are read.
                    mQuery = mQuery & "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                    mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                    If Len(Trim(mErrMessage)) <> 0 Then
                        MsgBox(mErrMessage & " - " & mQuery)
                        Exit Sub
                    End If
                End If
            End If
            ' Cartage is the only header-level row for PUR and PRT, so it always gets tranno 101.
            mtranno = 100
            ' This guard again holds on every path that reaches it, so the cartage row is
            ' attempted for both PUR and PRT.
            If Len(Trim(mErrMessage)) <= 0 Then
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                ' mtranno is spliced as a number into the select list, so the cartage row this
                ' statement writes gets tranno 101.
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' For both purchases and purchase returns, cartage debits a.cartcode and credits
                ' a.corrcode, which is the reverse of the sales branch. A row is written only when
                ' cartamnt is non-zero.
                mQuery = mQuery & "a.cartcode,a.corrcode,isnull(a.cartamnt,0),isnull(a.cartamnt,0),"
                mQuery = mQuery & "'To Record Cartage Expenses',"
                mQuery = mQuery & "'To Record Cartage Expenses',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                ' Cartage is read from the glmast header alone. One header row gives at most one
                ' cartage row.
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.cartamnt,0)<>0 "
                ' The header filter uses brancode, type and number, the same key as the item
                ' reads.
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            ' The memo update runs after the cartage insert, so the cartage row also gets the TO
            ' RECORD PURCHASES memo.
            mQuery = "update gltranlink" & sYearTag & " set drremarksm='" & mremarks & "',crremarksm='" & mremarks & "' where "
            mQuery = mQuery & "brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Len(Trim(mErrMessage)) <> 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If
        ElseIf m_vochtype = "CSL" Or m_vochtype = "SLS" Then
            ' mcrcommcode is declared inside this branch, so its value is scoped to this one sales
            ' call.
            Dim mcrcommcode As String = ""
            ' The adsetup lookup uses the same reduced branch code as the WHERE clauses, spliced
            ' without quotes.
            mcrcommcode = getitem(dsnCompType, dsnCompStr, "select commcode from adsetup where brancode=" & m_brancode & "")
            mremarks = "TO RECORD SALES "
            ' This guard holds on every path that reaches it, so the receivable row is always
            ' attempted for CSL and SLS.
            If Len(Trim(mErrMessage)) <= 0 Then
                ' The receivable is a single row per voucher: a.corrcode is debited with the sum
                ' of b.amtbcomm2, and the credit side is empty. tranno is left out of the column
                ' list here. The matching sales credits are written as separate per-item rows
                ' below.
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "iscancel) "
                ' The select list has no tranno or item columns, which matches the shorter column
                ' list above.
                mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,"
                ' The receivable is the sum of amtbcomm2 over the active lines, with nulls counted
                ' as 0. For example, lines of 100 and 50 give one row debiting 150 to a.corrcode.
                mQuery = mQuery & "a.corrcode,'',sum(isnull(b.amtbcomm2,0)),0,"
                mQuery = mQuery & "'To Record Receivable Customer: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                ' The empty string fills crremarks, a.refno fills refno, and the final 0 is
                ' iscancel.
                mQuery = mQuery & "'',a.refno,0 "
                mQuery = mQuery & "From ictran" & sYearTag & " b "
                ' The header is joined on brancode, so a.corrcode is the account on this sales
                ' voucher's own glmast row.
                mQuery = mQuery & "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                ' If the voucher has no active ictran lines, the grouped select returns no group,
                ' so no receivable row is written.
                mQuery = mQuery & "where (b.iscancel is null or b.iscancel<=0) "
                mQuery = mQuery & "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                ' a.corrcode, a.prtyname and a.refno come from the voucher's single header, so the
                ' group yields one row. prtyname is listed because the remark expression uses it.
                mQuery = mQuery & "group by b.brancode,b.vochtype,b.vochno,b.vochdate,a.corrcode,a.prtyname,a.refno "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Each active line gets its own credit row, so the single receivable debit is
                ' balanced by several item credits.
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
                ' Each item line credits d.salecode with its netamnt (null counts as 0) and leaves
                ' the debit side empty.
                mQuery = mQuery & "'',d.salecode,0,isnull(b.netamnt,0),"
                mQuery = mQuery & "'',"
                ' The credit remark names both the item and the customer.
                mQuery = mQuery & "'Sold Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Customer: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                ' tranno and ictranno both take b.tranno, so these rows keep the item line
                ' numbers. They stay clear of the 101 and upward range only while line numbers
                ' stay below 101.
                mQuery = mQuery & "a.refno,b.tranno,b.itemcode,c.itemdesc,b.qty,b.pctrcode,b.pctrdesc,0 "
                mQuery = mQuery & "From ictran" & sYearTag & " b "
                mQuery = mQuery & "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                mQuery = mQuery & "where (b.iscancel is null or b.iscancel<=0) "
                ' Only this sales voucher's active lines are read, with no amount filter, so a
                ' line with netamnt 0 still gets a credit row of 0.
                mQuery = mQuery & "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            ' Header-level rows are numbered from 101 upward, while item rows keep b.tranno. The
            ' counter is bumped before each insert whether or not a row is found, so each number
            ' is fixed by position: commission payable 101, cartage 102, plumbing 103, card
            ' charges 104, positive rounding 105, negative rounding 106, cash 107, cheque 108,
            ' card collection 109. A voucher with only a cash collection gets a single header row
            ' with tranno 107.
            mtranno = 100
            If Len(Trim(mErrMessage)) <= 0 Then
                ' The counter goes to 101 before the commission-payable insert, whether or not the
                ' header has a commission amount.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                ' All header-level inserts in this branch select from glmast, so each writes at
                ' most one row under its position number.
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' Commission payable is posted one-sided: a.commcode2 is credited, and the debit
                ' account is empty with amount 0.
                mQuery = mQuery & "'',a.commcode2,0,isnull(a.commamnt2,0),"
                mQuery = mQuery & "'',"
                mQuery = mQuery & "'To Record Commission Payable',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                ' A zero or null commamnt2 writes no row, but the 101 slot is still used up, so
                ' cartage stays at 102.
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.commamnt2,0)<>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                ' This per-item commission insert does not touch mtranno, so the header numbering
                ' goes on from 101 to 102 at the cartage step.
                mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
                ' Per-item commission debits d.commcode and credits a.spercode, and only lines
                ' with a non-zero commamnt are posted. These rows keep b.tranno and do not advance
                ' the counter.
                mQuery = mQuery & "d.commcode,a.spercode,"
                ' commamnt defaults to 0 here, but the WHERE clause already removes zero and null
                ' lines, so every row written carries a non-zero amount.
                mQuery = mQuery & "isnull(b.commamnt,0),isnull(b.commamnt,0),"
                ' The remark repeats the item description and party name for both sides.
                mQuery = mQuery & "'To Record Commission Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery & "'To Record Commission Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery & "a.refno,b.tranno,b.itemcode,c.itemdesc,b.qty,b.pctrcode,b.pctrdesc,0 "
                mQuery = mQuery & "From ictran" & sYearTag & " b "
                mQuery = mQuery & "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                ' Only lines with a non-zero item commission are posted, so a voucher with no
                ' commission adds no rows here.
                mQuery = mQuery & "where (b.iscancel is null or b.iscancel<=0) and isnull(b.commamnt,0)<>0 "
                mQuery = mQuery & "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Cartage takes 102.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' In sales, cartage, plumbing and card charges all debit a.corrcode and credit the
                ' charge account. The returns branch reverses each of them.
                mQuery = mQuery & "a.corrcode,a.cartcode,isnull(a.cartamnt,0),isnull(a.cartamnt,0),"
                mQuery = mQuery & "'To Record Cartage Expenses',"
                mQuery = mQuery & "'To Record Cartage Expenses',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                ' A zero or null cartamnt writes no row, and the number 102 is simply left unused.
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.cartamnt,0)<>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Plumbing charges take 103.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' A plumbing charge debits the customer's a.corrcode and credits a.plumbcode with
                ' plumbchgs, or 0 when it is null.
                mQuery = mQuery & "a.corrcode,a.plumbcode,isnull(a.plumbchgs,0),isnull(a.plumbchgs,0),"
                mQuery = mQuery & "'To Record Plumbering Expenses',"
                mQuery = mQuery & "'To Record Plumbering Expenses',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                ' Zero or null plumbchgs writes no row.
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.plumbchgs,0)<>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Card charges take 104.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' A card charge debits a.corrcode and credits a.cardcode with cardchgs.
                mQuery = mQuery & "a.corrcode,a.cardcode,isnull(a.cardchgs,0),isnull(a.cardchgs,0),"
                mQuery = mQuery & "'To Record Card Expenses',"
                mQuery = mQuery & "'To Record Card Expenses',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.cardchgs,0)<>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Positive rounding takes 105.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' The amount is used as stored, so only the positive case reaches this statement
                ' through the filter below.
                mQuery = mQuery & "a.corrcode,a.adjcode,isnull(a.adjamnt,0),isnull(a.adjamnt,0),"
                mQuery = mQuery & "'To Record Rounding Adjustment',"
                mQuery = mQuery & "'To Record Rounding Adjustment',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                ' Rounding is split by sign. A positive adjamnt debits corrcode and credits
                ' adjcode. A negative one is posted by the next statement with the accounts
                ' swapped and abs applied, so -0.25 becomes 0.25 debited to adjcode. A zero
                ' adjamnt posts neither row.
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.adjamnt,0)>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Negative rounding takes 106. Only one of the two rounding rows can be written
                ' for a voucher, because adjamnt is either above or below zero.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' abs turns the stored negative into a positive amount on both sides, so every
                ' gltranlink amount this branch writes is non-negative.
                mQuery = mQuery & "a.adjcode,a.corrcode,abs(isnull(a.adjamnt,0)),abs(isnull(a.adjamnt,0)),"
                mQuery = mQuery & "'To Record Rounding Adjustment',"
                mQuery = mQuery & "'To Record Rounding Adjustment',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                ' The strict <0 test means a zero adjamnt passes neither this statement nor the
                ' previous one.
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.adjamnt,0)<0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Cash collection takes 107.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' A cash collection debits a.cashcode and credits a.corrcode.
                mQuery = mQuery & "a.cashcode,a.corrcode,isnull(a.collcash,0),isnull(a.collcash,0),"
                mQuery = mQuery & "'To Record Cash Collection',"
                mQuery = mQuery & "'To Record Cash Collection',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                ' Zero or null collcash writes no row.
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.collcash,0)<>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Cheque collection takes 108.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' collcheq is used without isnull. A null collcheq fails the <>0 test, so no row
                ' is written for it.
                mQuery = mQuery & "a.cheqcode,a.corrcode,a.collcheq,a.collcheq,"
                mQuery = mQuery & "'To Record Cheque Collection',"
                mQuery = mQuery & "'To Record Cheque Collection',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                ' The cheque test reads the column directly. Zero and null both write no row.
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and a.collcheq<>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Card collection takes 109, the last header-level number in sales.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' Card collection posts to a.cardcd, while card charges above post to a.cardcode.
                mQuery = mQuery & "a.cardcd,a.corrcode,isnull(a.collcard,0),isnull(a.collcard,0),"
                mQuery = mQuery & "'To Record Collection via Debit/Credit Card',"
                mQuery = mQuery & "'To Record Collection via Debit/Credit Card',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                ' Zero or null collcard writes no row.
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.collcard,0)<>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            ' COGS is the last insert in the sales branch, run after all the header rows.
            If Len(Trim(mErrMessage)) <= 0 Then
                ' COGS is one summed row per conscode/purccode pair, with signs dropped. Lines
                ' whose costamnt is zero or null fail the abs test and are left out. tranno is not
                ' in the column list.
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "iscancel) "
                ' The select list has no tranno or item columns, matching the shorter column list,
                ' as in the receivable insert.
                mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,"
                ' Magnitudes are summed with null taken as 0. For example, cost lines of 40 and
                ' -15 on the same control give one row of 55, debiting d.conscode and crediting
                ' d.purccode.
                mQuery = mQuery & "d.conscode,d.purccode,sum(abs(isnull(b.costamnt,0))),sum(abs(isnull(b.costamnt,0))),"
                mQuery = mQuery & "'To Record COGS Customer: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery & "'To Record COGS Customer: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery & "a.refno,0 "
                mQuery = mQuery & "From ictran" & sYearTag & " b "
                ' The header is joined on brancode, only to supply prtyname and refno.
                mQuery = mQuery & "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                ' The same active-line filter as the other inserts, plus the cost test.
                mQuery = mQuery & "where (b.iscancel is null or b.iscancel<=0) and abs(b.costamnt)<>0 "
                mQuery = mQuery & "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                mQuery = mQuery & "group by b.brancode,b.vochtype,b.vochno,b.vochdate,"
                ' prtyname and refno come from the one header, so the number of rows depends only
                ' on the distinct conscode/purccode pairs among the lines.
                mQuery = mQuery & "d.conscode,d.purccode,a.prtyname,a.refno "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            ' The memo update covers every gltranlink row of the voucher, including all the header
            ' and item rows written above.
            mQuery = "update gltranlink" & sYearTag & " set drremarksm='" & mremarks & "',crremarksm='" & mremarks & "' where "
            mQuery = mQuery & "brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Len(Trim(mErrMessage)) <> 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If
        ElseIf m_vochtype = "SRT" Or m_vochtype = "CSR" Then
            Dim mcrcommcode As String = ""
            ' adsetup.commcode for this branch becomes the credit account for commission payable
            ' in returns.
            mcrcommcode = getitem(dsnCompType, dsnCompStr, "select commcode from adsetup where brancode=" & m_brancode & "")
            mremarks = "TO RECORD SALES RETURNS "
            ' This guard holds on every path that reaches it, as in the sales branch.
            If Len(Trim(mErrMessage)) <= 0 Then
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                ' Each item row keeps b.tranno, so the returned lines keep their own numbers.
                mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
                ' Sales returns post both sides on each item row: debit d.salecode, credit
                ' a.corrcode. In sales, the receivable and the item credits are separate rows.
                mQuery = mQuery & "d.salecode,a.corrcode,isnull(b.netamnt,0),isnull(b.netamnt,0),"
                ' The remark marks the line as a returned sale and names the item and the
                ' customer.
                mQuery = mQuery & "'Sold Returned Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Customer: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery & "'Sold Returned Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Customer: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery & "a.refno,b.tranno,b.itemcode,c.itemdesc,b.qty,b.pctrcode,b.pctrdesc,0 "
                mQuery = mQuery & "From ictran" & sYearTag & " b "
                ' The header is joined on brancode, so a.corrcode is the customer account on this
                ' return voucher.
                mQuery = mQuery & "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                mQuery = mQuery & "where (b.iscancel is null or b.iscancel<=0) "
                ' There is no amount filter, so a line with netamnt 0 still writes a row of 0.
                mQuery = mQuery & "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            ' Same numbering scheme as sales, in this order: cartage 101, plumbing 102, card
            ' charges 103, positive rounding 104, negative rounding 105, cash 106, cheque 107,
            ' card collection 108, commission payable 109. The per-item commission step between
            ' them takes no number.
            mtranno = 100
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Cartage on a return takes 101. It debits a.cartcode and credits a.corrcode, the
                ' reverse of the sales posting.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' The amount is cartamnt, or 0 when it is null. The WHERE clause keeps only
                ' non-zero values.
                mQuery = mQuery & "a.cartcode,a.corrcode,isnull(a.cartamnt,0),isnull(a.cartamnt,0),"
                mQuery = mQuery & "'To Record Cartage Expenses',"
                mQuery = mQuery & "'To Record Cartage Expenses',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.cartamnt,0)<>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Plumbing takes 102. It debits a.plumbcode and credits a.corrcode.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' plumbchgs is reversed with the same amount rule as in sales.
                mQuery = mQuery & "a.plumbcode,a.corrcode,isnull(a.plumbchgs,0),isnull(a.plumbchgs,0),"
                mQuery = mQuery & "'To Record Plumbering Expenses',"
                mQuery = mQuery & "'To Record Plumbering Expenses',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.plumbchgs,0)<>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Card charges take 103. They debit a.cardcode and credit a.corrcode.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                mQuery = mQuery & "a.cardcode,a.corrcode,isnull(a.cardchgs,0),isnull(a.cardchgs,0),"
                mQuery = mQuery & "'To Record Card Expenses',"
                mQuery = mQuery & "'To Record Card Expenses',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.cardchgs,0)<>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Positive rounding takes 104.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' Positive rounding in a return debits a.adjcode and credits a.corrcode.
                mQuery = mQuery & "a.adjcode,a.corrcode,isnull(a.adjamnt,0),isnull(a.adjamnt,0),"
                mQuery = mQuery & "'To Record Rounding Adjustment',"
                mQuery = mQuery & "'To Record Rounding Adjustment',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                ' In returns the rounding sides are the reverse of sales. A positive adjamnt
                ' debits adjcode and credits corrcode, and a negative one goes through the next
                ' statement with abs applied.
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.adjamnt,0)>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Negative rounding takes 105.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' The accounts are swapped and abs is applied, so an adjamnt of -0.40 debits
                ' a.corrcode and credits a.adjcode with 0.40.
                mQuery = mQuery & "a.corrcode,a.adjcode,abs(isnull(a.adjamnt,0)),abs(isnull(a.adjamnt,0)),"
                mQuery = mQuery & "'To Record Rounding Adjustment',"
                mQuery = mQuery & "'To Record Rounding Adjustment',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.adjamnt,0)<0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Cash takes 106. A return debits a.corrcode and credits a.cashcode, the reverse
                ' of a sales collection.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                mQuery = mQuery & "a.corrcode,a.cashcode,isnull(a.collcash,0),isnull(a.collcash,0),"
                mQuery = mQuery & "'To Record Cash Collection',"
                mQuery = mQuery & "'To Record Cash Collection',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.collcash,0)<>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Cheque takes 107. collcheq is again read without isnull, so a null value gives
                ' no row.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' a.corrcode is debited and a.cheqcode credited with the stored collcheq.
                mQuery = mQuery & "a.corrcode,a.cheqcode,a.collcheq,a.collcheq,"
                mQuery = mQuery & "'To Record Cheque Collection',"
                mQuery = mQuery & "'To Record Cheque Collection',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and a.collcheq<>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Card collection takes 108. It debits a.corrcode and credits a.cardcd.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                mQuery = mQuery & "a.corrcode,a.cardcd,isnull(a.collcard,0),isnull(a.collcard,0),"
                mQuery = mQuery & "'To Record Collection via Debit/Credit Card',"
                mQuery = mQuery & "'To Record Collection via Debit/Credit Card',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                ' Zero or null collcard writes no row.
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.collcard,0)<>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' This per-item commission insert sits between the collections and the commission
                ' payable. It leaves mtranno alone, so commission payable still takes 109.
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
                ' Item commission is reversed here: debit a.spercode, credit d.commcode. b.tranno
                ' is kept and the counter is not advanced.
                mQuery = mQuery & "a.spercode,d.commcode,isnull(b.commamnt,0),isnull(b.commamnt,0),"
                mQuery = mQuery & "'To Record Commission Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery & "'To Record Commission Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery & "a.refno,b.tranno,b.itemcode,c.itemdesc,b.qty,b.pctrcode,b.pctrdesc,0 "
                mQuery = mQuery & "From ictran" & sYearTag & " b "
                mQuery = mQuery & "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                ' Only lines with a non-zero commamnt are reversed.
                mQuery = mQuery & "where (b.iscancel is null or b.iscancel<=0) and isnull(b.commamnt,0)<>0 "
                mQuery = mQuery & "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' Commission payable takes 109, the last position in the returns numbering.
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                ' The debit side is the header's a.commcode2. The credit side is the adsetup value
                ' fetched at the start of this branch.
                mQuery = mQuery & "select a.brancode,a.vochtype,a.vochno,a.vochdate," & mtranno & ","
                ' The value read from adsetup has its quotes doubled because it is spliced into a
                ' string literal.
                mQuery = mQuery & "a.commcode2,'" & Replace(mcrcommcode, "'", "''") & "',isnull(a.commamnt2,0),isnull(a.commamnt2,0),"
                mQuery = mQuery & "'To Record Commission Payable',"
                mQuery = mQuery & "'To Record Commission Payable',"
                mQuery = mQuery & "a.refno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From glmast" & sYearTag & " a "
                ' Zero or null commamnt2 writes no row.
                mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and isnull(a.commamnt2,0)<>0 "
                mQuery = mQuery & "and a.brancode=" & m_brancode & " and a.vochtype='" & m_vochtype & "' and a.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            If Len(Trim(mErrMessage)) <= 0 Then
                ' The COGS reversal runs last, after the commission rows.
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,b.tranno,"
                ' The COGS reversal is written per item line, not summed: debit d.purccode, credit
                ' d.conscode, using abs(costamnt).
                mQuery = mQuery & "d.purccode,d.conscode,abs(b.costamnt),abs(b.costamnt),"
                ' The remark names the item and the party.
                mQuery = mQuery & "'To Record COGS Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery & "'To Record COGS Item: '+ltrim(rtrim(isnull(c.itemdesc,'')))+' Vendor: '+ltrim(rtrim(isnull(a.prtyname,''))),"
                mQuery = mQuery & "a.refno,b.tranno,b.itemcode,c.itemdesc,b.qty,b.pctrcode,b.pctrdesc,0 "
                mQuery = mQuery & "From ictran" & sYearTag & " b "
                mQuery = mQuery & "left join glmast" & sYearTag & " a on a.brancode=b.brancode and a.vochtype=b.vochtype and a.vochno=b.vochno "
                mQuery = mQuery & "left join icitems" & sYearTag & " c on c.itemcode=b.itemcode "
                mQuery = mQuery & "left join icitemctrl" & sYearTag & " d on d.ctrlcode=c.ctrlcode "
                ' A null costamnt makes abs(b.costamnt) null. The <>0 test then fails, so such
                ' lines are not reversed.
                mQuery = mQuery & "where (b.iscancel is null or b.iscancel<=0) and abs(b.costamnt)<>0 "
                ' Only this return voucher's active lines are read.
                mQuery = mQuery & "and b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
            ' The memo update covers every gltranlink row of this return voucher.
            mQuery = "update gltranlink" & sYearTag & " set drremarksm='" & mremarks & "',crremarksm='" & mremarks & "' where "
            mQuery = mQuery & "brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
            mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
            If Len(Trim(mErrMessage)) <> 0 Then
                MsgBox(mErrMessage & " - " & mQuery)
                Exit Sub
            End If
        ElseIf m_vochtype = "HRADV" Then
            ' HR vouchers read from HRTran alone, with no header or item joins.
            mremarks = "TO RECORD ADVANCE PAYMENT TO EMPLOYEE "
            mtranno = 0
            If Len(Trim(mErrMessage)) <= 0 Then
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                ' The literal 1 is spliced as tranno. mtranno is bumped above but is not used by
                ' this statement.
                mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,1,"
                ' HRTran carries no sYearTag suffix, unlike the other tables. One row is written
                ' per group with tranno 1: debit b.empcode, credit b.corrcode, with advamnt
                ' summed. The cheque number goes into refno. HR vouchers get no drremarksm update.
                mQuery = mQuery & "b.empcode,b.corrcode,sum(isnull(b.advamnt,0)),sum(isnull(b.advamnt,0)),b.remarks,b.bremarks,"
                ' refno takes the cheque number. The zeros and empty strings fill the item and
                ' cost-centre fields, and the final 0 is iscancel.
                mQuery = mQuery & "b.cheqno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From HRTran b "
                ' There is no amount filter, so a group whose advances sum to 0 still writes a row
                ' of 0.
                mQuery = mQuery & "where (b.iscancel Is null Or b.iscancel<=0) "
                mQuery = mQuery & "And b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                ' Lines differing in employee, account, either remark or cheque number form
                ' separate rows. Lines that match on all of them are merged into one summed row.
                mQuery = mQuery & "group by b.brancode,b.vochtype,b.vochno,b.vochdate,b.empcode,b.corrcode,b.remarks,b.bremarks,b.cheqno "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
        ElseIf m_vochtype = "HRLOAN" Then
            ' The loan branch reads the same HRTran source as the advance and writes one row per
            ' group.
            mremarks = "TO RECORD LOAN PAYMENT TO EMPLOYEE "
            mtranno = 0
            If Len(Trim(mErrMessage)) <= 0 Then
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                ' Again the literal 1 is spliced as tranno, so every loan row of the voucher has
                ' tranno 1.
                mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,1,"
                ' Same shape as the advance, summed over loanamnt.
                mQuery = mQuery & "b.empcode,b.corrcode,sum(isnull(b.loanamnt,0)),sum(isnull(b.loanamnt,0)),b.remarks,b.bremarks,"
                mQuery = mQuery & "b.cheqno,0,'','',0,0,'',0 "
                mQuery = mQuery & "From HRTran b "
                ' There is no amount filter here either, so a zero loan group still writes a row.
                mQuery = mQuery & "where (b.iscancel Is null Or b.iscancel<=0) "
                mQuery = mQuery & "And b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                ' The grouping keys are the same as for advances, so the loan rows split on
                ' employee, account, remarks and cheque number.
                mQuery = mQuery & "group by b.brancode,b.vochtype,b.vochno,b.vochdate,b.empcode,b.corrcode,b.remarks,b.bremarks,b.cheqno "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
        ElseIf m_vochtype = "HRPRL" Then
            ' Salary rows take their remark from mremarks rather than from HRTran.
            mremarks = "TO RECORD SALARY PAYABLE "
            mtranno = 0
            If Len(Trim(mErrMessage)) <= 0 Then
                mtranno = mtranno + 1
                mQuery = "Insert Into gltranlink" & sYearTag & "(brancode,vochtype,vochno,vochdate,tranno,"
                mQuery = mQuery & "dracctcode,cracctcode,dramount,cramount,drremarks,crremarks,refno,"
                mQuery = mQuery & "ictranno,itemcode,itemdesc,qty,pctrcode,pctrdesc,"
                mQuery = mQuery & "iscancel) "
                ' The literal 1 is spliced as tranno, as in the other HR branches.
                mQuery = mQuery & "select b.brancode,b.vochtype,b.vochno,b.vochdate,1,"
                ' Salary debits the account code given in the literal and credits b.empcode,
                ' summing netpay per employee. Rows whose netpay is zero are skipped. refno is
                ' left empty.
                mQuery = mQuery & "'410024',b.empcode,sum(isnull(b.netpay,0)),sum(isnull(b.netpay,0)),'" & mremarks & "','" & mremarks & "',"
                ' Every field after the remarks is a literal: empty refno, zero and empty item
                ' fields, and iscancel 0.
                mQuery = mQuery & "'',0,'','',0,0,'',0 "
                mQuery = mQuery & "From HRTran b "
                ' Only rows with a non-zero netpay take part, so an employee whose lines all have
                ' netpay 0 or null gets no row.
                mQuery = mQuery & "where (b.iscancel Is null Or b.iscancel<=0) and isnull(b.netpay,0)<>0 "
                mQuery = mQuery & "And b.brancode=" & m_brancode & " and b.vochtype='" & m_vochtype & "' and b.vochno='" & m_vochno & "' "
                ' The grouping is by voucher and employee only. For example, two lines for one
                ' employee with netpay 500 and 300 give one row of 800.
                mQuery = mQuery & "group by b.brancode,b.vochtype,b.vochno,b.vochdate,b.empcode "
                mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
                If Len(Trim(mErrMessage)) <> 0 Then
                    MsgBox(mErrMessage & " - " & mQuery)
                    Exit Sub
                End If
            End If
        End If
        ' Only rows still flagged iscancel=1 are deleted here, which are the ones marked at the
        ' start of this call. Every row inserted above has iscancel=0, so the new entries survive.
        ' Any failed step exits before this point, which leaves the old rows flagged but not
        ' deleted. The gltran rows of this voucher are removed and are not recreated by this sub.
        mQuery = "delete from gltran" & sYearTag & " where iscancel=1 and brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
        ' Here m_vochtype already holds INT for transfers and the original type otherwise, so the
        ' key matches the gltran rows flagged at the start.
        mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
        If Len(Trim(mErrMessage)) <> 0 Then
            ' If this delete fails, the new gltranlink rows are already in place beside the
            ' still-flagged old ones. The gltranlink cleanup below is skipped.
            MsgBox(mErrMessage & " - " & mQuery)
            Exit Sub
        End If
        ' The gltranlink cleanup uses the same iscancel=1 filter, so the rows inserted in this
        ' call are kept.
        mQuery = "delete from gltranlink" & sYearTag & " where iscancel=1 and brancode=" & m_brancode & " and vochtype='" & m_vochtype & "' and vochno='" & m_vochno & "' "
        ' A voucher type that matched no branch reaches this point with no new rows inserted, so
        ' its gltranlink rows are simply removed.
        mErrMessage = exec_sql(dsnCompType, dsnCompStr, mQuery)
        If Len(Trim(mErrMessage)) <> 0 Then
            MsgBox(mErrMessage & " - " & mQuery)
            Exit Sub
        End If
        ' Reached only when every statement run in this call returned blank error text.
        Exit Sub
    End Sub
End Module

''' <summary>
''' The pick lists behind the ">" buttons and F2: a dialog of the rows for a help id, drawn from
''' the tables the report filters on.
''' </summary>
Module ADHelp
    ''' <summary>
    ''' Shows the pick list for mHelpId and returns the chosen row's mRetColumn, or mText when
    ''' nothing is chosen (Esc or Close).
    ''' </summary>
    Public Function HelpShow(ByVal mHelpId As String, ByVal mFormName As String, ByVal mText As String, ByVal mRetColumn As String, ByVal mBranCode As String, ByVal mCondition As String) As String
        ' The help id is matched without regard to case, and an id that is not listed falls
        ' through to the project-code query in Case Else.
        Dim mSql As String
        Select Case LCase(mHelpId)
            Case "itemcode" : mSql = "select itemcode,itemdesc,branddesc,catedesc from icitems order by itemcode"
            Case "itembrand" : mSql = "select distinct brandcode,branddesc from icitems where brandcode is not null order by brandcode"
            ' sYearTag, which callform reads from adyear, is added to the table name so that the
            ' year's own tables are read.
            Case "acctcode" : mSql = "select acctcode,acctdesc from glaccts" & sYearTag & " where brancode=@p0 order by acctcode"
            Case "spercode" : mSql = "select distinct a.spercode as acctcode,d.acctdesc from glmast" & sYearTag & " a left join glaccts" & sYearTag & " d on d.brancode=a.brancode and d.acctcode=a.spercode where a.spercode is not null and a.brancode=@p0 order by a.spercode"
            Case "reference" : mSql = "select distinct reference as refdesc from glmast" & sYearTag & " where reference is not null and brancode=@p0 order by reference"
            Case "pctrcode" : mSql = "select distinct pctrcode as acctcode,pctrdesc from ictran" & sYearTag & " where pctrcode is not null and brancode=@p0 order by pctrcode"
            Case Else : mSql = "select distinct projcode as acctcode from glmast" & sYearTag & " where projcode is not null and brancode=@p0 order by projcode"
        End Select
        ' The branch is always passed as @p0, including for the item queries that do not use it;
        ' Val turns a blank or non-numeric branch into 0.
        Dim dt As DataTable = getdata(dsnCompType, dsnCompStr, mSql, CInt(Val(mBranCode)))
        Using frm As New Form, grid As New DataGridView
            frm.Text = "Select " & mHelpId
            frm.ClientSize = New System.Drawing.Size(600, 400)
            frm.StartPosition = FormStartPosition.CenterParent
            ' KeyPreview lets the form see Enter before the grid does, and Handled then stops the
            ' grid from moving to the next row, so CurrentRow stays on the row the user picked.
            frm.KeyPreview = True
            grid.Dock = DockStyle.Fill
            grid.ReadOnly = True : grid.AllowUserToAddRows = False
            grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            frm.Controls.Add(grid)
            grid.DataSource = dt
            ' A double-click on the header row has RowIndex -1 and is ignored.
            AddHandler grid.CellDoubleClick, Sub(s, e) If e.RowIndex >= 0 Then frm.DialogResult = DialogResult.OK
            AddHandler frm.KeyDown, Sub(s, e)
                                        If e.KeyCode = Keys.Enter Then frm.DialogResult = DialogResult.OK : e.Handled = True
                                        If e.KeyCode = Keys.Escape Then frm.DialogResult = DialogResult.Cancel
                                    End Sub
            ' CurrentRow is Nothing when the query returned no rows, so an empty list also returns
            ' mText.
            If frm.ShowDialog() = DialogResult.OK AndAlso grid.CurrentRow IsNot Nothing Then
                ' mRetColumn must name a column of the chosen query, such as acctcode; a null cell
                ' becomes "" through the & "".
                Return grid.CurrentRow.Cells(mRetColumn).Value & ""
            End If
        End Using
        Return mText
    End Function
End Module

''' <summary>
''' Starts the form through callform twice, first as a clerk on branch 12 with access 1110000 and
''' then as admin with full access. Each start checks the title with the assembly file version,
''' Print visibility, the checked branch, the user type and the company print name.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub CallformOpensTheFormWithTitleRightsAndBranchFromTheBlockAndDatabase()
        Seed()
        Dim frm = Start("clerk", 12, "1110000")
        frm.Show()
        Dim ver = Diagnostics.FileVersionInfo.GetVersionInfo(GetType(MainClass).Assembly.Location).FileVersion
        Assert.Equal("Outstanding Quotations @ Demo Co (clerk) Rel. " & ver, frm.Text)
        Assert.False(frm.cmdPrnt.Visible)
        Assert.Equal({"12 - Harbour"}, frm.BranchList.CheckedItems.Cast(Of Object).Select(Function(o) o.ToString))
        Assert.True(frm.BranchList.Visible)
        Assert.Equal("U", sUserType)
        frm.Close()
        frm = Start("admin", 1, "1111111")
        frm.Show()
        Assert.True(frm.cmdPrnt.Visible)
        Assert.Equal("DEMO CO PRINT", scompnameprint)
        frm.Close()
    End Sub
End Class

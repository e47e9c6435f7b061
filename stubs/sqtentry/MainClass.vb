''' <summary>
''' Stand-in for the ERP's Sales Quotation entry screen, another component that this one opens
''' through ExecDLL. callform returns a small form that shows the menu text, the linked branch,
''' the document number and the access string of the link block; LastBlock keeps the block.
''' </summary>
Public Class MainClass
    Public Shared LastBlock As String = ""
    Public Function callform(ByVal mstrPass As String) As Object
        LastBlock = mstrPass
        Dim frm As New Form With {.Name = "OESQTENTRY", .Text = GetTag(mstrPass, "MDES"), .Width = 500, .Height = 220}
        Dim lbl As New Label With {.Name = "LinkLabel", .Dock = DockStyle.Fill, .Font = New System.Drawing.Font("Sans", 12)}
        lbl.Text = "Branch: " & GetTag(mstrPass, "LINKBRANCH") & vbCrLf & "Document: " & GetTag(mstrPass, "LINKDOC") & vbCrLf & "Access: " & GetTag(mstrPass, "ACCESS")
        frm.Controls.Add(lbl)
        Return frm
    End Function
    Private Function GetTag(ByVal mstrPass As String, ByVal mTag As String) As String
        Dim mStart As Integer = mstrPass.IndexOf("<" & mTag & ">")
        If mStart < 0 Then Return ""
        mStart += mTag.Length + 2
        Return mstrPass.Substring(mStart, mstrPass.IndexOf("</" & mTag & ">", mStart) - mStart)
    End Function
End Class

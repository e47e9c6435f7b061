''' <summary>The report window: WebBrowser1 fills it and shows the HTML that a report sets.</summary>
Public Class ShowHTMLRpt
    Inherits System.Windows.Forms.Form
    Friend WithEvents WebBrowser1 As New WebBrowser
    Public Sub New()
        Me.Text = "Report"
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.StartPosition = FormStartPosition.CenterScreen
        WebBrowser1.Dock = DockStyle.Fill
        Me.Controls.Add(WebBrowser1)
    End Sub
End Class

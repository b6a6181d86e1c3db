''' <summary>The alert balloon shown at the screen's corner; labelx2 holds its tip.</summary>
Public Class AlertForm
    Inherits DevComponents.DotNetBar.Balloon
    Friend WithEvents labelx2 As DevComponents.DotNetBar.LabelX

    Public Sub New()
        labelx2 = New DevComponents.DotNetBar.LabelX With {.Name = "labelx2", .Dock = DockStyle.Fill, .Padding = New Padding(8),
            .Text = "Tip: verified addresses keep their result; turn rechecking off to verify only the new ones."}
        Controls.Add(labelx2)
        Size = New Size(300, 110)
    End Sub
End Class

''' <summary>
''' Lets the user pick a color scheme by name in ComboBox1 and apply it with ButtonX1, or close the
''' form with ButtonX2. Only Blue, Silver, Black and Vista Glass map to an eColorScheme value passed
''' to ApplyColorScheme; any other text changes nothing.
''' </summary>
Public Class ThemeForm

    Private Sub ButtonX2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX2.Click
        Me.Close()
    End Sub

    Private Sub ButtonX1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX1.Click
        Select Case Me.ComboBox1.Text
            Case "Blue"
                ApplyColorScheme(DevComponents.DotNetBar.eColorScheme.Blue)
            Case "Silver"
                ApplyColorScheme(DevComponents.DotNetBar.eColorScheme.Silver)
            Case "Black"
                ApplyColorScheme(DevComponents.DotNetBar.eColorScheme.Black)
            Case "Vista Glass"
                ApplyColorScheme(DevComponents.DotNetBar.eColorScheme.VistaGlass)
        End Select

    End Sub
End Class

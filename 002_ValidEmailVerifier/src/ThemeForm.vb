Public Class ThemeForm

    Private Sub ButtonX2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX2.Click
        Me.Close()
    End Sub

    Private Sub ButtonX1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX1.Click
        ' Matching is on the exact item text, so renaming a combo item needs the same change here.
        Select Case Me.ComboBox1.Text
            Case "Blue"

            Case "Silver"

            Case "Black"

            Case "Vista Glass"

        End Select

    End Sub
End Class

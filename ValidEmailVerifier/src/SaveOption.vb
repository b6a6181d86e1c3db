''' <summary>
''' Asks which results to save: Valid, Invalid, Looks Valid (unsuccessful) and Not Tested. OK sets
''' Form1.Saveoptionvalue to 1, Cancel to 0.
''' </summary>
Public Class SaveOption

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        Form1.Saveoptionvalue = 1
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Form1.Saveoptionvalue = 0
        Me.Close()
    End Sub
End Class

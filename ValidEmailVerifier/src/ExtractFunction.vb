Imports DevComponents.AdvTree
Imports Chilkat.StringArray
Imports System.Text.RegularExpressions
Public Class ExtractFunction
    Public Function Extractregularexpression(ByVal text As String) As System.Text.RegularExpressions.MatchCollection
        ' Matches a run of digits, letters, dots, underscores or hyphens, then an @, a domain, and
        ' a suffix of 2 to 6 letters, ignoring case.
        Dim reg As New Regex("\b[\d._a-z-]+@[\d.a-z-]+\.[a-z]{2,6}", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        Return reg.Matches(text)
    End Function

    Public Sub Startextraction(ByVal filename As String, ByVal adv As AdvTree, Optional ByVal opermode As Integer = 0)
        Dim extractarr As New Chilkat.StringArray
        Dim readarray As New Chilkat.StringArray
        Dim mc As System.Text.RegularExpressions.MatchCollection
        ' Unique makes the array drop repeated matches, so each address is appended once.
        extractarr.Unique = True
        ' Mode 0 reads the argument as a file path; any other value treats the argument as the
        ' text itself.
        If opermode = 0 Then
            readarray.LoadFromFile(filename)
        Else
            readarray.LoadFromText(filename)
        End If
        For nT As Integer = 0 To readarray.Length - 1

            mc = Extractregularexpression(readarray.GetString(nT))

            For Each m As System.Text.RegularExpressions.Match In mc
                extractarr.Append(m.Value)
            Next
        Next
        ' With no matches, the status label is reset and the tree is left untouched.
        If extractarr.Count = 0 Then
            MsgBox("No email ID found.")
            Form1.ButtonItem14.Text = "Status: idle"
            Exit Sub
        End If
        Dim import As New ImportToAdv
        import.importtonode(extractarr, adv)

        MsgBox("Successfully extracted all emails.")
        Form1.ButtonItem14.Text = "Status: idle"
    End Sub
End Class

Imports DevComponents.AdvTree

Public Class ImportToAdv
    ''' <summary>
    ''' Adds one node per string: the address, then its domain and probable name split at "@", or
    ''' "Can't retrieve" for both when there is no "@".
    ''' </summary>
    Public Sub importtonode(ByVal emails As Chilkat.StringArray, ByVal adv As AdvTree)
        For i As Integer = 0 To emails.Count - 1
            Dim email As String = Trim(emails.GetString(i))
            Dim mydomain As String = "Can't retrieve"
            Dim myname As String = "Can't retrieve"
            If email.Contains("@") Then
                mydomain = email.Substring(InStr(email, "@"))
                myname = email.Substring(0, InStr(email, "@") - 1)
            End If
            Dim newnode As New Node(email)
            newnode.Cells.Add(New Cell(mydomain))
            newnode.Cells.Add(New Cell(myname))
            adv.Nodes.Add(newnode)
        Next
    End Sub
End Class

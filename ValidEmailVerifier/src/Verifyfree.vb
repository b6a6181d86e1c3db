' Checks one address and hands the outcome back through a delegate. Checkrules returns
' comma-separated fields; when the first is "checked", the second picks "400|Did not retrieve" for
' valid or "420" otherwise. In every other case FreeVerify queries urltouse for the result.
Imports ChilkatDotNet2
Imports System.Net.Sockets
Imports System.Net.Mail
Imports DevComponents.DotNetBar
Imports System.Data.OleDb
Imports DevComponents.AdvTree

Public Class VerifyFree
    Public Ind As Integer
    Public Emailtocheck As String
    Public Updatedelegate As Form1.UpdateClassDelegate
    Public Sub Getverifyfree(ByVal urltouse As String)
        Dim validation() As String = New Mibera.Fal.Fal().Checkrules(Emailtocheck).Split(",")
        Dim ret As String = ""
        If validation(0) = "checked" Then
            If LCase(validation(1)) = "valid" Then
                ret = "400|" & "Did not retrieve"
            Else
                ret = "420"
            End If
        Else

            ret = New FreeVerify() With {.Emailid = Emailtocheck}.Verifyemailfreebackup(urltouse)

        End If
        ' Ind goes back with the result so the receiver can match it to its row.
        Updatedelegate.Invoke(Ind, ret)

    End Sub
End Class

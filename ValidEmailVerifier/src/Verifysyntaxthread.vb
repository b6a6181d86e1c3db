' Checks one address's syntax, then reports its index and the result, as text, through the
' delegate.
Imports Mibera.Bal

Public Class Verifysyntaxthread
    Public Emailtocheck As String
    Public Ind As Integer
    Public Updatedelegate As Form1.UpdateClassDelegate
    Public Sub Getsyntaxresult()
        Dim bal As New Mibera.Bal.Bal
        Updatedelegate(Ind, CStr(bal.IsValidEmailAddress(Emailtocheck)))
    End Sub

End Class

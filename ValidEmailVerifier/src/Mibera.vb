Imports System.Text.RegularExpressions

Namespace Global.Mibera.Bal
    Public Class Bal
        ''' <summary>True when the address has the syntax name@domain.tld.</summary>
        Public Function IsValidEmailAddress(ByVal emailaddress As String) As Boolean
            If emailaddress Is Nothing Then Return False
            Return Regex.IsMatch(emailaddress, "^[\w!#$%&'*+/=?^`{|}~-]+(\.[\w!#$%&'*+/=?^`{|}~-]+)*@([a-z\d]([a-z\d-]*[a-z\d])?\.)+[a-z]{2,}$", RegexOptions.IgnoreCase)
        End Function
    End Class
End Namespace

Namespace Global.Mibera.Fal
    ''' <summary>Answers the rules' verdict for an address: "checked,&lt;values&gt;" or "Check".</summary>
    Public Class Fal
        Public Function Checkrules(ByVal emailid As String) As String
            Return New Global.ValidEmailVerifier.CheckRules().returnrulesresult(emailid)
        End Function
    End Class
End Namespace

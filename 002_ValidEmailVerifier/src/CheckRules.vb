Imports DevComponents.AdvTree

Public Class CheckRules
    Public Structure rules
        Public condition As String
        Public words As String
        Public values As String
    End Structure
    Dim checkrule As Boolean = False
    Dim ruleslist As ArrayList = New ArrayList
    Public Sub New()
        checkrule = My.Settings.ruleenabled
    End Sub
    Public Function returnrulesresult(ByVal emailtocheck As String) As String
        Dim result As String = "Check"


        Return result

    End Function

    Public Sub markallrules()
        Dim ruleslist As New ArrayList
        ruleslist = My.Settings.rulessettings
        If ruleslist IsNot Nothing Then
            Dim rule As Node = New Node
            For Each strItem As String In ruleslist
                Dim toadd() As String = strItem.Split(",")

            Next
        End If


    End Sub

End Class

Imports DevComponents.AdvTree

Public Class CheckRules
    Public Structure rules
        Public condition As String
        Public words As String
        Public values As String
    End Structure
    ''' <summary>
    ''' Read once from settings in the constructor, so later changes to ruleenabled do not affect an
    ''' existing instance.
    ''' </summary>
    Dim checkrule As Boolean = False
    Dim ruleslist As ArrayList = New ArrayList
    Public Sub New()
        checkrule = My.Settings.ruleenabled
    End Sub
    Public Function returnrulesresult(ByVal emailtocheck As String) As String
        Dim result As String = "Check"
        ' The first rule that matches the address (the text before any comma) decides.
        If checkrule = True AndAlso My.Settings.rulessettings IsNot Nothing Then
            Dim address As String = LCase(emailtocheck.Split(",")(0))
            For Each strItem As String In My.Settings.rulessettings
                ' Each saved rule is "condition,words,values". Only the first three fields are
                ' read, so a value containing commas is cut short, and an entry with fewer than
                ' three fields throws an IndexOutOfRangeException out of this method.
                Dim toadd() As String = strItem.Split(",")
                Dim rule As New rules With {.condition = toadd(0), .words = LCase(toadd(1)), .values = toadd(2)}
                If (rule.condition = "Contains" AndAlso address.Contains(rule.words)) OrElse
                   (rule.condition = "Starts With" AndAlso address.StartsWith(rule.words)) OrElse
                   (rule.condition = "Ends With" AndAlso address.EndsWith(rule.words)) Then
                    Return "checked," & rule.values
                End If
            Next
        End If

        ' When rules are off, no rules are saved, or no rule matches, the caller gets "Check".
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

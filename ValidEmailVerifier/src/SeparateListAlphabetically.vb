' Filters a list of strings by what each starts with and turns every kept entry into a
' single-quoted literal, with commas removed and apostrophes doubled. Each entry is trimmed before
' it is tested. The plain functions add a ",0" suffix; the functions ending in 1, and
' returnunsuccessfullist, do not.
Imports System.Collections.ArrayList

Module SeparateListAlphabetically
    Public Function returnalphabetlist(ByVal fromlist As ArrayList, ByVal alphabet As String) As ArrayList
        Dim emaillist As New ArrayList

        emaillist.Clear()
        For Each item As String In fromlist

            item = item.Trim

            If item.StartsWith(alphabet) Then
                emaillist.Add("'" & item.Replace(",", "").Replace("'", "''") & "',0")

            End If
        Next

        Return emaillist
    End Function

    Public Function returnnumlist(ByVal fromlist As ArrayList) As ArrayList
        Dim emaillist As New ArrayList

        emaillist.Clear()
        For Each item As String In fromlist

            item = item.Trim

            ' The length check stops Substring from throwing on blank entries.
            If item.Length > 0 AndAlso IsNumeric(item.Substring(0, 1)) Then
                emaillist.Add("'" & item.Replace(",", "").Replace("'", "''") & "',0")

            End If
        Next

        Return emaillist
    End Function
    Public Function returnalphabetlist1(ByVal fromlist As ArrayList, ByVal alphabet As String) As ArrayList
        Dim emaillist As New ArrayList

        emaillist.Clear()
        For Each item As String In fromlist

            item = item.Trim

            If item.StartsWith(alphabet) Then
                emaillist.Add("'" & item.Replace(",", "").Replace("'", "''") & "'")

            End If
        Next

        Return emaillist
    End Function

    Public Function returnunsuccessfullist(ByVal fromlist As ArrayList) As ArrayList
        Dim emaillist As New ArrayList

        emaillist.Clear()
        For Each item As String In fromlist

            item = item.Trim
            ' Nothing is filtered here, so a blank entry still becomes ''.
            emaillist.Add("'" & item.Replace(",", "").Replace("'", "''") & "'")
        Next

        Return emaillist

    End Function

    Public Function returnnumlist1(ByVal fromlist As ArrayList) As ArrayList
        Dim emaillist As New ArrayList

        emaillist.Clear()
        For Each item As String In fromlist

            item = item.Trim

            If item.Length > 0 AndAlso IsNumeric(item.Substring(0, 1)) Then
                emaillist.Add("'" & item.Replace(",", "").Replace("'", "''") & "'")

            End If
        Next

        Return emaillist
    End Function
End Module

Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Module DeleteItem

    ''' <summary>
    ''' Indices are collected in tree order first and removed afterward, because removing nodes
    ''' while enumerating the same Nodes collection would disturb the loop.
    ''' </summary>
    Sub Deleteinvalid()
        Dim deletenode As New ArrayList
        Dim nodecount As Integer
        For Each msnode As Node In Form1.AdvTree1.Nodes
            ' Nodes with three or fewer cells have no status cell yet, so they are skipped.
            If msnode.Cells.Count > 3 Then
                If msnode.Cells(3).Text = "Invalid" Then
                    deletenode.Add(msnode.Index)
                End If
            End If
        Next
        nodecount = 0
        For Each nod As Integer In deletenode
            ' Each earlier removal shifts later nodes up by one, so the stored index is reduced by
            ' the count of removals so far; stored indices 2 and 5 remove node 2 and then node 4.
            nod -= nodecount
            Form1.AdvTree1.Nodes(nod).Remove()
            nodecount += 1
        Next
        MsgBox((deletenode.Count) & " Invalid ID(s) deleted.")
        deletenode.Clear()

    End Sub
    ''' <summary>
    ''' Works like Deleteinvalid but matches "Valid" in the fourth cell.
    ''' </summary>
    Sub Deletevalid()
        Dim deletenode As New ArrayList
        Dim nodecount As Integer
        For Each msnode As Node In Form1.AdvTree1.Nodes
            If msnode.Cells.Count > 3 Then
                If msnode.Cells(3).Text = "Valid" Then
                    deletenode.Add(msnode.Index)
                End If
            End If
        Next
        nodecount = 0
        For Each nod As Integer In deletenode
            nod -= nodecount
            Form1.AdvTree1.Nodes(nod).Remove()
            nodecount += 1
        Next
        MsgBox((deletenode.Count) & " Valid ID(s) deleted.")
        deletenode.Clear()

    End Sub
End Module

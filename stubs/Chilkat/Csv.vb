' Stand-in for Chilkat's Csv (not served): a table of cells saved as comma-separated lines.
Public Class Csv
    Private ReadOnly columnNames As New List(Of String)
    Private ReadOnly rows As New List(Of List(Of String))
    Public Property HasColumnNames As Boolean

    Public Function SetColumnName(ByVal index As Integer, ByVal name As String) As Boolean
        Place(columnNames, index, name)
        Return True
    End Function

    Public Function SetCell(ByVal row As Integer, ByVal col As Integer, ByVal content As String) As Boolean
        While rows.Count <= row
            rows.Add(New List(Of String))
        End While
        Place(rows(row), col, content)
        Return True
    End Function

    ''' <summary>Writes the header row (with HasColumnNames) and then each row.</summary>
    Public Function SaveFile(ByVal path As String) As Boolean
        Dim lines As New List(Of String)
        If HasColumnNames Then lines.Add(Joined(columnNames))
        For Each r As List(Of String) In rows
            lines.Add(Joined(r))
        Next
        ' A path that cannot be written throws here in this stub, unlike Chilkat's SaveFile, which
        ' reports a failed write by returning False.
        IO.File.WriteAllLines(path, lines)
        Return True
    End Function

    Private Shared Sub Place(ByVal list As List(Of String), ByVal index As Integer, ByVal value As String)
        While list.Count <= index
            list.Add("")
        End While
        list(index) = value
    End Sub

    Private Shared Function Joined(ByVal fields As List(Of String)) As String
        Return String.Join(",", fields.Select(Function(f) If(f.Contains(",") OrElse f.Contains(""""), """" & f.Replace("""", """""") & """", f)))
    End Function
End Class

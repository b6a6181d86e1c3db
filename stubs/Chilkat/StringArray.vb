' Stand-in for Chilkat's StringArray (not served): a list of strings, one per line of a file or text.
''' <summary>With Unique set, a string that is already held is not added again.</summary>
Public Class StringArray
    Implements IDisposable
    Private ReadOnly strings As New List(Of String)
    Public Property Unique As Boolean
    Public Property Crlf As Boolean

    Public ReadOnly Property Count As Integer
        Get
            Return strings.Count
        End Get
    End Property

    Public ReadOnly Property Length As Integer
        Get
            Return strings.Count
        End Get
    End Property

    Public Function Append(ByVal str As String) As Boolean
        If Unique AndAlso strings.Contains(str) Then Return False
        strings.Add(str)
        Return True
    End Function

    Public Function Contains(ByVal str As String) As Boolean
        Return strings.Contains(str)
    End Function

    Public Function GetString(ByVal index As Integer) As String
        Return strings(index)
    End Function

    ''' <summary>Appends each non-empty line of the text.</summary>
    Public Function LoadFromText(ByVal text As String) As Boolean
        If text Is Nothing Then Return False
        For Each line As String In text.Split({ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Append(line)
        Next
        Return True
    End Function

    Public Function LoadFromFile(ByVal path As String) As Boolean
        If Not IO.File.Exists(path) Then Return False
        Return LoadFromText(IO.File.ReadAllText(path))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        strings.Clear()
    End Sub
End Class

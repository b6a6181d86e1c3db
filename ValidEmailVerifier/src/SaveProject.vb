''' <summary>
''' Keeps the list as a saved project under the application data folder, in VEVData\Saved Project,
''' and makes the status page of a verification run.
''' </summary>
Module SaveProject
    Private ReadOnly datafolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\VEVData\"

    ''' <summary>
    ''' Saves every address of the list, one a CRLF-ended line as SavedList counts them, as a new
    ''' project named from the date and time, with the empty value file that SavedList deletes with it.
    ''' </summary>
    Public Sub checksave(ByVal savenew As Boolean)
        If Not savenew Then Exit Sub
        Dim projectname As String = "Project " & DateTime.Now.ToString("yyyy-MM-dd HH-mm-ss")
        Dim projectfolder As String = datafolder & "Saved Project\"
        System.IO.Directory.CreateDirectory(projectfolder & "Value")
        System.IO.File.WriteAllText(projectfolder & projectname & ".txt", String.Concat(Form1.AdvTree1.Nodes.Cast(Of DevComponents.AdvTree.Node).Select(Function(n) n.Text & vbCrLf)))
        System.IO.File.WriteAllText(projectfolder & "Value\" & projectname & "value.txt", "")
    End Sub

    ''' <summary>Makes a new status page and returns its path.</summary>
    Public Function returnsavefilename1() As String
        System.IO.Directory.CreateDirectory(datafolder & "Status")
        Dim statusfile As String = datafolder & "Status\Status " & DateTime.Now.ToString("yyyy-MM-dd HH-mm-ss-fff") & ".html"
        System.IO.File.WriteAllText(statusfile, "<html><body><h2>Verification status</h2>" & vbCrLf)
        Return statusfile
    End Function
End Module

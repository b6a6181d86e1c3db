Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO


''' <summary>
''' Lists the saved projects kept under the application data folder in VEVData\Saved Project, one
''' row per file, for loading or deleting.
''' </summary>
Public Class SavedList
    Private Sub ButtonX3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX3.Click
        Me.Close()
    End Sub
    Private Sub ButtonX1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX1.Click
        ' The name of each selected row is added to the folder path. Selecting "list1" gives
        ' ...\Saved Project\list1.txt.
        Dim projectfolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\VEVData" & "\"
        projectfolder = projectfolder & "Saved Project" & "\"

        If SavedListView1.SelectedItems.Count = 0 Then Exit Sub
        ' The main window is cleared first so that the loaded files replace the current list
        ' instead of adding to it. Totals are recalculated only after the load.
        Form1.Newdeleteall()
        For Each item As ListViewItem In SavedListView1.SelectedItems
            Form1.Openfromtextfile(projectfolder & item.Text & ".txt")
        Next
        Form1.Calculatetotal()
    End Sub


    Private Sub ButtonX2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX2.Click
        If SavedListView1.SelectedItems.Count > 0 Then
            Dim projectfolder As String, valuefolder As String
            projectfolder = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\VEVData" & "\"
            projectfolder = projectfolder & "Saved Project" & "\"
            valuefolder = projectfolder & "Value" & "\"
            For Each item As ListViewItem In SavedListView1.SelectedItems
                Me.SavedListView1.Items.Remove(item)
                ' If a delete fails, the error is shown in a message box. The row has already been
                ' removed from the list at this point.
                Try
                    System.IO.File.Delete(projectfolder & item.Text & ".txt")
                    System.IO.File.Delete(valuefolder & item.Text & "value.txt")

                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next

        End If
    End Sub

    Private Sub SavedList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SavedListView1.Items.Clear()

        Dim projectfolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\VEVData" & "\"
        Dim projectname = String.Empty
        Dim linecount As Integer = 0
        projectfolder = projectfolder & "Saved Project"
        If Dir(projectfolder, FileAttribute.Normal) IsNot Nothing AndAlso String.IsNullOrEmpty(Dir(projectfolder, FileAttribute.Normal)) Then
            System.IO.Directory.CreateDirectory(projectfolder)
        End If
        For Each foundFile As String In System.IO.Directory.GetFiles(projectfolder)
            ' Mono lists the files with "/" separators; the name is cut at the last backslash.
            projectname = foundFile.Replace("/", "\")
            ' Keeps the text between the last backslash and the last dot, so "...\Saved
            ' Project\list1.txt" becomes "list1".
            projectname = projectname.Substring(projectname.LastIndexOf("\", StringComparison.CurrentCulture) + 1, projectname.LastIndexOf(".", StringComparison.CurrentCulture) - projectname.LastIndexOf("\", StringComparison.CurrentCulture) - 1)
            SavedListView1.Items.Add(projectname)


            ' The row just added has index Count - 1.
            Dim last As Integer = SavedListView1.Items.Count
            SavedListView1.Items(last - 1).SubItems.Add(File.GetCreationTime(foundFile).ToString)
            SavedListView1.Items(last - 1).SubItems.Add(System.IO.File.GetLastWriteTime(foundFile))
            ' UBound is the last index, which is one less than the number of pieces. Three lines
            ' that each end in CRLF give 3, and an empty file gives 0.
            linecount = UBound(System.IO.File.ReadAllText(foundFile).Split(vbCrLf), 1)
            SavedListView1.Items(last - 1).SubItems.Add(linecount)
        Next
    End Sub
End Class

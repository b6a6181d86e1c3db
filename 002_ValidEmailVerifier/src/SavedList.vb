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
        Dim newvaluefilepath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\VEVData" & "\"
        newvaluefilepath = newvaluefilepath & "Saved Project" & "\"
        Dim newvaluefilepath2 As String = newvaluefilepath & "Value" & "\"

        If SavedListView1.SelectedItems.Count = 0 Then Exit Sub
        ' The main window is cleared first so that the loaded files replace the current list
        ' instead of adding to it. Totals are recalculated only after the load.
        Form1.Newdeleteall()
        For Each item As ListViewItem In SavedListView1.SelectedItems
            Form1.Openfromtextfile(newvaluefilepath & item.Text & ".txt")
        Next
        Form1.Calculatetotal()
    End Sub


    Private Sub ButtonX2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonX2.Click
        If SavedListView1.SelectedItems.Count > 0 Then
            Dim newvaluefilepath As String, newvaluefilepath2 As String
            newvaluefilepath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\VEVData" & "\"
            newvaluefilepath = newvaluefilepath & "Saved Project" & "\"
            newvaluefilepath2 = newvaluefilepath & "Value" & "\"
            For Each item As ListViewItem In SavedListView1.SelectedItems
                Me.SavedListView1.Items.Remove(item)
                ' If a delete fails, the error is shown in a message box. The row has already been
                ' removed from the list at this point.
                Try
                    System.IO.File.Delete(newvaluefilepath & item.Text & ".txt")
                    System.IO.File.Delete(newvaluefilepath2 & item.Text & "value.txt")

                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next

        End If
    End Sub

    Private Sub SavedList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SavedListView1.Items.Clear()

        Dim newspacename As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\VEVData" & "\"
        Dim afile = String.Empty
        Dim splitcharacter As Integer = 0
        newspacename = newspacename & "Saved Project"
        If Dir(newspacename, FileAttribute.Normal) IsNot Nothing AndAlso String.IsNullOrEmpty(Dir(newspacename, FileAttribute.Normal)) Then
            System.IO.Directory.CreateDirectory(newspacename)
        End If
        For Each foundFile As String In System.IO.Directory.GetFiles(newspacename)
            ' Mono lists the files with "/" separators; the name is cut at the last backslash.
            afile = foundFile.Replace("/", "\")
            ' Keeps the text between the last backslash and the last dot, so "...\Saved
            ' Project\list1.txt" becomes "list1".
            afile = afile.Substring(afile.LastIndexOf("\", StringComparison.CurrentCulture) + 1, afile.LastIndexOf(".", StringComparison.CurrentCulture) - afile.LastIndexOf("\", StringComparison.CurrentCulture) - 1)
            SavedListView1.Items.Add(afile)


            ' The row just added has index Count - 1.
            Dim last As Integer = SavedListView1.Items.Count
            SavedListView1.Items(last - 1).SubItems.Add(File.GetCreationTime(foundFile).ToString)
            SavedListView1.Items(last - 1).SubItems.Add(System.IO.File.GetLastWriteTime(foundFile))
            ' UBound is the last index, which is one less than the number of pieces. Three lines
            ' that each end in CRLF give 3, and an empty file gives 0.
            splitcharacter = UBound(System.IO.File.ReadAllText(foundFile).Split(vbCrLf), 1)
            SavedListView1.Items(last - 1).SubItems.Add(splitcharacter)
        Next
    End Sub
End Class

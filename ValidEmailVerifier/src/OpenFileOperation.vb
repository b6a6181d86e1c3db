' Loads email addresses into an AdvTree, either from a text file with one address per line or from
' the first column of an Excel sheet read through Importfromexcelfile. Both paths collect the
' addresses in a de-duplicating Chilkat string array and pass it to ImportToAdv.importtonode, then
' reset the main form's status button and show a hint alert.
Imports System.Data.OleDb
Imports DevComponents.AdvTree
Public Class OpenFileOperation

    Public Sub New()
    End Sub

    Public Sub Openfileinback(ByVal filename As String, ByVal adv As AdvTree)
        Dim emails As New Chilkat.StringArray
        ' Unique drops repeated addresses as they are added, so each address reaches the tree only
        ' once.
        emails.Unique = True
        emails.Crlf = True
        emails.LoadFromFile(filename)
        Dim importer As New ImportToAdv
        importer.importtonode(emails, adv)
        MsgBox("Successfully extracted all emails.")
        My.Forms.Form1.ButtonItem14.Text = "Status: idle"
        ShowAlert.ShowLoadAlert("If your text file is not well decorated i.e., 1 Id per line then use Extract From Text File method to get all the emails in that text file. This method is a little bit slower but very effective.")
    End Sub

    Public Sub Openfilefromdata(ByVal filename As String, ByVal adv As AdvTree)
        Dim emails As New Chilkat.StringArray
        emails.Unique = True
        ' Headers are off, so the provider names the columns F1, F2 and so on, and F1 is the
        ' sheet's first column whatever its top cell holds.
        Dim table As DataTable = Importfromexcelfile(filename)
        For Each row As DataRow In table.Rows
            emails.Append(row("F1").ToString)
        Next
        Dim importer As New ImportToAdv
        importer.importtonode(emails, adv)
        MsgBox("Successfully extracted all emails.")
        My.Forms.Form1.ButtonItem14.Text = "Status: idle"
        ShowAlert.ShowLoadAlert("If your text file is not well decorated i.e., 1 Id per line then use Extract From Text File method to get all the emails in that text file. This method is a little bit slower but very effective.")
    End Sub

    Public Function Importfromexcelfile(ByVal filename As String) As DataTable
        Dim hasHeaders As Boolean = False
        ' IMEX=1 makes the driver read mixed-type columns as text, and the Jet 4.0 provider with
        ' Excel 8.0 reads .xls workbooks.
        Dim connectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & filename & "';Extended Properties='Excel 8.0;HDR=" & IIf(hasHeaders, "Yes", "No") & ";IMEX=1'"
        ' The workbook must contain a sheet named Sheet1, or Fill throws.
        Dim query As String = "SELECT [F1] FROM [Sheet1$]"
        Dim result As New DataTable
        Using connection As New OleDbConnection(connectionString)
            Dim adapter As New OleDbDataAdapter(query, connection)
            adapter.Fill(result)
        End Using
        Return result
    End Function

End Class

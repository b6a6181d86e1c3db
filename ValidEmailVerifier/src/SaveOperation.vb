' Exports the rows of the main form's result tree to a file the user picks. Each save routine
' first calls savestep1, which checks the license, checks that the tree is not empty, and shows
' the save-file and options dialogs; it returns Nothing to abort at any of those points. The
' ticked options become a status filter in getdesirednodes, which matches each node's
' DataKeyString. The text routine writes addresses only, while the csv and xls routines write six
' columns through a Chilkat Csv object. The target path is read back from Form1.SaveFileDialog1
' after savestep1, so that dialog's state links the two steps.
Imports DevComponents.AdvTree
Imports System.Text
Imports System.IO
Imports Chilkat
Module SaveOperation
    ''' <summary>
    ''' Returns True when the license check passes. Otherwise it shows a Yes/No upgrade prompt,
    ''' opens the purchase page with the stored order id appended on Yes, and returns False either
    ''' way.
    ''' </summary>
    Public Function checklicensebeforesaving() As Boolean
        If CheckLicense.Checklicense() = False Then
            If MsgBox("Save features is disabled in Valid Email Verifier Free Edition. Get the Valid Email Verifier Full Version to save the list in multiple formats (*.txt, *.csv, *.xls, *.rtf, *.html) now. Do you want to upgrade to Valid Email Verifier Full Version?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                System.Diagnostics.Process.Start("http://www.vendor-shop.example/BuyNow.aspx" & My.Settings.orderid)
            End If
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' True only when the tree has at least one top-level node, so an empty list is refused before
    ''' any dialog appears.
    ''' </summary>
    Public Function checkcount() As Boolean
        If Form1.AdvTree1.Nodes.Count > 0 Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Collects the wanted status words from the first three flags, then keeps each top-level node
    ''' whose DataKeyString is one of them. A node with an empty key counts as unchecked and is kept
    ''' only when getunchecked is set. For example, with getvalid and getunchecked set, an "Invalid"
    ''' node is dropped and an unkeyed node is kept. Tree order is preserved.
    ''' </summary>
    Public Function getdesirednodes(ByVal getvalid As Boolean, ByVal getinvalid As Boolean, ByVal getunsuccessful As Boolean, ByVal getunchecked As Boolean) As NodeCollection
        Dim q As Node
        Dim desirednodes As New NodeCollection
        Dim condition As Chilkat.StringArray

        condition = New StringArray
        If getvalid = True Then
            condition.Append("Valid")
        End If
        If getinvalid = True Then
            condition.Append("Invalid")
        End If
        If getunsuccessful = True Then
            condition.Append("Unsuccessful")
        End If

        For Each q In Form1.AdvTree1.Nodes
            If q.DataKeyString <> "" Then
                If condition.Contains(q.DataKeyString) Then
                    desirednodes.Add(q)
                End If
            Else

                If getunchecked = True Then
                    desirednodes.Add(q)
                End If
            End If
        Next
        Return desirednodes


    End Function
    Public Function getdesirednodesarray() As ArrayList
        getdesirednodesarray = New ArrayList
        Dim q As Node
        getdesirednodesarray.Clear()
        For Each q In Form1.AdvTree1.Nodes
            If q.DataKeyString <> "" Then
                If q.DataKeyString = "Valid" Then
                    getdesirednodesarray.Add(q.Text & "1")
                ElseIf q.DataKeyString = "Invalid" Then
                    getdesirednodesarray.Add(q.Text & "0")
                End If
            End If
        Next
        Return getdesirednodesarray
    End Function
    ''' <summary>
    ''' Keeps only nodes keyed "Unsuccessful" and appends "2" to each one's text.
    ''' </summary>
    Public Function getdesirednodesunsuccessfullarray() As ArrayList
        getdesirednodesunsuccessfullarray = New ArrayList
        Dim q As Node
        getdesirednodesunsuccessfullarray.Clear()
        For Each q In Form1.AdvTree1.Nodes
            If q.DataKeyString <> "" Then
                If q.DataKeyString = "Unsuccessful" Then
                    getdesirednodesunsuccessfullarray.Add(q.Text & "2")
                End If
            End If
        Next
        Return getdesirednodesunsuccessfullarray
    End Function
    Public Function savestep1(ByVal dialogtitle As String, ByVal filefilter As String) As NodeCollection
        If checklicensebeforesaving() = False Then
            Return Nothing
        End If
        If checkcount() = False Then
            Return Nothing

        End If
        Form1.SaveFileDialog1.Title = dialogtitle
        ' Clearing FileName keeps the dialog from offering the previous save path.
        Form1.SaveFileDialog1.FileName = ""
        Form1.SaveFileDialog1.Filter = filefilter
        If Form1.SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Return Nothing
        Else
            ' Confirmation comes back through Form1.Saveoptionvalue, and any value other than 1
            ' aborts. The four checkboxes map in order to valid, invalid, unsuccessful and
            ' unchecked.
            SaveOption.ShowDialog(Form1)
            If Form1.Saveoptionvalue <> 1 Then
                Return Nothing
            End If
            Return getdesirednodes(SaveOption.CheckBox1.Checked, SaveOption.CheckBox2.Checked, SaveOption.CheckBox3.Checked, SaveOption.CheckBox4.Checked)
        End If

    End Function
    Public Sub Savetext()
        Dim filtnodes As NodeCollection

        filtnodes = savestep1("Valid Email Verifier: Save Filtered List to a .txt file...", "Text files (*.txt) | *.txt")
        If filtnodes Is Nothing Then
            Exit Sub
        End If
        Dim sb As New StringBuilder

        Dim q As Node
        For Each q In filtnodes
            ' Only the first-column address text is written, one per line.
            sb.AppendLine(q.Text)
        Next
        ' The path comes from the dialog state left by savestep1, so this must run after it. Using
        ' closes the file even if the write throws.
        Using sw As StreamWriter = New StreamWriter(Form1.SaveFileDialog1.FileName)
            sw.Write(sb.ToString)
        End Using
        MsgBox("Successfully saved as " & Form1.SaveFileDialog1.FileName)

    End Sub
    Public Sub Savecsv()
        Dim filtnodes As NodeCollection

        filtnodes = savestep1("Valid Email Verifier: Save Filtered List to a .csv file...", "CSV files (*.csv) | *.csv")
        If filtnodes Is Nothing Then
            Exit Sub
        End If
        Dim Csv As Chilkat.Csv

        Csv = New Chilkat.Csv()
        Csv.HasColumnNames = True
        Csv.SetColumnName(0, "Email Address")
        Csv.SetColumnName(1, "Domain")
        Csv.SetColumnName(2, "Probable Name")
        Csv.SetColumnName(3, "Result")
        Csv.SetColumnName(4, "MX Result")
        Csv.SetColumnName(5, "Verified Upon")
        Dim i As Integer
        i = 0
        ' i numbers the data rows from 0 in filter order. Columns hold the node text and then
        ' Cells(1) through Cells(5), matching the six header names above.
        For Each q As Node In filtnodes
            Csv.SetCell(i, 0, q.Text)
            Csv.SetCell(i, 1, q.Cells(1).Text)
            Csv.SetCell(i, 2, q.Cells(2).Text)
            Csv.SetCell(i, 3, q.Cells(3).Text)
            Csv.SetCell(i, 4, q.Cells(4).Text)
            Csv.SetCell(i, 5, q.Cells(5).Text)
            i = i + 1

        Next

        Csv.SaveFile(Form1.SaveFileDialog1.FileName)
        MsgBox("Successfully saved as " & Form1.SaveFileDialog1.FileName)

    End Sub
    Public Sub Saveexcel()
        Dim filtnodes As NodeCollection

        ' Uses the same six-column layout and Csv writer as Savecsv, saved under the chosen .xls
        ' path.
        filtnodes = savestep1("Valid Email Verifier: Save Filtered List to a .xls file...", "Excel files (*.xls) | *.xls")
        If filtnodes Is Nothing Then
            Exit Sub
        End If
        Dim Csv As Chilkat.Csv

        Csv = New Chilkat.Csv()
        Csv.HasColumnNames = True
        Csv.SetColumnName(0, "Email Address")
        Csv.SetColumnName(1, "Domain")
        Csv.SetColumnName(2, "Probable Name")
        Csv.SetColumnName(3, "Result")
        Csv.SetColumnName(4, "MX Result")
        Csv.SetColumnName(5, "Verified Upon")
        Dim i As Integer
        i = 0
        For Each q As Node In filtnodes
            Csv.SetCell(i, 0, q.Text)
            Csv.SetCell(i, 1, q.Cells(1).Text)
            Csv.SetCell(i, 2, q.Cells(2).Text)
            Csv.SetCell(i, 3, q.Cells(3).Text)
            Csv.SetCell(i, 4, q.Cells(4).Text)
            Csv.SetCell(i, 5, q.Cells(5).Text)
            i = i + 1

        Next

        Csv.SaveFile(Form1.SaveFileDialog1.FileName)
        MsgBox("Successfully saved as " & Form1.SaveFileDialog1.FileName)

    End Sub
End Module

''' <summary>
''' Lets the user either load an address list into the main form or save the list currently held
''' there, depending on which radio button is selected. Button1_Click reads the chosen format from a
''' combo box. It asks for a path, then hands the work to Form1 (import, recent-file entry, totals)
''' or to the SaveOption dialog (export). Form1.AdvTree1 is the state shared by both paths: imports
''' fill it, and exports run only when it has nodes. GroupBox2 starts hidden on load and is revealed
''' after a successful import or after a save that reports Saveoptionvalue = 1. Closing the wizard
''' makes Form1 visible again.
''' </summary>
Public Class Wizard

    Public Declare Function LockWindowUpdate Lib "user32" (ByVal hwndLock As Long) As Long

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    ''' <summary>
    ''' Runs the selected action. The format is matched on the exact combo box text, so any text not
    ''' listed in a Case, including an empty selection, does nothing.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        If RadioButton1.Checked = True Then
            Select Case ComboBox1.Text
                Case "Text File (*.txt)"
                    ' The file name is cleared before each dialog, so a cancelled dialog leaves it
                    ' empty and the check below exits before anything is imported.
                    OpenFileDialog1.FileName = ""
                    OpenFileDialog1.Filter = "Text File (*.txt)|*.txt"
                    OpenFileDialog1.ShowDialog()
                    ' Example: the user presses Cancel, FileName stays "", IsNullOrEmpty is True,
                    ' and the handler returns without touching Form1.
                    If OpenFileDialog1.FileName IsNot Nothing AndAlso String.IsNullOrEmpty(OpenFileDialog1.FileName) Then Exit Sub
                    ' The order matters: the file is loaded first, then recorded through Addtomrf,
                    ' then Calculatetotal recounts the list now in Form1.
                    Form1.Openfromtextfile(OpenFileDialog1.FileName)
                    Form1.Addtomrf(OpenFileDialog1.FileName)
                    Form1.Calculatetotal()
                    ' Showing GroupBox2 signals that the import step finished, since wizard_Load
                    ' hides it.
                    GroupBox2.Visible = True
                Case "Extract from Text File (*.txt)"
                    OpenFileDialog1.FileName = ""
                    OpenFileDialog1.Filter = "Text File (*.txt)|*.txt"
                    OpenFileDialog1.ShowDialog()
                    If OpenFileDialog1.FileName IsNot Nothing AndAlso String.IsNullOrEmpty(OpenFileDialog1.FileName) Then Exit Sub
                    ' The tree is hidden while the extraction fills it and shown again afterwards,
                    ' so it is not visible while entries are being added.
                    Form1.AdvTree1.Hide()
                    Form1.Extractfromtextfile(OpenFileDialog1.FileName)
                    Form1.AdvTree1.Show()
                    Form1.Addtomrf(OpenFileDialog1.FileName)
                    Form1.Calculatetotal()
                    GroupBox2.Visible = True
                Case "CSV File (*.csv)"
                    OpenFileDialog1.FileName = ""
                    OpenFileDialog1.Filter = "CSV File (*.csv)|*.csv"
                    OpenFileDialog1.ShowDialog()
                    If OpenFileDialog1.FileName IsNot Nothing AndAlso String.IsNullOrEmpty(OpenFileDialog1.FileName) Then Exit Sub
                    ' The same hide, import and show sequence as the extraction case, with the CSV
                    ' importer filling the tree.
                    Form1.AdvTree1.Hide()
                    Form1.Importcsvfile(OpenFileDialog1.FileName)
                    Form1.AdvTree1.Show()
                    Form1.Addtomrf(OpenFileDialog1.FileName)
                    Form1.Calculatetotal()
                    GroupBox2.Visible = True

                Case "Excel File (*.xls)"
                    OpenFileDialog1.FileName = ""
                    OpenFileDialog1.Filter = "Excel File (*.xls)|*.xls"
                    OpenFileDialog1.ShowDialog()
                    If OpenFileDialog1.FileName IsNot Nothing AndAlso String.IsNullOrEmpty(OpenFileDialog1.FileName) Then Exit Sub
                    ' The same sequence again, with the Excel importer filling the tree.
                    Form1.AdvTree1.Hide()
                    Form1.Importexcelfromfile(OpenFileDialog1.FileName)
                    Form1.AdvTree1.Show()
                    Form1.Addtomrf(OpenFileDialog1.FileName)
                    Form1.Calculatetotal()
                    GroupBox2.Visible = True

            End Select
        ElseIf RadioButton2.Checked = True Then
            ' Saving is gated on the license check. When it fails, the user only gets an upgrade
            ' prompt and no file is written.
            If CheckLicense.Checklicense() = False Then
                ' If the user answers Yes, the purchase page opens through the shell's default
                ' handler. If the user answers No, the handler falls through and ends without
                ' saving.
                If MsgBox("Save features is disabled in Valid Email Verifier Free Edition. Get the Valid Email Verifier Full Version to save the list in multiple formats (*.txt, *.csv, *.xls, *.rtf, *.html) now. Do you want to upgrade to Valid Email Verifier Full Version?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    System.Diagnostics.Process.Start("http://www.vendor.example/BuyNow.aspx")
                    Exit Sub
                End If
            Else
                ' Each save format follows the same steps: require a non-empty tree, ask for a
                ' path, resolve an existing file, then let SaveOption do the export.
                Select Case ComboBox2.Text

                    Case "Text File (*.txt)"
                        ' With zero nodes in Form1.AdvTree1 the case does nothing, so there is no
                        ' dialog and no message.
                        If Form1.AdvTree1.Nodes.Count > 0 Then
                            SaveFileDialog1.Title = "Valid Email Verifier: Save Filtered List to a .txt file..."
                            SaveFileDialog1.FileName = ""
                            SaveFileDialog1.Filter = "Text files (*.txt) | *.txt"
                            SaveFileDialog1.ShowDialog()
                            If SaveFileDialog1.FileName IsNot Nothing AndAlso String.IsNullOrEmpty(SaveFileDialog1.FileName) Then Exit Sub
                            ' An existing file is deleted as soon as the user agrees to overwrite,
                            ' before SaveOption is shown. Answering No returns and leaves the file
                            ' in place.
                            If IO.File.Exists(SaveFileDialog1.FileName) Then
                                If MsgBox("File already exists. Do you want to overwrite?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                    IO.File.Delete(SaveFileDialog1.FileName)
                                Else : Exit Sub
                                End If
                            End If
                            ' SaveOption is shown modally with this wizard as owner, so execution
                            ' waits here until it closes.
                            SaveOption.ShowDialog(Me)
                            ' After SaveOption closes, the wizard reads Form1.Saveoptionvalue, and
                            ' only the value 1 reveals GroupBox2.
                            If Form1.Saveoptionvalue = 1 Then GroupBox2.Visible = True
                        End If

                    Case "CSV File (*.csv)"
                        ' This case repeats the text-file steps, with the dialog filter limited to
                        ' .csv.
                        If Form1.AdvTree1.Nodes.Count > 0 Then
                            SaveFileDialog1.Title = "Valid Email Verifier: Save Filtered list as .csv file..."
                            SaveFileDialog1.FileName = ""
                            SaveFileDialog1.Filter = "CSV files (*.csv) | *.csv"
                            SaveFileDialog1.ShowDialog()
                            If SaveFileDialog1.FileName IsNot Nothing AndAlso String.IsNullOrEmpty(SaveFileDialog1.FileName) Then Exit Sub
                            If IO.File.Exists(SaveFileDialog1.FileName) Then
                                If MsgBox("File already exists. Do you want to overwrite?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                    IO.File.Delete(SaveFileDialog1.FileName)
                                Else : Exit Sub
                                End If
                            End If
                            SaveOption.ShowDialog(Me)
                            If Form1.Saveoptionvalue = 1 Then GroupBox2.Visible = True
                        End If


                    Case "Excel File (*.xls)"
                        ' This case repeats the same steps, with the dialog filter limited to
                        ' .xls.
                        If Form1.AdvTree1.Nodes.Count > 0 Then
                            SaveFileDialog1.Title = "Valid Email Verifier: Save Filtered List to a .txt file..."
                            SaveFileDialog1.FileName = ""
                            SaveFileDialog1.Filter = "Excel files (*.xls) | *.xls"
                            SaveFileDialog1.ShowDialog()
                            If SaveFileDialog1.FileName IsNot Nothing AndAlso String.IsNullOrEmpty(SaveFileDialog1.FileName) Then Exit Sub
                            If IO.File.Exists(SaveFileDialog1.FileName) Then
                                If MsgBox("File already exists. Do you want to overwrite?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                    IO.File.Delete(SaveFileDialog1.FileName)
                                Else : Exit Sub
                                End If
                            End If
                            SaveOption.ShowDialog(Me)
                            If Form1.Saveoptionvalue = 1 Then GroupBox2.Visible = True
                        End If


                    Case "Rich Text Format (*.rtf)"
                        ' This case repeats the same steps, with the dialog filter limited to
                        ' .rtf.
                        If Form1.AdvTree1.Nodes.Count > 0 Then
                            SaveFileDialog1.Title = "Valid Email Verifier: Save Filtered List to a .txt file..."
                            SaveFileDialog1.FileName = ""
                            SaveFileDialog1.Filter = "Rich Text files (*.rtf) | *.rtf"
                            SaveFileDialog1.ShowDialog()
                            If SaveFileDialog1.FileName IsNot Nothing AndAlso String.IsNullOrEmpty(SaveFileDialog1.FileName) Then Exit Sub
                            If IO.File.Exists(SaveFileDialog1.FileName) Then
                                If MsgBox("File already exists. Do you want to overwrite?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                    IO.File.Delete(SaveFileDialog1.FileName)
                                Else : Exit Sub
                                End If
                            End If
                            SaveOption.ShowDialog(Me)
                            If Form1.Saveoptionvalue = 1 Then GroupBox2.Visible = True
                        End If


                    Case "HTML File (*.html)"
                        ' This case repeats the same steps, with the dialog filter limited to
                        ' .html.
                        If Form1.AdvTree1.Nodes.Count > 0 Then
                            SaveFileDialog1.Title = "Valid Email Verifier: Save Filtered List to a .txt file..."
                            SaveFileDialog1.FileName = ""
                            SaveFileDialog1.Filter = "HTML files (*.html) | *.html"
                            SaveFileDialog1.ShowDialog()
                            If SaveFileDialog1.FileName IsNot Nothing AndAlso String.IsNullOrEmpty(SaveFileDialog1.FileName) Then Exit Sub
                            If IO.File.Exists(SaveFileDialog1.FileName) Then
                                If MsgBox("File already exists. Do you want to overwrite?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                    IO.File.Delete(SaveFileDialog1.FileName)
                                Else : Exit Sub
                                End If
                            End If
                            SaveOption.ShowDialog(Me)
                            If Form1.Saveoptionvalue = 1 Then GroupBox2.Visible = True
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every way of closing the wizard passes through here, including Button2, Button3 and the
    ''' window's close box, so Form1 is always made visible again.
    ''' </summary>
    Private Sub wizard_FormClosing(ByVal sender As Object, ByVal e As Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Form1.Visible = True
    End Sub

    Private Sub wizard_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' GroupBox2 starts hidden so that it appears only once an import or save has completed.
        GroupBox2.Visible = False
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        ' Closing triggers wizard_FormClosing, which restores Form1.
        Close()
    End Sub
End Class

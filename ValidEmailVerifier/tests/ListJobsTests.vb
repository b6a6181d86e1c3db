Imports DevComponents.AdvTree
Imports ValidEmailVerifier
Imports Xunit

''' <summary>
''' The tests drive Form1 through its ribbon buttons, answer each dialog the form opens, and check
''' the list, the labels, the messages shown and the files written.
''' </summary>
Public Class ListJobsTests

    <Theory>
    <InlineData("Text File (*.txt)", "a@x.com" & vbCrLf & "b@y.org" & vbCrLf & "a@x.com" & vbCrLf, ".txt")>
    <InlineData("Extract from Text File (*.txt)", "Ann <a@x.com>, Bob b@y.org; again a@x.com", ".txt")>
    <InlineData("CSV File (*.csv)", "name,mail" & vbLf & "Ann,a@x.com" & vbLf & "Bob,b@y.org" & vbLf & "Ann,a@x.com", ".csv")>
    Public Sub WizardImportsAFileIntoTheList(ByVal choice As String, ByVal content As String, ByVal extension As String)
        Dim form = Ui.Reset()
        Dim path = Ui.TempFile(content, extension)
        Dim started = False, completed = False
        ' A dialog that is not the wizard is answered with the temp file path. On its first visit
        ' the wizard picks the import option and file kind, then clicks its button through
        ' BeginInvoke so the click runs after this handler returns. A later visit, once GroupBox2
        ' is visible, reads its caption and closes the wizard.
        Ui.OnDialog = Sub(f)
                          Dim wizard = TryCast(f, Wizard)
                          If wizard Is Nothing Then
                              Ui.FillFileDialog(f, path)
                          ElseIf Not started Then
                              started = True
                              wizard.RadioButton1.Checked = True
                              wizard.ComboBox1.Text = choice
                              wizard.BeginInvoke(New Action(AddressOf wizard.Button1.PerformClick))
                          ElseIf wizard.GroupBox2.Visible Then
                              completed = wizard.GroupBox2.Text = "Task Completed"
                              wizard.Close()
                          End If
                      End Sub
        Ui.Run(Sub() form.ButtonItem1.PerformClick())
        Assert.True(completed)
        Assert.Equal("a@x.com b@y.org", Ui.Addresses(form))
        Ui.Run(Sub()
                   ' The first row carries the address, the domain after "@" and the name before
                   ' it.
                   Assert.Equal({"a@x.com", "x.com", "a"}, form.AdvTree1.Nodes(0).Cells.Select(Function(c) c.Text))
                   ' The opened path is the last item of the start-button menu, which Addtomrf
                   ' puts there.
                   Assert.Equal(path, form.Office2007StartButton1.DropDownItems(form.Office2007StartButton1.DropDownItems.Count - 1).Text)
                   ' The total counts the two distinct addresses, not the four lines of the file.
                   Assert.Equal("Total: 2", form.labelcurrent.Text)
               End Sub)
        Assert.Contains("Successfully extracted all emails.", Ui.Messages)
    End Sub

    <Fact>
    Public Sub FileOrClipboardWithoutAddressSaysNoneFound()
        Dim form = Ui.Reset()
        Ui.Run(Sub() form.Extractfromtextfile(Ui.TempFile("no address in here")))
        Ui.Run(Sub()
                   ' Clearing the clipboard makes sure the paste finds no text from an earlier
                   ' test.
                   Clipboard.Clear()
                   form.ButtonItem2.PerformClick()
               End Sub)
        Assert.Equal({"No email ID found.", "No email ID found."}, Ui.Messages)
        Assert.Equal("", Ui.Addresses(form))
    End Sub

    <Fact>
    Public Sub PasteAddsTheAddressesOfTheClipboard()
        Dim form = Ui.Reset()
        Ui.Run(Sub()
                   ' Addresses are found inside surrounding words and across lines.
                   Clipboard.SetText("write to a@x.com" & vbCrLf & "or b@y.org")
                   form.ButtonItem2.PerformClick()
               End Sub)
        Assert.Equal("a@x.com b@y.org", Ui.Addresses(form))
        Assert.Equal("Total: 2", Ui.Run(Function() form.labelcurrent.Text))
    End Sub

    <Fact>
    Public Sub DeleteValidAndDeleteInvalidRemoveThoseRows()
        Dim form = Ui.Reset()
        Ui.AddRow(form, "v1@x.com", "Valid", "Valid")
        Ui.AddRow(form, "i1@x.com", "Invalid", "Invalid")
        Ui.AddRow(form, "v2@x.com", "Valid", "Unsuccessful")
        Ui.AddRow(form, "n@x.com")
        Ui.AddRow(form, "i2@x.com", "Invalid", "Invalid")
        Ui.Run(Sub() form.ButtonItem5.PerformClick())
        Assert.Equal("i1@x.com n@x.com i2@x.com", Ui.Addresses(form))
        Ui.Run(Sub() form.ButtonItem6.PerformClick())
        Assert.Equal("n@x.com", Ui.Addresses(form))
        Assert.Equal({"2 Valid ID(s) deleted.", "2 Invalid ID(s) deleted."}, Ui.Messages)
    End Sub

    <Fact>
    Public Sub SavingInTheFreeEditionAsksToUpgradeAndSavesNothing()
        Dim form = Ui.Reset()
        Ui.AddRow(form, "v@x.com", "Valid", "Valid")
        Dim dialogs As New List(Of String)
        Ui.OnDialog = Sub(f)
                          Dim wizard = TryCast(f, Wizard)
                          If wizard IsNot Nothing AndAlso Not dialogs.Contains("wizard") Then
                              dialogs.Add("wizard")
                              wizard.RadioButton2.Checked = True
                              wizard.BeginInvoke(New Action(AddressOf wizard.Button1.PerformClick))
                          ElseIf wizard IsNot Nothing AndAlso Ui.Messages.Count = 4 Then
                              wizard.Close()
                          ElseIf wizard Is Nothing Then
                              dialogs.Add(f.Text)
                              f.Close()
                          End If
                      End Sub
        Ui.Run(Sub()
                   form.ButtonItem7.PerformClick()
                   form.ButtonItem8.PerformClick()
                   form.ButtonItem9.PerformClick()
                   form.ButtonItem1.PerformClick()
               End Sub)
        Assert.Equal(4, Ui.Messages.Count)
        Assert.All(Ui.Messages, Sub(m) Assert.StartsWith("Save features is disabled in Valid Email Verifier Free Edition.", m))
        Assert.Equal({"wizard"}, dialogs)
    End Sub

    <Fact>
    Public Sub GetdesirednodesTakesTheTickedResults()
        Dim form = Ui.Reset()
        Ui.AddRow(form, "v@x.com", "Valid", "Valid")
        Ui.AddRow(form, "i@x.com", "Invalid", "Invalid")
        Ui.AddRow(form, "u@x.com", "Valid", "Unsuccessful")
        Ui.AddRow(form, "n@x.com")
        Dim pick = Function(valid As Boolean, invalid As Boolean, unsuccessful As Boolean, unchecked As Boolean)
                       Return Ui.Run(Function() String.Join(" ", SaveOperation.getdesirednodes(valid, invalid, unsuccessful, unchecked).Select(Function(n) n.Text)))
                   End Function
        Assert.Equal("v@x.com", pick(True, False, False, False))
        Assert.Equal("i@x.com", pick(False, True, False, False))
        Assert.Equal("u@x.com", pick(False, False, True, False))
        Assert.Equal("n@x.com", pick(False, False, False, True))
        Assert.Equal("v@x.com i@x.com u@x.com n@x.com", pick(True, True, True, True))
        Assert.Equal(4, Ui.Run(Function() form.AdvTree1.Nodes.Count))
    End Sub

    <Fact>
    Public Sub SavedProjectsListLoadAndDelete()
        Dim form = Ui.Reset()
        Ui.AddRow(form, "a@x.com")
        Ui.AddRow(form, "b@y.org")
        Dim folder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\VEVData\Saved Project\"
        ' checksave writes a timestamped project with two addresses and its empty value file, and
        ' the newest file by write time is taken to be that project.
        Ui.Run(Sub() SaveProject.checksave(True))
        Dim project = IO.Path.GetFileNameWithoutExtension(IO.Directory.GetFiles(folder.Replace("\", "/")).OrderBy(Function(f) IO.File.GetLastWriteTime(f)).Last())
        Assert.True(IO.File.Exists(folder & "Value\" & project & "value.txt"))
        Dim second = "second " & Guid.NewGuid().ToString("N")
        ' A second project and its value file are written directly, so the dialog lists two
        ' projects for the test to load and delete.
        IO.File.WriteAllText(folder & second & ".txt", "c@z.net" & vbCrLf)
        IO.File.WriteAllText(folder & "Value\" & second & "value.txt", "")
        Dim before = IO.Directory.GetFiles(folder.Replace("\", "/")).Length
        Dim listed As String() = Nothing, keptwithoutselection As String = Nothing
        Ui.OnDialog = Sub(f)
                          Dim saved = TryCast(f, SavedList)
                          ' The listed check lets the script run only on the dialog's first visit.
                          If saved Is Nothing OrElse listed IsNot Nothing Then Return
                          Dim rows = saved.SavedListView1.Items.Cast(Of ListViewItem).Where(Function(i) i.Text = project OrElse i.Text = second).ToList()
                          listed = rows.First(Function(i) i.Text = project).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray()
                          saved.BeginInvoke(New Action(Sub()
                                                           ' Load with no row selected keeps the list.
                                                           saved.ButtonX1.PerformClick()
                                                           keptwithoutselection = String.Join(" ", form.AdvTree1.Nodes.Cast(Of Node).Select(Function(n) n.Text))
                                                           rows.ForEach(Sub(r) r.Selected = True)
                                                           saved.ButtonX1.PerformClick()
                                                           saved.ButtonX2.PerformClick()
                                                           saved.Close()
                                                       End Sub))
                      End Sub
        Ui.Run(Sub() form.ButtonItem3.PerformClick())
        Assert.Equal(4, listed.Length)
        ' The second cell holds the project's date, expected within the last five minutes.
        Assert.True(DateTime.Parse(listed(1)) > DateTime.Now.AddMinutes(-5))
        ' The fourth cell is the project's address count, two here.
        Assert.Equal("2", listed(3))
        Assert.Equal("a@x.com b@y.org", keptwithoutselection)
        Assert.Equal({"a@x.com", "b@y.org", "c@z.net"}, Ui.Addresses(form).Split(" "c).OrderBy(Function(a) a))
        ' Each loaded project gives one success message.
        Assert.Equal({"Successfully extracted all emails.", "Successfully extracted all emails."}, Ui.Messages)
        For Each name In {project, second}
            Assert.False(IO.File.Exists(folder & name & ".txt"))
            Assert.False(IO.File.Exists(folder & "Value\" & name & "value.txt"))
        Next
        ' Exactly the two project files left the folder, so the delete removed nothing else.
        Assert.Equal(before - 2, IO.Directory.GetFiles(folder.Replace("\", "/")).Length)
    End Sub

    <Fact>
    Public Sub RecentFileReopensFromTheStartButton()
        Dim form = Ui.Reset()
        Dim path = Ui.TempFile("r@x.com" & vbCrLf)
        Ui.Run(Sub()
                   form.Addtomrf(path)
                   form.Addtomrf(path)
                   Dim items = form.Office2007StartButton1.DropDownItems.Cast(Of ToolStripItem).Where(Function(i) i.Text = path).ToList()
                   Assert.Single(items)
                   items(0).PerformClick()
               End Sub)
        Assert.Equal("r@x.com", Ui.Addresses(form))
        Assert.Equal("Total: 1", Ui.Run(Function() form.labelcurrent.Text))
    End Sub

    <Fact>
    Public Sub ThemeAppliesEachScheme()
        Dim form = Ui.Reset()
        Dim colours As New List(Of Color)
        Ui.OnDialog = Sub(f)
                          Dim theme = TryCast(f, ThemeForm)
                          For Each scheme As String In {"Blue", "Silver", "Black", "Vista Glass"}
                              theme.ComboBox1.Text = scheme
                              theme.ButtonX1.PerformClick()
                              colours.Add(form.BackColor)
                          Next
                          theme.ButtonX2.PerformClick()
                      End Sub
        Ui.Run(Sub() form.ButtonItem10.PerformClick())
        Assert.Equal(4, colours.Distinct().Count())
        Assert.Equal(Color.DimGray, colours(2))
    End Sub

    <Fact>
    Public Sub AboutShowsTheAssemblyInformation()
        Dim form = Ui.Reset()
        Dim shown As String = Nothing
        Ui.OnDialog = Sub(f)
                          Dim about = TryCast(f, AboutBox1)
                          shown = String.Join("|", about.Text, about.LabelProductName.Text, about.LabelVersion.Text, about.LabelCopyright.Text, about.LabelCompanyName.Text, about.TextBoxDescription.Text)
                          about.OKButton.PerformClick()
                      End Sub
        Ui.Run(Sub() form.ButtonItem11.PerformClick())
        Assert.Equal("About Valid Email Verifier|Valid Email Verifier|Version 1.0.0.0|Copyright © 2026|Valid Email Verifier developers|Checks lists of e-mail addresses and sorts them into valid, invalid and looks-valid addresses.", shown)
    End Sub

    <Fact>
    Public Sub DiagnosticOpensWithItsText()
        ' The screen is shown, its label read and the screen closed, all inside one call.
        Dim text = Ui.Run(Function()
                              Dim screen As New Diagnostic
                              screen.Show()
                              Dim shown = screen.LabelX1.Text
                              screen.Close()
                              Return shown
                          End Function)
        Assert.StartsWith("Please wait while the verifier retrieves", text)
    End Sub

    <Fact>
    Public Sub AlertsShowAtTheCornerAndCloseThemselvesOnlyWhileTooltipsAreOn()
        Dim form = Ui.Reset()
        Dim alerts = Function() Ui.Run(Function() Application.OpenForms.OfType(Of AlertForm).ToList())
        Dim settings = Global.ValidEmailVerifier.My.MySettings.Default
        Try
            settings.showtooltip = False
            Ui.Run(Sub() ShowAlert.ShowLoadAlert("hidden"))
            Assert.DoesNotContain(alerts(), Function(a) a.Controls("labelx2").Text = "hidden")
            settings.showtooltip = True
            Ui.Run(Sub() ShowAlert.ShowLoadAlert("shown"))
            Dim alert = alerts().Single(Function(a) a.Controls("labelx2").Text = "shown")
            Ui.Run(Sub()
                       Dim area = Screen.GetWorkingArea(form)
                       Assert.Equal(New Point(area.Right - alert.Width, area.Bottom - alert.Height), alert.Location)
                       Assert.Equal(10, alert.AutoCloseTimeOut)
                   End Sub)
            ' The test only passes once the alert is disposed or hidden.
            Ui.WaitFor(Function() alert.IsDisposed OrElse Not alert.Visible)
        Finally
            settings.showtooltip = True
        End Try
    End Sub
End Class

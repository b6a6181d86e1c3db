Imports DevComponents.AdvTree
Imports ValidEmailVerifier
Imports Xunit

' Needs the verification service stand-in on 127.0.0.1:8090 with tests/mailboxes.txt (.ci/run starts it).
Public Class VerificationTests
    ''' <summary>
    ''' This is the program's own default settings object, shared by every test. Each test that
    ''' changes it resets the values in a Finally block, so that later tests start from the
    ''' defaults.
    ''' </summary>
    Private ReadOnly settings As Global.ValidEmailVerifier.My.MySettings = Global.ValidEmailVerifier.My.MySettings.Default

    ''' <summary>
    ''' Joins the cells from index 3 onwards (status, detail and stage, which AddRow places after
    ''' address, domain and name) and then the DataKeyString. A verified row gives
    ''' "Valid|Result-valid.|Verify Email|Valid". A row with no extra cells and an empty key gives
    ''' "|".
    ''' </summary>
    Private Shared Function Row(ByVal form As Form1, ByVal index As Integer) As String
        Return Ui.Run(Function()
                          Dim n = form.AdvTree1.Nodes(index)
                          Return String.Join("|", n.Cells.Skip(3).Select(Function(c) c.Text)) & "|" & n.DataKeyString
                      End Function)
    End Function

    ''' <summary>
    ''' A run counts as finished only when three things hold: the status label is back to Idle, tab
    ''' 1 is visible again, and no modal dialog is still open. The dialog check lets the end-of-run
    ''' message boxes be answered and recorded first.
    ''' </summary>
    Private Shared Sub WaitUntilIdle(ByVal form As Form1)
        Ui.WaitFor(Function() form.ButtonItem14.Text = "Status: Idle" AndAlso form.RibbonTabItem1.Visible AndAlso Ui.NoDialogOpen())
    End Sub

    <Fact>
    Public Sub VerifyChecksTheListThroughRulesThenService()
        Dim form = Ui.Reset()
        settings.ruleenabled = True
        settings.rulessettings = New ArrayList From {"Ends With,RULED.test,Invalid"}
        Try
            For Each address In {"ann@valid.test", "nobody@valid.test", "who@unknown.test", "z@ruled.test"}
                Ui.AddRow(form, address)
            Next
            ' Counts the saved project files. The folder is created beforehand so that GetFiles
            ' does not throw on a machine where no project has been saved yet.
            Dim projects = Function() IO.Directory.GetFiles((Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\VEVData\Saved Project").Replace("\", "/")).Length
            Ui.Run(Sub() IO.Directory.CreateDirectory((Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\VEVData\Saved Project").Replace("\", "/")))
            Dim before = projects()
            Ui.Run(Sub()
                       ' The click returns after the synchronous part of the start, which has
                       ' already swapped the tabs and set the status text; the verification itself
                       ' is still running.
                       form.ButtonItem4.PerformClick()
                       Assert.True(form.RibbonTabItem7.Visible)
                       Assert.False(form.RibbonTabItem2.Visible)
                       Assert.Equal("Performing 100% Verification", form.ButtonItem14.Text)
                   End Sub)
            WaitUntilIdle(form)
            Assert.Equal("Valid|Result-valid.|Verify Email|Valid", Row(form, 0))
            Assert.Equal("Invalid|Result-notvalid.|Verify Email|Invalid", Row(form, 1))
            ' Because of the unknown.test domain, this row gets status Valid but key Unsuccessful,
            ' which is what the "Looks Valid" counter counts.
            Assert.Equal("Valid|Result-unknown.|Verify Email|Unsuccessful", Row(form, 2))
            Assert.Equal("Invalid||Verify Email|Invalid", Row(form, 3))
            Ui.Run(Sub()
                       Assert.Equal({"Current: 4", "Valid Addresses: 1", "Bad Addresses: 2", "Looks Valid: 1"}, {form.labelcurrent.Text, form.Label1.Text, form.Label2.Text, form.Label3.Text})
                       ' The bars are percentages of the 4 rows: 1 valid gives 25, 2 bad give 50
                       ' and 1 looks valid gives 25.
                       Assert.Equal({25, 50, 25}, {form.ProgressBar1.Value, form.ProgressBar2.Value, form.ProgressBar3.Value})
                       Assert.False(form.RibbonTabItem7.Visible)
                       Assert.Contains(Application.OpenForms.OfType(Of AlertForm), Function(a) a.Controls("labelx2").Text.StartsWith("Looks Valid addresses"))
                   End Sub)
            ' In the free edition, one message is shown before the run and one after it, in this
            ' order.
            Assert.StartsWith("You are using free version", Ui.Messages(0))
            Assert.StartsWith("Valid Email Verifier Free Edition verified only the first 20", Ui.Messages(1))
            ' Each completed run saves exactly one project file.
            Assert.Equal(before + 1, projects())
            ' The newest status page, chosen by write time, is an HTML page with one paragraph per
            ' address in the form "address: status detail".
            Dim statuspage = IO.Directory.GetFiles((Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\VEVData\Status").Replace("\", "/")).OrderBy(Function(f) IO.File.GetLastWriteTime(f)).Last()
            Dim html = IO.File.ReadAllText(statuspage)
            Assert.StartsWith("<html><body>", html)
            Assert.Contains("<p>nobody@valid.test: Invalid Result-notvalid.</p>", html)
            Assert.EndsWith("</body></html>", html)
        Finally
            settings.ruleenabled = False
            settings.rulessettings = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub FreeEditionChecksTheFirstTwentyRowsEachIntoItsOwnRow()
        Dim form = Ui.Reset()
        ' There are 25 rows alternating v (valid) and n (not valid), so the free edition's cap of
        ' 20 leaves rows 20 to 24 unchecked.
        For i = 0 To 24
            Ui.AddRow(form, If(i Mod 2 = 0, "v", "n") & i & "@valid.test")
        Next
        Ui.Run(Sub() form.ButtonItem4.PerformClick())
        WaitUntilIdle(form)
        For i = 0 To 19
            Assert.Equal(If(i Mod 2 = 0, "Valid|Result-valid.|Verify Email|Valid", "Invalid|Result-notvalid.|Verify Email|Invalid"), Row(form, i))
        Next
        For i = 20 To 24
            ' The untouched rows gained no cells and kept an empty key, so Row gives just "|".
            Assert.Equal("|", Row(form, i))
        Next
    End Sub

    <Fact>
    Public Sub AnEmptyListStartsNothing()
        Dim form = Ui.Reset()
        Ui.Run(Sub()
                   ' With no rows, the click starts nothing: the tabs are not swapped and no
                   ' message box appears.
                   form.ButtonItem4.PerformClick()
                   Assert.True(form.RibbonTabItem2.Visible)
                   Assert.False(form.RibbonTabItem7.Visible)
               End Sub)
        Assert.Empty(Ui.Messages)
    End Sub

    <Fact>
    Public Sub WithReverificationSetCheckedRowsAreSkipped()
        Dim form = Ui.Reset()
        ' With reverification set, rows that already have a key are skipped. Row 0 therefore keeps
        ' the "detail" text that AddRow gave it instead of a service result.
        settings.reverification = True
        Try
            Ui.AddRow(form, "v0@valid.test", "Valid", "Valid")
            For Each address In {"n1@valid.test", "v2@valid.test", "n3@valid.test", "v4@valid.test", "n5@valid.test"}
                Ui.AddRow(form, address)
            Next
            Ui.Run(Sub() form.ButtonItem4.PerformClick())
            WaitUntilIdle(form)
            Assert.Equal("Valid|detail|Verify Email|Valid", Row(form, 0))
            Assert.Equal("Invalid|Result-notvalid.|Verify Email|Invalid", Row(form, 5))
            Assert.Equal("Valid|Result-valid.|Verify Email|Valid", Row(form, 4))
        Finally
            settings.reverification = False
        End Try
    End Sub

    <Fact>
    Public Sub CancelStopsTheRunAndSaysSo()
        Dim form = Ui.Reset()
        For i = 0 To 19
            Ui.AddRow(form, "n" & i & "@valid.test")
        Next
        Ui.Run(Sub()
                   form.ButtonItem4.PerformClick()
                   ' Cancel is clicked in the same UI call, straight after the start. The
                   ' assertion below lets between 1 and 15 of the 20 rows have a result by then.
                   form.ButtonItem12.PerformClick()
               End Sub)
        WaitUntilIdle(form)
        Assert.Contains("Verification of Email address cancelled.", Ui.Messages)
        Assert.InRange(Ui.Run(Function() form.AdvTree1.Nodes.Cast(Of Node).Count(Function(n) n.DataKeyString <> "")), 1, 15)
    End Sub

    <Fact>
    Public Sub PaidRunBehindTheLicenceChecksEveryRow()
        Dim form = Ui.Reset()
        ' No licence is present, yet calling startverify100 directly checks all 25 rows, with no
        ' cap of 20.
        Assert.False(CheckLicense.Checklicense())
        For i = 0 To 24
            Ui.AddRow(form, If(i Mod 2 = 0, "v", "n") & i & "@valid.test")
        Next
        Ui.Run(Sub() Call New Verify100Paid().startverify100(settings.verifyserviceurl))
        WaitUntilIdle(form)
        For i = 0 To 24
            Assert.Equal(If(i Mod 2 = 0, "Valid", "Invalid"), Ui.Run(Function() form.AdvTree1.Nodes(i).DataKeyString))
        Next
    End Sub

    <Fact>
    Public Sub RulesMatchEachConditionOnlyWhileEnabled()
        ' Checkrules returns "Check" when rules are off or no rule matches. Otherwise it returns
        ' "checked," followed by the result as the rule wrote it (note the lowercase "valid").
        ' Matching ignores case, and the first matching rule in list order wins.
        Dim fal As New Mibera.Fal.Fal
        settings.rulessettings = New ArrayList From {"Contains,SPAM,Invalid", "Starts With,info@,Valid", "Ends With,.gov,valid"}
        Try
            settings.ruleenabled = False
            Assert.Equal("Check", fal.Checkrules("spam@x.com"))
            settings.ruleenabled = True
            Assert.Equal("checked,Invalid", fal.Checkrules("nospam@x.com,3"))
            Assert.Equal("checked,Valid", fal.Checkrules("Info@x.com"))
            Assert.Equal("checked,valid", fal.Checkrules("a@b.gov"))
            Assert.Equal("checked,Invalid", fal.Checkrules("info@spam.gov"))
            Assert.Equal("Check", fal.Checkrules("a@b.com"))
        Finally
            settings.ruleenabled = False
            settings.rulessettings = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub UpdateresultReadsTheCodeAndOverwritesEarlierResults()
        Dim form = Ui.Reset()
        Ui.AddRow(form, "a@x.com")
        Ui.AddRow(form, "b@x.com", "Valid", "Valid")
        Ui.AddRow(form, "c@x.com")
        ' Statusfilename points at an empty temp file, so any status written during the updates
        ' goes there.
        Dim update As New UpdateVerify100 With {.Statusfilename = Ui.TempFile("")}
        Ui.Run(Sub()
                   ' The result is "code|detail". Code 400 gives Valid/Valid, 420 gives Invalid
                   ' with an empty detail, and 500 gives status Valid with key Unsuccessful.
                   ' Everything after the first "|" becomes the detail, so "timeout|again" stays
                   ' whole.
                   update.updateresult(0, "400|mx.x.com")
                   update.updateresult(1, "420")
                   update.updateresult(2, "500|timeout|again")
               End Sub)
        Assert.Equal("Valid|mx.x.com|Verify Email|Valid", Row(form, 0))
        ' Row 1 had been Valid with detail "detail". Its cells are overwritten rather than added
        ' to, so Row still shows exactly three cells plus the key.
        Assert.Equal("Invalid||Verify Email|Invalid", Row(form, 1))
        Assert.Equal("Valid|timeout|again|Verify Email|Unsuccessful", Row(form, 2))
        ' A timer tick saves the running count; the stored total grows by the three rows once.
        Dim total = settings.totalverification
        ' The timer tick updates labelcurrent and saves the count. Closeall stops the timer, and
        ' the stored total grows by 3 exactly once.
        Ui.Run(Sub() update.Starttimer())
        Ui.WaitFor(Function() form.labelcurrent.Text = "Current: 3")
        Ui.Run(Sub()
                   update.Closeall()
                   Assert.Equal({"Current: 3", "Valid Addresses: 1", "Bad Addresses: 1", "Looks Valid: 1"}, {form.labelcurrent.Text, form.Label1.Text, form.Label2.Text, form.Label3.Text})
               End Sub)
        Assert.Equal(total + 3, settings.totalverification)
    End Sub

    <Fact>
    Public Sub OtherVersionCallsHandBackTheirResults()
        Dim results As New List(Of String)
        ' Records each callback as "index:result", so the order of calls is part of the expected
        ' list.
        Dim record As Form1.UpdateClassDelegate = Sub(ind, result) results.Add(ind & ":" & result)
        For Each address In {"ann@valid.test", "not an address"}
            Call New Verifysyntaxthread With {.Emailtocheck = address, .Ind = 7, .Updatedelegate = record}.Getsyntaxresult()
        Next
        settings.ruleenabled = True
        settings.rulessettings = New ArrayList From {"Starts With,rule,Valid"}
        Try
            For Each address In {"rule@x.com", "ann@valid.test", "who@unknown.test"}
                ' A rule match is reported as "400|Did not retrieve" without asking the service.
                ' The service answers are reported with code 400 for valid.test and 220 for
                ' unknown.test.
                Call New VerifyFree With {.Emailtocheck = address, .Ind = 2, .Updatedelegate = record}.Getverifyfree(settings.verifyserviceurl)
            Next
        Finally
            settings.ruleenabled = False
            settings.rulessettings = Nothing
        End Try
        Assert.Equal({"7:True", "7:False", "2:400|Did not retrieve", "2:400|Result-valid.", "2:220|Result-unknown."}, results)

        Dim events As New List(Of String)
        ' Each entry is "address,position", and the position comes back as Pos in the Returnresult
        ' event. A waittime of 1 gives the "Waiting 1 Sec" message.
        Using paid As New PaidVerifyClass With {.Emailtocheck = New ArrayList From {"ann@valid.test,4", "nobody@valid.test,9", "x@unknown.test,1"}, .Urltouse = settings.verifyserviceurl, .waittime = 1}
            AddHandler paid.Returnresult, Sub(r) events.Add(r.Pos & ":" & r.Finalresult.Substring(0, 3))
            AddHandler paid.returnwaittime, Sub(s) events.Add(s)
            paid.Verifyemailpaid("")
        End Using
        Dim wait = "Waiting 1 Sec before verifying another email.."
        ' Each address raises its result first and then the wait message, including after the last
        ' address.
        Assert.Equal({"4:400", wait, "9:420", wait, "1:220", wait}, events)
    End Sub

    <Theory>
    <InlineData("ann@valid.test", True)>
    <InlineData("first.last+tag@mail.example.co.uk", True)>
    <InlineData("a@b", False)>
    <InlineData("@b.com", False)>
    <InlineData("a@@b.com", False)>
    <InlineData("a b@c.com", False)>
    <InlineData("a..b@c.com", False)>
    <InlineData("a@-b.com", False)>
    <InlineData("", False)>
    Public Sub SyntaxCheckAcceptsOnlyWellFormedAddresses(ByVal address As String, ByVal valid As Boolean)
        ' The cases show what is accepted and rejected. A plus tag and a domain with several
        ' labels pass. These fail: a domain without a dot, an empty local part, a doubled @, a
        ' space, two dots in a row, a domain starting with a hyphen, and the empty string.
        Assert.Equal(valid, New Mibera.Bal.Bal().IsValidEmailAddress(address))
    End Sub
End Class

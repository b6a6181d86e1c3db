' Verifies the addresses in Form1.AdvTree1 in the free mode by splitting the tree's rows into five
' interleaved lists, one for each background worker. Each worker runs the rule check on an address
' and calls the free verifier only when no rule decided it. It reports each outcome as a progress
' event whose number is the address's position in that worker's list. The progress handlers map
' that position back to a tree row and pass the result to the shared UpdateVerify100 object under
' a lock. A sixth worker, started last, waits for all five to stop, and its completion handler
' restores the controls and shows the final status.
Imports Chilkat
Imports Mibera.Bal
Imports Mibera.Fal

''' <summary>
''' Runs the free 100% check over Form1.AdvTree1 on five background workers, plus a sixth worker
''' that waits for all five and then restores the UI.
''' </summary>
Public Class Verify100Free
    ''' <summary>
    ''' Workers one to five each own one interleaved list, and their DoWork bodies differ only in
    ''' the list and the verifier object they use.
    ''' </summary>
    Private WithEvents worker1 As New System.ComponentModel.BackgroundWorker
    Private WithEvents worker2 As New System.ComponentModel.BackgroundWorker
    Private WithEvents worker3 As New System.ComponentModel.BackgroundWorker
    Private WithEvents worker4 As New System.ComponentModel.BackgroundWorker
    Private WithEvents worker5 As New System.ComponentModel.BackgroundWorker
    Private WithEvents waitingworker As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Every DoWork loop reads this before each address, and the progress handlers write it from
    ''' Form1.cancelflag. startverify100 clears it at the start of each run.
    ''' </summary>
    Private cancelflag As Boolean = False
    ''' <summary>
    ''' These are kept as fields so the ProgressChanged handlers can look up the row for a reported
    ''' position. Each list must stay unchanged until its worker's last progress event has been
    ''' handled.
    ''' </summary>
    Dim arr1 As New Chilkat.StringArray
    Dim arr2 As New Chilkat.StringArray
    Dim arr3 As New Chilkat.StringArray
    Dim arr4 As New Chilkat.StringArray
    Dim arr5 As New Chilkat.StringArray
    ''' <summary>
    ''' This is the shared result sink. Its counters are reset in startverify100, and every progress
    ''' handler locks on it before calling updateresult.
    ''' </summary>
    Dim updateverify100 As New UpdateVerify100

    Public Sub startverify100()
        ' With an empty tree nothing starts, the controls stay enabled and no status is shown.
        If Form1.AdvTree1.Nodes.Count > 0 Then
            cancelflag = False
            DisableControl.disableall()
            Form1.ButtonItem14.Text = "Performing 100% Verification"
            ' The save check runs before the save file name is read into statusfilename.
            SaveProject.checksave(True)
            ' The counters restart at zero for every run, so a second run does not add to the
            ' totals of the first.
            updateverify100.totcount = 0
            updateverify100.totinvalid = 0
            updateverify100.totvalid = 0
            updateverify100.totunsuccessful = 0
            updateverify100.statusfilename = SaveProject.returnsavefilename1()
            Dim distri100 As New DistributionClass
            ' These limits are set before the first calculatearr call, so all five lists are
            ' computed with them in place.
            distri100.limitedlicense = True
            distri100.licensecount = 19
            distri100.opermode = "verifyemail"
            ' Worker k gets rows k, k + 5, k + 10 and so on; each entry "address,row" names the row
            ' that the ProgressChanged handlers write its result to, so skipped rows move nothing.
            arr1 = distri100.calculatearr(Form1.AdvTree1, 0, 5)
            arr2 = distri100.calculatearr(Form1.AdvTree1, 1, 5)
            arr3 = distri100.calculatearr(Form1.AdvTree1, 2, 5)
            arr4 = distri100.calculatearr(Form1.AdvTree1, 3, 5)
            arr5 = distri100.calculatearr(Form1.AdvTree1, 4, 5)
            ' MsgBox is modal, so the timer and the workers start only after the user dismisses
            ' this message.
            MsgBox("You are using free version" & vbNewLine & "Free version can perform 100% verification for the first 20 email ID in the list.")
            updateverify100.starttimer()
            ' A worker whose list is empty is never started, so its IsBusy stays False and the
            ' waiting worker passes it at once. Calling startverify100 again while any worker is
            ' still busy would make RunWorkerAsync throw InvalidOperationException.
            If arr1.Count > 0 Then worker1.RunWorkerAsync(arr1)
            If arr2.Count > 0 Then worker2.RunWorkerAsync(arr2)
            If arr3.Count > 0 Then worker3.RunWorkerAsync(arr3)
            If arr4.Count > 0 Then worker4.RunWorkerAsync(arr4)
            If arr5.Count > 0 Then worker5.RunWorkerAsync(arr5)
            ' This starts after the five workers. RunWorkerAsync marks a worker busy before it
            ' returns, so the waiting worker never sees a started worker as idle.
            waitingworker.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Only the five verifying workers report progress, because their progress events carry list
    ''' positions; the waiting worker only completes.
    ''' </summary>
    Sub New()
        worker1.WorkerReportsProgress = True
        worker1.WorkerSupportsCancellation = True
        worker2.WorkerReportsProgress = True
        worker2.WorkerSupportsCancellation = True
        worker3.WorkerReportsProgress = True
        worker3.WorkerSupportsCancellation = True
        worker4.WorkerReportsProgress = True
        worker4.WorkerSupportsCancellation = True
        worker5.WorkerReportsProgress = True
        worker5.WorkerSupportsCancellation = True
        waitingworker.WorkerSupportsCancellation = True
        waitingworker.WorkerReportsProgress = False
    End Sub

    Private Sub worker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles worker1.DoWork
        Dim bw As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        ' Inside the loop, stopping is driven by cancelflag, which is checked before each address.
        If (bw.CancellationPending) Then
            e.Cancel = True
            bw.CancelAsync()
        End If
        Dim emails As Chilkat.StringArray
        emails = e.Argument
        Dim falobj As New Fal
        Dim v1 As New FreeVerify
        ' Each address is reported exactly once. Its position i is passed as the progress value
        ' rather than as a percentage, and worker1_ProgressChanged uses it as an index into arr1.
        For i = 0 To emails.Count - 1
            ' Only the progress handler refreshes cancelflag, so a cancel on the form stops this
            ' loop at the first address checked after a progress event has been handled.
            If cancelflag = True Then Exit For
            Dim ematchflag As String = Nothing
            Dim email As String = emails.GetString(i)
            ' checkrules returns a comma-separated string, and a first part of "checked" means a
            ' rule has already decided the address. For "checked,Valid", LCase gives "valid" and
            ' the row gets "400|Did not retrieve"; any other second part, such as
            ' "checked,invalid", gives "420".
            ematchflag = falobj.checkrules(email)
            Dim ruleparts() As String = ematchflag.Split(",")
            If ruleparts(0) = "checked" Then
                If LCase(ruleparts(1)) = "valid" Then
                    bw.ReportProgress(i, "400|Did not retrieve")
                Else
                    bw.ReportProgress(i, "420")
                End If
                ' Jumping to the end of the iteration keeps a rule-decided address from also going
                ' to verifyemailfree and being reported twice.
                GoTo skipper
            End If
            ' One FreeVerify object is reused for every address in this worker's list, so emailid
            ' must be set before each verifyemailfree call.
            v1.emailid = email

            bw.ReportProgress(i, v1.verifyemailfree())
skipper:
            email = ""
        Next
    End Sub

    Private Sub worker2_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles worker2.DoWork
        Dim bw As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        If (bw.CancellationPending) Then
            e.Cancel = True
            bw.CancelAsync()
        End If
        Dim emails As Chilkat.StringArray
        emails = e.Argument
        Dim falobj As New Fal
        Dim v2 As New FreeVerify
        ' The steps are the same as in worker1_DoWork, and the positions reported here index into
        ' arr2.
        For i = 0 To emails.Count - 1
            If cancelflag = True Then Exit For
            Dim ematchflag As String = Nothing
            Dim email As String = emails.GetString(i)
            ematchflag = falobj.checkrules(email)
            Dim ruleparts() As String = ematchflag.Split(",")
            ' A rule-decided address is reported without calling the verifier, and the GoTo skips
            ' the second report.
            If ruleparts(0) = "checked" Then
                If LCase(ruleparts(1)) = "valid" Then
                    bw.ReportProgress(i, "400|Did not retrieve")
                Else
                    bw.ReportProgress(i, "420")
                End If
                GoTo skipper
            End If
            v2.emailid = email

            bw.ReportProgress(i, v2.verifyemailfree())
skipper:
            email = ""
        Next
    End Sub

    Private Sub worker3_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles worker3.DoWork
        Dim bw As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        If (bw.CancellationPending) Then
            e.Cancel = True
            bw.CancelAsync()
        End If
        Dim emails As Chilkat.StringArray
        emails = e.Argument
        Dim falobj As New Fal
        Dim v3 As New FreeVerify
        ' The steps are the same as in worker1_DoWork, and the positions reported here index into
        ' arr3.
        For i = 0 To emails.Count - 1
            If cancelflag = True Then Exit For
            Dim ematchflag As String = Nothing
            Dim email As String = emails.GetString(i)
            ematchflag = falobj.checkrules(email)
            Dim ruleparts() As String = ematchflag.Split(",")
            If ruleparts(0) = "checked" Then
                If LCase(ruleparts(1)) = "valid" Then
                    bw.ReportProgress(i, "400|Did not retrieve")
                Else
                    bw.ReportProgress(i, "420")
                End If
                GoTo skipper
            End If
            v3.emailid = email

            bw.ReportProgress(i, v3.verifyemailfree())
skipper:
            email = ""
        Next
    End Sub

    Private Sub worker4_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles worker4.DoWork
        Dim bw As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        If (bw.CancellationPending) Then
            e.Cancel = True
            bw.CancelAsync()
        End If
        Dim emails As Chilkat.StringArray
        emails = e.Argument
        Dim falobj As New Fal
        Dim v4 As New FreeVerify
        ' The steps are the same as in worker1_DoWork, and the positions reported here index into
        ' arr4.
        For i = 0 To emails.Count - 1
            If cancelflag = True Then Exit For
            Dim ematchflag As String = Nothing
            Dim email As String = emails.GetString(i)
            ematchflag = falobj.checkrules(email)
            Dim ruleparts() As String = ematchflag.Split(",")
            If ruleparts(0) = "checked" Then
                If LCase(ruleparts(1)) = "valid" Then
                    bw.ReportProgress(i, "400|Did not retrieve")
                Else
                    bw.ReportProgress(i, "420")
                End If
                GoTo skipper
            End If
            v4.emailid = email

            bw.ReportProgress(i, v4.verifyemailfree())
skipper:
            email = ""
        Next
    End Sub

    Private Sub worker5_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles worker5.DoWork
        Dim bw As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        If (bw.CancellationPending) Then
            e.Cancel = True
            bw.CancelAsync()
        End If
        Dim emails As Chilkat.StringArray
        emails = e.Argument
        Dim falobj As New Fal
        Dim v5 As New FreeVerify

        ' The steps are the same as in worker1_DoWork, and the positions reported here index into
        ' arr5.
        For i = 0 To emails.Count - 1
            If cancelflag = True Then Exit For
            Dim ematchflag As String = Nothing
            Dim email As String = emails.GetString(i)
            ematchflag = falobj.checkrules(email)
            Dim ruleparts() As String = ematchflag.Split(",")
            If ruleparts(0) = "checked" Then
                If LCase(ruleparts(1)) = "valid" Then
                    bw.ReportProgress(i, "400|Did not retrieve")
                Else
                    bw.ReportProgress(i, "420")
                End If
                GoTo skipper
            End If
            v5.emailid = email

            ' v5 is shared only within this worker, so its emailid is never overwritten by another
            ' worker.
            bw.ReportProgress(i, v5.verifyemailfree())
skipper:
            email = ""
        Next
    End Sub

    Private Sub worker1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles worker1.ProgressChanged
        ' All five handlers lock on the same object, so updateresult and its counters handle one
        ' result at a time.
        SyncLock updateverify100
            ' Maps a position back to its list row, the number after the comma of the entry.
            updateverify100.updateresult(CInt(arr1.GetString(e.ProgressPercentage).Split(",")(1)), e.UserState.ToString)
        End SyncLock
        ' Copying the form's flag here is the only way a cancel reaches the DoWork loops.
        cancelflag = Form1.cancelflag

    End Sub

    Private Sub worker2_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles worker2.ProgressChanged
        SyncLock updateverify100
            ' For example, if arr2's entry at position 3 is "x,16", CInt of the part after the
            ' comma gives 16, and the result is written to row 16.
            updateverify100.updateresult(CInt(arr2.GetString(e.ProgressPercentage).Split(",")(1)), e.UserState.ToString)
        End SyncLock
        cancelflag = Form1.cancelflag

    End Sub

    Private Sub worker3_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles worker3.ProgressChanged
        SyncLock updateverify100
            ' A position that is missing from arr3 or an entry with no comma would fail here, so
            ' each arr must match the list its worker received.
            updateverify100.updateresult(CInt(arr3.GetString(e.ProgressPercentage).Split(",")(1)), e.UserState.ToString)
        End SyncLock
        cancelflag = Form1.cancelflag

    End Sub

    Private Sub worker4_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles worker4.ProgressChanged
        SyncLock updateverify100
            ' arr4 is read on this thread while worker4 reads its own argument, which is the same
            ' list.
            updateverify100.updateresult(CInt(arr4.GetString(e.ProgressPercentage).Split(",")(1)), e.UserState.ToString)
        End SyncLock
        cancelflag = Form1.cancelflag

    End Sub

    Private Sub worker5_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles worker5.ProgressChanged
        SyncLock updateverify100
            updateverify100.updateresult(CInt(arr5.GetString(e.ProgressPercentage).Split(",")(1)), e.UserState.ToString)
        End SyncLock
        ' The flag is refreshed after every result, so worker5 sees a cancel before its next
        ' address.
        cancelflag = Form1.cancelflag

    End Sub

    Private Sub waitingworker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles waitingworker.DoWork

        ' Each loop spins without sleeping until its worker finishes. The five are waited on in
        ' order, but the wait ends only when all of them are idle, whichever finishes first.
        Do
        Loop While worker1.IsBusy
        Do
        Loop While worker2.IsBusy
        Do
        Loop While worker3.IsBusy
        Do
        Loop While worker4.IsBusy
        Do
        Loop While worker5.IsBusy
        e.Result = "Done"
    End Sub

    Private Sub waitingworker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles waitingworker.RunWorkerCompleted
        ' The form's flag decides the branch. The waiting worker never sets e.Cancel, so
        ' e.Cancelled stays False even for a cancelled run.
        If Form1.cancelflag Then
            ' Apart from their messages, both branches restore the same controls and call closeall
            ' before showstatus.
            DisableControl.enableall()
            MsgBox("Verification of Email address cancelled.")
            Form1.AdvTree1.Refresh()
            Form1.ButtonItem14.Text = "Status: Idle"
            updateverify100.closeall()
            ShowAlert.ShowLoadAlert("You can avoid checking the addresses that is marked as Valid/Invalid in the result column. disable rechecking will fasten the process.")
            updateverify100.showstatus()
        Else
            DisableControl.enableall()
            Form1.AdvTree1.Refresh()
            Form1.ButtonItem14.Text = "Status: Idle"
            updateverify100.closeall()
            ' The free-version notice appears only after a run that was not cancelled.
            Form1.showfreeversionnotification()
            ShowAlert.ShowLoadAlert("Looks Valid addresses are marked as Valid by default. You can change this value from the Settings window.")
            updateverify100.showstatus()
        End If

    End Sub
End Class

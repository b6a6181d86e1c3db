''' <summary>
''' Runs an email verification over the items in Form1.AdvTree1 by splitting the work across up to
''' five background workers and collecting their results as they report in. startverify100 resets
''' the shared counters in updateverify100, fills arr1 through DistributionClass, starts each worker
''' whose list has entries, and then starts waitingworker. Each worker screens an address with
''' fal.checkrules and calls FreeVerify only for addresses that check did not settle. Results come
''' back through ProgressChanged, which maps the worker's index to a tree row and records it under a
''' lock. waitingworker blocks until all five workers are idle, and its completion handler restores
''' the UI and shows the summary.
''' </summary>
Public Class Verify100Paid

    Private WithEvents worker1 As New System.ComponentModel.BackgroundWorker
    Private WithEvents worker2 As New System.ComponentModel.BackgroundWorker
    Private WithEvents worker3 As New System.ComponentModel.BackgroundWorker
    Private WithEvents worker4 As New System.ComponentModel.BackgroundWorker
    Private WithEvents worker5 As New System.ComponentModel.BackgroundWorker
    Private WithEvents waitingworker As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Shared between the UI thread and the workers; the progress handlers copy Form1.cancelflag
    ''' into it, and each worker loop reads it before every address.
    ''' </summary>
    Dim cancelflag As Boolean = False
    ''' <summary>
    ''' One address list per worker; the worker1 progress handler also reads arr1 to find the tree
    ''' row for each result.
    ''' </summary>
    Dim arr1 As New Chilkat.StringArray
    Dim arr2 As New Chilkat.StringArray
    Dim arr3 As New Chilkat.StringArray
    Dim arr4 As New Chilkat.StringArray
    Dim arr5 As New Chilkat.StringArray
    ''' <summary>
    ''' One tracker receives every worker's results, so the progress handlers lock on it before
    ''' calling updateresult.
    ''' </summary>
    Dim updateverify100 As New UpdateVerify100
    ''' <summary>
    ''' Copied into each worker's FreeVerify when its DoWork starts, so it must be set before any
    ''' worker runs.
    ''' </summary>
    Dim urluse As String = ""
    Public Sub startverify100(ByVal useurl As String)
        ' With an empty tree nothing is disabled or started, so the UI stays as it was.
        If Form1.AdvTree1.Nodes.Count <= 0 Then
            Exit Sub
        End If
        cancelflag = False
        DisableControl.disableall()
        Form1.ButtonItem14.Text = "Performing 100% Verification"
        SaveProject.checksave(True)
        ' The counters are zeroed on the same tracker object each run, so totals from an earlier
        ' run do not carry over.
        updateverify100.totcount = 0
        updateverify100.totinvalid = 0
        updateverify100.totvalid = 0
        updateverify100.totunsuccessful = 0
        updateverify100.statusfilename = SaveProject.returnsavefilename1
        Dim distributionclass As New DistributionClass
        distributionclass.limitedlicense = False
        distributionclass.opermode = "verifyemail"
        ' The worker1 progress handler reads the row number from the second comma field of each
        ' entry. arr2 through arr5 are not refilled here; each worker below starts only when its
        ' list has entries.
        arr1 = distributionclass.calculatearr(Form1.AdvTree1, 0, 1) ' for worker1

        updateverify100.starttimer()

        ' Stored before the RunWorkerAsync calls because every DoWork reads it on entry.
        urluse = useurl
        If arr1.Count > 0 Then
            worker1.RunWorkerAsync(arr1)
        End If
        If arr2.Count > 0 Then
            worker2.RunWorkerAsync(arr2)
        End If
        If arr3.Count > 0 Then
            worker3.RunWorkerAsync(arr3)
        End If
        If arr4.Count > 0 Then
            worker4.RunWorkerAsync(arr4)
        End If
        If arr5.Count > 0 Then
            worker5.RunWorkerAsync(arr5)
        End If
        ' Started whether or not any worker had entries, so the completion handler always
        ' re-enables the controls.
        waitingworker.RunWorkerAsync()

    End Sub
    Public Sub New()
        ' ReportProgress throws unless WorkerReportsProgress is True, and every list worker
        ' reports one result per address; waitingworker reports nothing.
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
    ''' <summary>
    ''' Runs on a pool thread over the list passed to RunWorkerAsync. The worker2 to worker5
    ''' handlers below repeat this loop over their own lists.
    ''' </summary>
    Private Sub worker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles worker1.DoWork
        Dim bw As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        ' CancellationPending is checked only on entry; stopping partway through the list depends
        ' on cancelflag inside the loop.
        If bw.CancellationPending Then
            e.Cancel = True
            bw.CancelAsync()
        End If
        Dim arr As Chilkat.StringArray = CType(e.Argument, Chilkat.StringArray)

        Dim fal As New Mibera.Fal.Fal
        Dim freeverify As New FreeVerify
        freeverify.urltouse = urluse
        Dim str As String
        Dim arrstr() As String
        Dim str1 As String
        Dim i As Integer
        For i = 0 To arr.Count - 1
            ' cancelflag is refreshed after each reported result, so a cancel takes effect at the
            ' next address after the UI thread handles a report.
            If cancelflag Then Exit For
            str1 = arr.GetString(i)
            ' checkrules returns comma-separated text. A first field of "checked" means the
            ' address is settled without an online check, and such a result needs a second field.
            str = fal.checkrules(str1)
            arrstr = str.Split(",")
            If arrstr(0) = "checked" Then


                ' Case is ignored, so "checked,Valid" reports "400|Did not retrieve", while
                ' "checked,invalid" or any other second field reports "420".
                If LCase(arrstr(1)) = "valid" Then
                    bw.ReportProgress(i, "400|Did not retrieve")
                Else
                    bw.ReportProgress(i, "420")
                End If
            Else
                ' One FreeVerify is reused for the whole list; only emailid changes per address,
                ' and the text returned by verifyemailfree becomes the progress user state.
                freeverify.emailid = str1
                ' The progress value carries i, the position in this worker's list, not a
                ' percentage; the handlers turn it back into a tree row.
                bw.ReportProgress(i, freeverify.verifyemailfree)
            End If
            str1 = ""

        Next

    End Sub
    ''' <summary>
    ''' Same loop as worker1, over arr2.
    ''' </summary>
    Private Sub worker2_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles worker2.DoWork
        Dim bw As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        If bw.CancellationPending Then
            e.Cancel = True
            bw.CancelAsync()
        End If
        Dim arr As Chilkat.StringArray = CType(e.Argument, Chilkat.StringArray)

        Dim fal As New Mibera.Fal.Fal
        Dim freeverify As New FreeVerify
        freeverify.urltouse = urluse
        Dim str As String
        Dim arrstr() As String
        Dim str1 As String
        Dim i As Integer
        For i = 0 To arr.Count - 1
            If cancelflag Then Exit For
            str1 = arr.GetString(i)
            str = fal.checkrules(str1)
            arrstr = str.Split(",")
            If arrstr(0) = "checked" Then
                If LCase(arrstr(1)) = "valid" Then
                    bw.ReportProgress(i, "400|Did not retrieve")
                Else
                    bw.ReportProgress(i, "420")
                End If
            Else
                freeverify.emailid = str1
                bw.ReportProgress(i, freeverify.verifyemailfree)
            End If
            str1 = ""
        Next

    End Sub
    ''' <summary>
    ''' Same loop as worker1, over arr3.
    ''' </summary>
    Private Sub worker3_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles worker3.DoWork
        Dim bw As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        If bw.CancellationPending Then
            e.Cancel = True
            bw.CancelAsync()
        End If
        Dim arr As Chilkat.StringArray = CType(e.Argument, Chilkat.StringArray)

        Dim fal As New Mibera.Fal.Fal
        Dim freeverify As New FreeVerify
        freeverify.urltouse = urluse
        Dim str As String
        Dim arrstr() As String
        Dim str1 As String
        Dim i As Integer
        For i = 0 To arr.Count - 1
            If cancelflag Then Exit For
            str1 = arr.GetString(i)
            str = fal.checkrules(str1)
            arrstr = str.Split(",")
            If arrstr(0) = "checked" Then
                If LCase(arrstr(1)) = "valid" Then
                    bw.ReportProgress(i, "400|Did not retrieve")
                Else
                    bw.ReportProgress(i, "420")
                End If
            Else
                freeverify.emailid = str1
                bw.ReportProgress(i, freeverify.verifyemailfree)
            End If
            str1 = ""
        Next

    End Sub
    ''' <summary>
    ''' Same loop as worker1, over arr4.
    ''' </summary>
    Private Sub worker4_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles worker4.DoWork
        Dim bw As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        If bw.CancellationPending Then
            e.Cancel = True
            bw.CancelAsync()
        End If
        Dim arr As Chilkat.StringArray = CType(e.Argument, Chilkat.StringArray)

        Dim fal As New Mibera.Fal.Fal
        Dim freeverify As New FreeVerify
        freeverify.urltouse = urluse
        Dim str As String
        Dim arrstr() As String
        Dim str1 As String
        Dim i As Integer
        For i = 0 To arr.Count - 1
            If cancelflag Then Exit For
            str1 = arr.GetString(i)
            str = fal.checkrules(str1)
            arrstr = str.Split(",")
            If arrstr(0) = "checked" Then
                If LCase(arrstr(1)) = "valid" Then
                    bw.ReportProgress(i, "400|Did not retrieve")
                Else
                    bw.ReportProgress(i, "420")
                End If
            Else
                freeverify.emailid = str1
                bw.ReportProgress(i, freeverify.verifyemailfree)
            End If
            str1 = ""
        Next
    End Sub
    ''' <summary>
    ''' Same loop as worker1, over arr5.
    ''' </summary>
    Private Sub worker5_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles worker5.DoWork
        Dim bw As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
        If bw.CancellationPending Then
            e.Cancel = True
            bw.CancelAsync()
        End If
        Dim arr As Chilkat.StringArray = CType(e.Argument, Chilkat.StringArray)

        Dim fal As New Mibera.Fal.Fal
        Dim freeverify As New FreeVerify
        freeverify.urltouse = urluse
        Dim str As String
        Dim arrstr() As String
        Dim str1 As String
        Dim i As Integer
        For i = 0 To arr.Count - 1
            If cancelflag Then Exit For
            str1 = arr.GetString(i)
            str = fal.checkrules(str1)
            arrstr = str.Split(",")
            If arrstr(0) = "checked" Then
                If LCase(arrstr(1)) = "valid" Then
                    bw.ReportProgress(i, "400|Did not retrieve")
                Else
                    bw.ReportProgress(i, "420")
                End If
            Else
                freeverify.emailid = str1
                bw.ReportProgress(i, freeverify.verifyemailfree)
            End If
            str1 = ""
        Next

    End Sub
    Private Sub worker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles worker1.ProgressChanged
        SyncLock updateverify100

            ' The entry at worker1's index names its list row after the comma, so rows skipped by
            ' calculatearr move nothing.
            updateverify100.updateresult(CInt(arr1.GetString(e.ProgressPercentage).Split(",")(1)), e.UserState.ToString)
        End SyncLock
        ' Pulls the form's cancel request into the shared flag after every result, since the
        ' worker loops read only cancelflag.
        cancelflag = Form1.cancelflag
    End Sub
    Private Sub worker2_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles worker2.ProgressChanged
        SyncLock updateverify100

            ' Workers 2 to 5 own every fifth row at offsets 1 to 4, so the row is rebuilt from the
            ' index. For example, index 3 here gives row 16.
            updateverify100.updateresult(e.ProgressPercentage * 5 + 1, e.UserState.ToString)

        End SyncLock
        cancelflag = Form1.cancelflag
    End Sub
    Private Sub worker3_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles worker3.ProgressChanged

        SyncLock updateverify100

            ' Offset 2, so index 2 gives row 12.
            updateverify100.updateresult(e.ProgressPercentage * 5 + 2, e.UserState.ToString)

        End SyncLock
        cancelflag = Form1.cancelflag
    End Sub
    Private Sub worker4_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles worker4.ProgressChanged
        SyncLock updateverify100

            ' Offset 3, so index 3 gives row 18.
            updateverify100.updateresult(e.ProgressPercentage * 5 + 3, e.UserState.ToString)

        End SyncLock
        cancelflag = Form1.cancelflag
    End Sub
    Private Sub worker5_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles worker5.ProgressChanged
        SyncLock updateverify100

            ' Offset 4, so index 0 gives row 4.
            updateverify100.updateresult(e.ProgressPercentage * 5 + 4, e.UserState.ToString)

        End SyncLock
        cancelflag = Form1.cancelflag
    End Sub
    ''' <summary>
    ''' Spins on each worker in turn. The order does not matter, because all five must be idle
    ''' before this returns, and a worker that was never started is not busy, so its loop ends at
    ''' once.
    ''' </summary>
    Private Sub waitingworker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles waitingworker.DoWork
        Do
        Loop Until Not worker1.IsBusy
        Do
        Loop Until Not worker2.IsBusy
        Do
        Loop Until Not worker3.IsBusy
        Do
        Loop Until Not worker4.IsBusy
        Do
        Loop Until Not worker5.IsBusy
        ' The completion handler below decides by Form1.cancelflag, not by this result.
        e.Result = "Done"

    End Sub
    ''' <summary>
    ''' Runs only after waitingworker returns, so every list worker has stopped before the controls
    ''' are enabled again.
    ''' </summary>
    Private Sub waitingworker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles waitingworker.RunWorkerCompleted

        ' Both branches re-enable the controls, reset the status text, close the tracker and show
        ' the summary; only the cancelled branch adds a message box, and the two branches show
        ' different alerts.
        If Form1.cancelflag Then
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
            ShowAlert.ShowLoadAlert("Looks Valid addresses are marked as Valid by default. You can change this value from the Settings window.")
            updateverify100.showstatus()

        End If
    End Sub

End Class

' Owns ten BackgroundWorkers set up for progress reports and cancellation, ten Chilkat StringArray
' objects and an UpdateVerify100. A separate waiting worker blocks on its own thread until it has
' seen each of the ten idle, then passes "Done" to its completion handler. The Dispose pair
' releases every one of these owned objects once, under a lock.
Imports Chilkat
Imports System.ComponentModel
Imports System.Net.Sockets
Imports System.Net.Mail
Imports DevComponents.DotNetBar
Imports System.Data.OleDb
Imports DevComponents.AdvTree

Public Class VerifyPaid
    Implements IDisposable
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to each worker's events; DoWork runs on a
    ''' thread-pool thread.
    ''' </summary>
    Private WithEvents worker1 As New BackgroundWorker
    Private WithEvents worker2 As New BackgroundWorker
    Private WithEvents worker3 As New BackgroundWorker
    Private WithEvents worker4 As New BackgroundWorker
    Private WithEvents worker5 As New BackgroundWorker
    Private WithEvents worker6 As New BackgroundWorker
    Private WithEvents worker7 As New BackgroundWorker
    Private WithEvents worker8 As New BackgroundWorker
    Private WithEvents worker9 As New BackgroundWorker
    Private WithEvents worker10 As New BackgroundWorker
    ''' <summary>
    ''' Runs only the wait loop and is set up in New to report no progress.
    ''' </summary>
    Private WithEvents waitingworker As New BackgroundWorker
    Private cancelflag As Boolean
    ''' <summary>
    ''' Checks worker1 to worker10 in order, spinning without sleep on each until IsBusy is false,
    ''' so one pool thread stays fully busy while waiting. A worker already passed could be started
    ''' again while later ones are still awaited.
    ''' </summary>
    Private Sub waitingworker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles waitingworker.DoWork
        ' Do...Loop While tests after the body, so each check runs at least once, even for a
        ' worker never started.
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
        Do
        Loop While worker6.IsBusy
        Do
        Loop While worker7.IsBusy
        Do
        Loop While worker8.IsBusy
        Do
        Loop While worker9.IsBusy
        Do
        Loop While worker10.IsBusy

        ' Arrives as e.Result in RunWorkerCompleted; if DoWork throws instead, reading Result
        ' there rethrows the error.
        e.Result = "Done"
    End Sub
    ''' <summary>
    ''' Attached to worker1 through Handles; it returns at once, so a run of worker1 completes
    ''' immediately.
    ''' </summary>
    Private Sub worker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles worker1.DoWork

    End Sub
    ''' <summary>
    ''' Raised through the synchronization context captured when waitingworker was started, after
    ''' the wait loop ends; it takes no action.
    ''' </summary>
    Private Sub waitingworker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles waitingworker.RunWorkerCompleted

    End Sub
    ''' <summary>
    ''' ReportProgress needs WorkerReportsProgress set and CancelAsync needs
    ''' WorkerSupportsCancellation set; otherwise each throws InvalidOperationException.
    ''' </summary>
    Public Sub New()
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
        worker6.WorkerReportsProgress = True
        worker6.WorkerSupportsCancellation = True
        worker7.WorkerReportsProgress = True
        worker7.WorkerSupportsCancellation = True
        worker8.WorkerReportsProgress = True
        worker8.WorkerSupportsCancellation = True
        worker9.WorkerReportsProgress = True
        worker9.WorkerSupportsCancellation = True
        worker10.WorkerReportsProgress = True
        worker10.WorkerSupportsCancellation = True
        ' With progress reporting off, ReportProgress on waitingworker would throw
        ' InvalidOperationException.
        waitingworker.WorkerSupportsCancellation = True
        waitingworker.WorkerReportsProgress = False
    End Sub
    ''' <summary>
    ''' Though declared after New, these initializers run before the body of New, like every field
    ''' initializer.
    ''' </summary>
    Private arr1 As New StringArray
    Private arr2 As New StringArray
    Private arr3 As New StringArray
    Private arr4 As New StringArray
    Private arr5 As New StringArray
    Private arr6 As New StringArray
    Private arr7 As New StringArray
    Private arr8 As New StringArray
    Private arr9 As New StringArray
    Private arr10 As New StringArray
    ''' <summary>
    ''' Holds its own timer, which its Dispose releases.
    ''' </summary>
    Private updateverify100 As New UpdateVerify100
    Protected disposed As Boolean
    ''' <summary>
    ''' SyncLock Me serializes concurrent calls and the disposed flag turns repeats into no-ops.
    ''' Owned objects are released only when disposing is True, which is the value the public
    ''' Dispose passes.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)

        SyncLock Me
            ' Return immediately if self.disposed() is true:
            If disposed Then Return
            ' Dispose of resources held by object:
            If disposing Then
                ' Every field is created at construction, so these checks matter only if a field
                ' is later set to Nothing.
                If worker1 IsNot Nothing Then
                    worker1.Dispose()
                End If
                If worker2 IsNot Nothing Then
                    worker2.Dispose()
                End If
                If worker3 IsNot Nothing Then
                    worker3.Dispose()
                End If
                If worker4 IsNot Nothing Then
                    worker4.Dispose()
                End If
                If worker5 IsNot Nothing Then
                    worker5.Dispose()
                End If
                If worker6 IsNot Nothing Then
                    worker6.Dispose()
                End If
                If worker7 IsNot Nothing Then
                    worker7.Dispose()
                End If
                If worker8 IsNot Nothing Then
                    worker8.Dispose()
                End If
                If worker9 IsNot Nothing Then
                    worker9.Dispose()
                End If
                If worker10 IsNot Nothing Then
                    worker10.Dispose()
                End If

                ' Disposing a BackgroundWorker neither cancels nor waits for work already running
                ' on it.
                If waitingworker IsNot Nothing Then
                    waitingworker.Dispose()
                End If

                ' Each StringArray is released through its own Dispose.
                If arr1 IsNot Nothing Then
                    arr1.Dispose()
                End If
                If arr2 IsNot Nothing Then
                    arr2.Dispose()
                End If
                If arr3 IsNot Nothing Then
                    arr3.Dispose()
                End If
                If arr4 IsNot Nothing Then
                    arr4.Dispose()
                End If
                If arr5 IsNot Nothing Then
                    arr5.Dispose()
                End If
                If arr6 IsNot Nothing Then
                    arr6.Dispose()
                End If
                If arr7 IsNot Nothing Then
                    arr7.Dispose()
                End If
                If arr8 IsNot Nothing Then
                    arr8.Dispose()
                End If
                If arr9 IsNot Nothing Then
                    arr9.Dispose()
                End If
                If arr10 IsNot Nothing Then
                    arr10.Dispose()
                End If
                ' Releases the UpdateVerify100 and, through its own Dispose, its timer.
                If updateverify100 IsNot Nothing Then
                    updateverify100.Dispose()
                End If
            End If

            ' Set inside the lock, so a call already waiting on SyncLock sees it and returns.
            disposed = True

        End SyncLock
    End Sub
    ''' <summary>
    ''' Runs the full cleanup, then SuppressFinalize stops the GC from finalizing an instance that
    ''' is already released.
    ''' </summary>
    Public Overridable Overloads Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)

        GC.SuppressFinalize(Me)
    End Sub

End Class

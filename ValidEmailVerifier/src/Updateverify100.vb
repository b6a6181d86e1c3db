' Collects verification results into Form1's tree and a status file, and keeps running totals for
' the progress display. Each updateresult call labels one AdvTree1 row, bumps one of three outcome
' counters plus the overall count, and appends an HTML paragraph to the status file, so
' Statusfilename must be set first. Starttimer begins a five-second tick that copies the counters
' to Form1's labels and progress bars and adds newly counted rows to the stored verification
' total. Closeall stops the tick, refreshes the display once more and saves the remainder;
' Showstatus then ends the HTML and opens the file.
Imports ChilkatDotNet2
Imports System.IO
Imports System.Threading
Imports System.Net.Sockets
Imports System.Net.Mail
Imports DevComponents.DotNetBar
Imports System.Data.OleDb
Imports DevComponents.AdvTree

Public Class UpdateVerify100
    Implements IDisposable

    Private totallistcount As Integer
    Private totalvalid As Integer
    Private totalinvalid As Integer
    Private totaltestunsuccessful As Integer
    ''' <summary>
    ''' Value of totallistcount at the last settings save; the difference is what still has to be
    ''' added to My.Settings.totalverification.
    ''' </summary>
    Private savedcount As Integer
    Private WithEvents timer1 As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Path used by AppendAllText; it stays empty until Statusfilename is set.
    ''' </summary>
    Private statusfile As String = ""
    Protected disposed As Boolean
    ''' <summary>
    ''' These setters let a caller preset the counters before results arrive; the values are read
    ''' back only by this class.
    ''' </summary>
    Public WriteOnly Property Totcount() As Integer
        Set(ByVal value As Integer)
            totallistcount = value

        End Set
    End Property
    Public WriteOnly Property Totvalid() As Integer
        Set(ByVal value As Integer)
            totalvalid = value

        End Set
    End Property
    Public WriteOnly Property Totinvalid() As Integer
        Set(ByVal value As Integer)
            totalinvalid = value

        End Set
    End Property
    Public WriteOnly Property Totunsuccessful() As Integer
        Set(ByVal value As Integer)
            totaltestunsuccessful = value

        End Set
    End Property
    Public WriteOnly Property Statusfilename() As String
        Set(ByVal value As String)
            statusfile = value
        End Set
    End Property

    ''' <summary>
    ''' Writes one result into row ind of Form1.AdvTree1. The result starts with its code: 400 valid,
    ''' 420 invalid, anything else test unsuccessful (shown as Valid, "looks valid"); the text after
    ''' "|" is the detail cell. The row is counted into the totals and added to the status page.
    ''' </summary>
    Public Sub updateresult(ByVal ind As Integer, ByVal result As String)
        Dim resultnode As Node = Form1.AdvTree1.Nodes(ind)
        Dim status As String = "Valid"
        Dim detail As String = ""
        ' For "400|Did not retrieve" the detail is "Did not retrieve"; only text after the first
        ' "|" is kept, and a result without "|" gives an empty detail.
        If result.Contains("|") Then detail = result.Substring(result.IndexOf("|") + 1)
        If result.StartsWith("400") Then
            resultnode.DataKeyString = "Valid"
            totalvalid += 1
        ElseIf result.StartsWith("420") Then
            status = "Invalid"
            resultnode.DataKeyString = "Invalid"
            totalinvalid += 1
        Else
            resultnode.DataKeyString = "Unsuccessful"
            totaltestunsuccessful += 1
        End If
        totallistcount += 1
        Dim cells() As String = {status, detail, "Verify Email"}
        ' Status, detail and the fixed "Verify Email" text go to cells 3, 4 and 5; existing cells
        ' are overwritten, so verifying a row again adds no columns.
        For c As Integer = 0 To 2
            If resultnode.Cells.Count > c + 3 Then
                resultnode.Cells(c + 3).Text = cells(c)
            Else
                resultnode.Cells.Add(New Cell(cells(c)))
            End If
        Next
        ' One paragraph per result, e.g. "<p>row text: Invalid </p>" for a bare 420 result with no
        ' detail.
        File.AppendAllText(statusfile, "<p>" & resultnode.Text & ": " & resultnode.DataKeyString & " " & detail & "</p>" & vbCrLf)
    End Sub

    Public Sub Starttimer()
        timer1.Enabled = True
        ' updateresult never touches the labels itself, so the display lags the counters by up to
        ' five seconds.
        timer1.Interval = 5000
    End Sub

    Private Sub timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timer1.Tick
        ' Errors are skipped line by line: with no tree nodes, 100 / 0 gives Infinity, the Integer
        ' conversion fails, and the rest of the tick still runs.
        On Error Resume Next
        ' Percent done as a Double rounded into Value: 50 of 200 rows gives 100 / 200 * 50 = 25.
        Form1.ToolStripProgressBar1.Value = 100 / Form1.AdvTree1.Nodes.Count * totallistcount
        Form1.labelcurrent.Text = "Current: " & totallistcount
        Form1.Label1.Text = "Valid Addresses: " & totalvalid
        Form1.Label2.Text = "Bad Addresses: " & totalinvalid
        Form1.Label3.Text = "Looks Valid: " & totaltestunsuccessful
        ' Skipped until the first result so the shares never divide by zero; with 10 counted and 3
        ' valid, ProgressBar1 shows 30.
        If totallistcount > 0 Then
            Form1.ProgressBar1.Value = 100 / totallistcount * totalvalid
            Form1.ProgressBar2.Value = 100 / totallistcount * totalinvalid
            Form1.ProgressBar3.Value = 100 / totallistcount * totaltestunsuccessful
        End If
        ' The stored total is saved to user settings on every tick, with only the rows counted
        ' since the last save added.
        My.Settings.totalverification += totallistcount - savedcount
        ' Without this, the next tick would add the same rows to the stored total again.
        savedcount = totallistcount
        My.Settings.Save()
    End Sub
    Public Sub Closeall()
        timer1.Enabled = False
        Form1.ToolStripProgressBar1.Value = 100 / Form1.AdvTree1.Nodes.Count * totallistcount
        Form1.labelcurrent.Text = "Current: " & totallistcount
        Form1.Label1.Text = "Valid Addresses: " & totalvalid
        Form1.Label2.Text = "Bad Addresses: " & totalinvalid
        Form1.Label3.Text = "Looks Valid: " & totaltestunsuccessful
        If totallistcount > 0 Then
            Form1.ProgressBar1.Value = 100 / totallistcount * totalvalid
            Form1.ProgressBar2.Value = 100 / totallistcount * totalinvalid
            Form1.ProgressBar3.Value = 100 / totallistcount * totaltestunsuccessful
        End If

        timer1.Dispose()
        ' Adds only rows counted after the last tick's save, e.g. 130 counted with 120 already
        ' saved adds 10.
        My.Settings.totalverification += totallistcount - savedcount
        My.Settings.Save()
    End Sub
    Public Sub Showstatus()
        ' Closing tags are written only here, so the file is complete HTML only after Showstatus;
        ' Process.Start opens it with the application registered for its extension.
        File.AppendAllText(statusfile, "</body></html>")
        Process.Start(statusfile)
    End Sub
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        ' The lock and the disposed flag make any later Dispose call, even from another thread,
        ' return at once.
        SyncLock Me
            ' Return immediately if self.disposed() is true:
            If disposed Then Return
            ' Dispose of resources held by object:
            If disposing Then
                If timer1 IsNot Nothing Then
                    timer1.Dispose()
                End If
            End If

            disposed = True

        End SyncLock
    End Sub

    ''' <summary>
    ''' SuppressFinalize keeps the GC from running a finalizer for an instance already cleaned up.
    ''' </summary>
    Public Overridable Sub Dispose() Implements IDisposable.Dispose

        ' Call our helper method.
        ' Specifying "True" signifies that
        ' the object user triggered the cleanup.
        Me.Dispose(True)

        ' Inhibit the object's finalizer.
        GC.SuppressFinalize(Me)

    End Sub

End Class

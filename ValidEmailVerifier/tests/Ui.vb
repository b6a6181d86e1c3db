Imports System.Reflection
Imports System.Threading
Imports DevComponents.AdvTree
Imports ValidEmailVerifier

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs test code on one UI thread, where the program's default form instances live, and answers
''' the message boxes and dialogs that the program shows.
''' </summary>
Public Module Ui
    Private ReadOnly invoker As Control
    ''' <summary>Texts of the message boxes shown, in order.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The answer given to each message box.</summary>
    Public Answer As DialogResult = DialogResult.No
    ''' <summary>Called with each other modal dialog; it must close it.</summary>
    Public OnDialog As Action(Of Form)

    Sub New()
        ' The UI thread touches no field of this module until its initialisation has finished.
        Dim ready As New ManualResetEvent(False)
        Dim created As Control = Nothing
        Dim uithread As New Thread(Sub()
                                       ' The first control made sets the thread that workers report back to.
                                       created = New Control
                                       created.CreateControl()
                                       Dim dismisser As New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
                                       AddHandler dismisser.Tick, AddressOf Dismiss
                                       AddHandler Application.ThreadException, Sub(s, e) Messages.Add("Exception: " & e.Exception.ToString())
                                       ready.Set()
                                       Application.Run()
                                   End Sub)
        uithread.SetApartmentState(ApartmentState.STA)
        uithread.IsBackground = True
        uithread.Start()
        ready.WaitOne()
        invoker = created
    End Sub

    Public Sub Run(ByVal action As Action)
        Run(Function()
                action()
                Return True
            End Function)
    End Sub

    ''' <summary>Runs f on the UI thread; a call still running after 60 s fails the test.</summary>
    Public Function Run(Of T)(ByVal f As Func(Of T)) As T
        Dim pending = invoker.BeginInvoke(f)
        If Not pending.AsyncWaitHandle.WaitOne(60000) Then Throw New TimeoutException("The UI thread is still busy.")
        Return CType(invoker.EndInvoke(pending), T)
    End Function

    ''' <summary>The main window, shown as the program shows it at start.</summary>
    Public Function Main() As Form1
        Return Run(Function()
                       Global.ValidEmailVerifier.My.MyProject.Forms.Form1.Show()
                       Return Global.ValidEmailVerifier.My.MyProject.Forms.Form1
                   End Function)
    End Function

    ''' <summary>True while no message box or dialog is open.</summary>
    Public Function NoDialogOpen() As Boolean
        Return Not Application.OpenForms.Cast(Of Form).Any(Function(f) f.Modal)
    End Function

    ''' <summary>The main window with an empty list; no messages yet, dialogs closed, questions answered No.</summary>
    Public Function Reset() As Form1
        Dim form = Main()
        WaitFor(AddressOf NoDialogOpen)
        Run(Sub() form.Newdeleteall())
        Messages.Clear()
        OnDialog = Nothing
        Answer = DialogResult.No
        Return form
    End Function

    ''' <summary>Types the path into an open or save file dialog and presses its button.</summary>
    Public Sub FillFileDialog(ByVal dialog As Form, ByVal path As String)
        Dim controls = dialog.Controls.Cast(Of Control)()
        controls.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
        Dim button = controls.OfType(Of Button).First(Function(b) b.Text = "Open" OrElse b.Text = "Save")
        dialog.BeginInvoke(New Action(AddressOf button.PerformClick))
    End Sub

    ''' <summary>Adds a row as the verifier leaves it: address, domain, name, then status, detail and stage.</summary>
    Public Sub AddRow(ByVal form As Form1, ByVal address As String, Optional ByVal status As String = Nothing, Optional ByVal key As String = "")
        Run(Sub()
                Dim row As New Node(address) With {.DataKeyString = key}
                row.Cells.Add(New Cell(address.Split("@"c).Last()))
                row.Cells.Add(New Cell(address.Split("@"c).First()))
                If status IsNot Nothing Then
                    For Each text As String In {status, "detail", "Verify Email"}
                        row.Cells.Add(New Cell(text))
                    Next
                End If
                form.AdvTree1.Nodes.Add(row)
            End Sub)
    End Sub

    Public Function Addresses(ByVal form As Form1) As String
        Return Run(Function() String.Join(" ", form.AdvTree1.Nodes.Cast(Of Node).Select(Function(n) n.Text)))
    End Function

    Public Function TempFile(ByVal content As String, Optional ByVal extension As String = ".txt") As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & extension)
        IO.File.WriteAllText(path, content)
        Return path
    End Function

    ''' <summary>Waits (at most 60 s) until the condition, read on the UI thread, holds.</summary>
    Public Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As DateTime = DateTime.Now.AddSeconds(60)
        While Not Run(condition)
            If DateTime.Now > until Then Throw New TimeoutException()
            Thread.Sleep(100)
        End While
    End Sub

    Private Sub Dismiss(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal Then Continue For
            If f.GetType().Name.Contains("MessageBox") Then
                Dim text = f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f))).FirstOrDefault(Function(s) Not String.IsNullOrEmpty(s) AndAlso s <> f.Text)
                Messages.Add(text)
                f.DialogResult = Answer
            ElseIf OnDialog IsNot Nothing Then
                OnDialog(f)
            Else
                f.Close()
            End If
        Next
    End Sub
End Module

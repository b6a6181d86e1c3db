Imports System.Reflection
Imports System.Threading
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
        Dim created As New Control
        Dim uithread As New Thread(Sub()
                                       created.CreateControl()
                                       Dim dismisser As New Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
                                       AddHandler dismisser.Tick, AddressOf Dismiss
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
        invoker.Invoke(action)
    End Sub

    Public Function Run(Of T)(ByVal f As Func(Of T)) As T
        Return CType(invoker.Invoke(f), T)
    End Function

    ''' <summary>The main window, shown as the program shows it at start.</summary>
    Public Function Main() As Form1
        Return Run(Function()
                       Global.ValidEmailVerifier.My.MyProject.Forms.Form1.Show()
                       Return Global.ValidEmailVerifier.My.MyProject.Forms.Form1
                   End Function)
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

' Stand-in for Chilkat's Http (not served): a GET that runs on a background thread when UseBgThread is set.
' No unlock key exists for it, so UnlockComponent answers False.
Imports System.Net

Public Class Http
    Implements IDisposable
    Public Property UseBgThread As Boolean
    Public Property BgTaskRunning As Boolean
    Public Property BgTaskSuccess As Boolean
    Public Property BgResultString As String

    Public Function UnlockComponent(ByVal unlockCode As String) As Boolean
        Return False
    End Function

    ''' <summary>Returns the body, or Nothing on failure; on a background thread it returns Nothing at once.</summary>
    Public Function QuickGetStr(ByVal url As String) As String
        If Not UseBgThread Then Return Fetch(url)
        BgTaskRunning = True
        BgTaskSuccess = False
        BgResultString = Nothing
        Dim worker As New Threading.Thread(Sub()
                                                BgResultString = Fetch(url)
                                                BgTaskSuccess = BgResultString IsNot Nothing
                                                BgTaskRunning = False
                                            End Sub)
        worker.IsBackground = True
        worker.Start()
        Return Nothing
    End Function

    Private Shared Function Fetch(ByVal url As String) As String
        Try
            Using client As New WebClient
                Return client.DownloadString(url)
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Sub SleepMs(ByVal millisec As Integer)
        Threading.Thread.Sleep(millisec)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

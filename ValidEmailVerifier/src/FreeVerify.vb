''' <summary>
''' Asks the verification service about one address and answers "400|detail" for valid,
''' "420|detail" for invalid and "220|detail" when the test was unsuccessful.
''' </summary>
Public Class FreeVerify
    ' The callers may pass "address,row": the address is the text before the first comma.
    Public Property Emailid As String
    Public Property Urltouse As String = My.Settings.verifyserviceurl

    Public Function Verifyemailfree() As String
        Return Verifyemailfreebackup(Urltouse)
    End Function

    Public Function Verifyemailfreebackup(ByVal url As String) As String
        Dim answer As String = Nothing
        Using http As New Chilkat.Http
            http.UseBgThread = True
            http.QuickGetStr(url & Uri.EscapeDataString(Emailid.Split(",")(0)))
            While http.BgTaskRunning
                http.SleepMs(100)
            End While
            If http.BgTaskSuccess Then answer = http.BgResultString
        End Using
        If answer Is Nothing Then Return "220|Test Unsuccessful."
        If answer.Contains("Result-valid.") Then Return "400|" & answer.Trim()
        If answer.Contains("Result-notvalid.") Then Return "420|" & answer.Trim()
        Return "220|" & answer.Trim()
    End Function
End Class

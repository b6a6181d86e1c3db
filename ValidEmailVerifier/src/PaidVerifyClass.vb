' Checks email addresses one at a time against a web endpoint and reports each outcome through
' events. Callers set Emailtocheck, Urltouse and waittime before calling Verifyemailpaid. Each
' address is sent as a GET request, and Getmodifiedresultspec turns the reply into an HTML result
' string. Returnresult then carries that string back with the address's position. One Chilkat Http
' instance is unlocked in the constructor and released by Dispose.
Imports Chilkat
Public Class PaidVerifyClass
    Implements IDisposable

#Region "Events----------------------------------------------------------------"

    Public Structure Raisetheeventtype
        Public Pos As Integer
        Public Finalresult As String
    End Structure

    Public Delegate Sub ReturnresultEventHandler(ByVal result As Raisetheeventtype)

    Public Event Returnresult As ReturnresultEventHandler
    Public Delegate Sub returnwaittimeEventHandler(ByVal status As String)

    Public Event returnwaittime As returnwaittimeEventHandler

#End Region

    '-------------------------------------------------------------------------------
    Private http As New Chilkat.Http

    ''' <summary>
    ''' Each entry is text of the form address,position. An entry with no comma, or with a position
    ''' that is not a number, throws when it is split or converted.
    ''' </summary>
    Property Emailtocheck As ArrayList
    Property Urltouse As String
    Property waittime As Integer

    Public Sub Verifyemailpaid(ByVal paidurl As String)

        For i = 0 To (Emailtocheck.Count - 1)
            Dim emailid = Emailtocheck(i).ToString.Split(",")(0)
            Dim pos As Integer = CInt(Emailtocheck(i).ToString.Split(",")(1))
            Dim resultsp As String
            Dim finalresult As String
            http.UseBgThread = True
            paidurl = Urltouse
            ' The address is appended, URL-encoded, to Urltouse, so that URL must end where the
            ' address belongs.
            http.QuickGetStr(paidurl & Uri.EscapeDataString(emailid))
            ' The request runs on a background thread, but this loop polls it every 100 ms, so
            ' Verifyemailpaid still blocks its caller for each address.
            While http.BgTaskRunning = True
                http.SleepMs(100)
            End While
            If http.BgTaskSuccess = True Then

                resultsp = http.BgResultString
                ' A successful request that returns no text is treated the same as a failed one.
                If resultsp Is Nothing Then
                    resultsp = "Result-TestUnsuccessful"
                End If
                finalresult = Getmodifiedresultspec(resultsp, emailid)
            Else
                resultsp = "Result-TestUnsuccessful"
                finalresult = Getmodifiedresultspec(resultsp, emailid)
            End If

            Dim r As New Raisetheeventtype
            r.Finalresult = finalresult
            r.Pos = pos

            RaiseEvent Returnresult(r)

            ' waittime is in seconds, so a value of 2 sleeps 2000 ms after every address,
            ' including the last one. The status event fires before the pause.
            If _waittime > 0 Then
                RaiseEvent returnwaittime(String.Format("Waiting {0} Sec before verifying another email..", _waittime))
                Threading.Thread.Sleep(_waittime * 1000)
            End If

        Next

    End Sub

    Public Function Getmodifiedresultspec(ByVal resulttext As String, ByVal emailid As String) As String
        Dim resultspec As String
        If resulttext.Contains("Result-valid.") Then

            resultspec = "400 <b>Checking " + emailid + "</b><br/>" + resulttext
            resultspec += "<br/>seems to be valid"

        ElseIf resulttext.Contains("Result-notvalid.") Then

            resultspec = "420 <b>Checking " + emailid + "</b><br/>" + resulttext
            resultspec += "<br/>seems to be invalid"


        Else

            resultspec = "220 <b>Checking " + emailid + "</b><br/>Test Unsuccessful.<hr/>"

        End If
        Return resultspec


    End Function

#Region "IDisposable Support- Don't Change"
    Public Sub New()
        If Not http.UnlockComponent("YOUR_CHILKAT_UNLOCK_CODE") Then
        End If
    End Sub
    Protected disposed As Boolean = False
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overridable Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) below.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' The disposed flag, set under the lock, makes repeat calls do nothing. The Http object is
        ' released only on the Dispose() path.
        SyncLock Me
            If Not Me.disposed Then
                If disposing AndAlso http IsNot Nothing Then
                    ' Code to dispose the managed resources of the class
                    http.Dispose()
                End If

                ' Code to dispose the un-managed resources of the class

            End If
            Me.disposed = True
        End SyncLock
    End Sub


#End Region


End Class

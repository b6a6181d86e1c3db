Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.TabStrip
Imports DevComponents.AdvTree
Imports System.Data.OleDb

Module ShowAlert
    Dim MAlertOnLoad As Balloon
    Public Sub ShowLoadAlert(Optional ByVal labeltext As String = "test")
        ' Nothing is shown while the showtooltip setting is off.
        If My.Settings.showtooltip = True Then
            MAlertOnLoad = New AlertForm
            ' Here we get the working area of the screen
            Dim r As Rectangle = Screen.GetWorkingArea(Form1)
            ' This Point structure will hold the location where we would like to display our alert - lower - right corner of the screen
            MAlertOnLoad.Location = New System.Drawing.Point(r.Right - MAlertOnLoad.Width, r.Bottom - MAlertOnLoad.Height)
            ' Make it auto close after 25 seconds
            MAlertOnLoad.AutoClose = True
            MAlertOnLoad.AutoCloseTimeOut = 25
            MAlertOnLoad.AlertAnimation = eAlertAnimation.BottomToTop
            MAlertOnLoad.AlertAnimationDuration = 300
            ' The default "test" stands for a call without custom text; any other value replaces
            ' the labelx2 text and shortens the timeout from 25 to 10 seconds.
            If labeltext <> "test" Then
                MAlertOnLoad.Controls("labelx2").Text = labeltext
                MAlertOnLoad.AutoCloseTimeOut = 10
            End If
            MAlertOnLoad.Show(False)
        End If

    End Sub
End Module

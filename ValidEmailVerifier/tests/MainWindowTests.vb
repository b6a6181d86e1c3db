Imports Xunit

Public Class MainWindowTests
    <Fact>
    Public Sub StartsIdleWithEmptyListAndSwapsTabsDuringARun()
        Dim form = Ui.Main()
        ' Ui.Main returns the program's default Form1 instance, which all tests share, so the list
        ' is emptied first; otherwise rows left by an earlier test would break the zero count
        ' below.
        Ui.Run(Sub() form.Newdeleteall())
        ' All the checks sit in one Run call so that they execute on the UI thread that owns the
        ' form; DisableControl acts on that same default instance, as the tab checks show.
        Ui.Run(Sub()
                   Assert.True(form.Visible)
                   Assert.Equal(0, form.AdvTree1.Nodes.Count)
                   Assert.Equal("Status: Idle", form.ButtonItem14.Text, ignoreCase:=True)
                   Dim tabs = {form.RibbonTabItem1, form.RibbonTabItem2, form.RibbonTabItem3, form.RibbonTabItem4, form.RibbonTabItem5, form.RibbonTabItem6}
                   Assert.All(tabs, Sub(t) Assert.True(t.Visible))
                   Assert.False(form.RibbonTabItem7.Visible)
                   ' Disableall hides the six working tabs, shows tab 7 together with its page and
                   ' disables the start button.
                   DisableControl.Disableall()
                   Assert.All(tabs, Sub(t) Assert.False(t.Visible))
                   Assert.True(form.RibbonTabItem7.Visible AndAlso form.RibbonTabItem7.Page.Visible)
                   Assert.False(form.Office2007StartButton1.Enabled)
                   ' Enableall undoes each of these steps and also makes tab 1's page visible
                   ' again, not just its tab header.
                   DisableControl.Enableall()
                   Assert.All(tabs, Sub(t) Assert.True(t.Visible))
                   Assert.False(form.RibbonTabItem7.Visible)
                   Assert.True(form.RibbonTabItem1.Page.Visible)
               End Sub)
    End Sub
End Class

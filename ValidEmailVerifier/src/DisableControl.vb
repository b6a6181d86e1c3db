''' <summary>
''' Switches the main form's ribbon between two layouts. Disableall hides tabs 1 to 6, disables the
''' start button, and shows and selects tab 7. Enableall restores the opposite state and selects tab
''' 1. Each routine undoes the other, and both refresh the ribbon so the change repaints at once.
''' </summary>
Module DisableControl
    Sub Disableall()
        Form1.RibbonTabItem1.Visible = False
        Form1.RibbonTabItem2.Visible = False
        Form1.RibbonTabItem3.Visible = False
        Form1.RibbonTabItem4.Visible = False
        Form1.RibbonTabItem5.Visible = False
        Form1.RibbonTabItem6.Visible = False
        Form1.Office2007StartButton1.Enabled = False
        Form1.RibbonTabItem7.Visible = True
        Form1.RibbonTabItem7.Select()
        Form1.RibbonControl1.Refresh()
    End Sub
    Sub Enableall()
        Form1.RibbonTabItem1.Visible = True
        Form1.RibbonTabItem2.Visible = True
        Form1.RibbonTabItem3.Visible = True
        Form1.RibbonTabItem4.Visible = True
        Form1.RibbonTabItem5.Visible = True
        Form1.RibbonTabItem6.Visible = True
        Form1.RibbonTabItem7.Visible = False
        Form1.Office2007StartButton1.Enabled = True
        Form1.RibbonTabItem1.Select()
        Form1.RibbonControl1.Refresh()
    End Sub


End Module

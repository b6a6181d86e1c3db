<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.RibbonControl1 = New DevComponents.DotNetBar.RibbonControl
        Me.RibbonTabItem1 = New DevComponents.DotNetBar.RibbonTabItem
        Me.RibbonTabItem2 = New DevComponents.DotNetBar.RibbonTabItem
        Me.RibbonTabItem3 = New DevComponents.DotNetBar.RibbonTabItem
        Me.RibbonTabItem4 = New DevComponents.DotNetBar.RibbonTabItem
        Me.RibbonTabItem5 = New DevComponents.DotNetBar.RibbonTabItem
        Me.RibbonTabItem6 = New DevComponents.DotNetBar.RibbonTabItem
        Me.RibbonTabItem7 = New DevComponents.DotNetBar.RibbonTabItem
        Me.ButtonItem1 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem2 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem3 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem4 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem5 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem6 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem7 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem8 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem9 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem10 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem11 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem12 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem14 = New DevComponents.DotNetBar.ButtonItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.Office2007StartButton1 = New DevComponents.DotNetBar.Office2007StartButton
        Me.AdvTree1 = New DevComponents.AdvTree.AdvTree
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.labelcurrent = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar
        Me.ProgressBar3 = New System.Windows.Forms.ProgressBar
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.SuspendLayout()
        '
        'Ribbon tabs and their buttons
        '
        Me.RibbonTabItem1.Text = "Import"
        Me.RibbonTabItem1.Page.Items.AddRange(New ToolStripItem() {Me.ButtonItem1, Me.ButtonItem2, Me.ButtonItem3})
        Me.RibbonTabItem2.Text = "Verify"
        Me.RibbonTabItem2.Page.Items.AddRange(New ToolStripItem() {Me.ButtonItem4})
        Me.RibbonTabItem3.Text = "Delete"
        Me.RibbonTabItem3.Page.Items.AddRange(New ToolStripItem() {Me.ButtonItem5, Me.ButtonItem6})
        Me.RibbonTabItem4.Text = "Save"
        Me.RibbonTabItem4.Page.Items.AddRange(New ToolStripItem() {Me.ButtonItem7, Me.ButtonItem8, Me.ButtonItem9})
        Me.RibbonTabItem5.Text = "Theme"
        Me.RibbonTabItem5.Page.Items.AddRange(New ToolStripItem() {Me.ButtonItem10})
        Me.RibbonTabItem6.Text = "Help"
        Me.RibbonTabItem6.Page.Items.AddRange(New ToolStripItem() {Me.ButtonItem11})
        Me.RibbonTabItem7.Text = "Verification"
        Me.RibbonTabItem7.Page.Items.AddRange(New ToolStripItem() {Me.ButtonItem12})
        Me.RibbonTabItem7.Visible = False
        Me.ButtonItem1.Text = "Import/Export Wizard"
        Me.ButtonItem2.Text = "Paste"
        Me.ButtonItem3.Text = "Saved Projects"
        Me.ButtonItem4.Text = "Verify"
        Me.ButtonItem5.Text = "Delete Valid"
        Me.ButtonItem6.Text = "Delete Invalid"
        Me.ButtonItem7.Text = "Save as Text"
        Me.ButtonItem8.Text = "Save as CSV"
        Me.ButtonItem9.Text = "Save as Excel"
        Me.ButtonItem10.Text = "Theme"
        Me.ButtonItem11.Text = "About"
        Me.ButtonItem12.Text = "Cancel"
        Me.ButtonItem14.Text = "Status: Idle"
        '
        'RibbonControl1
        '
        Me.RibbonControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RibbonControl1.Name = "RibbonControl1"
        Me.RibbonControl1.Size = New System.Drawing.Size(800, 70)
        Me.RibbonControl1.AddTab(Me.RibbonTabItem1)
        Me.RibbonControl1.AddTab(Me.RibbonTabItem2)
        Me.RibbonControl1.AddTab(Me.RibbonTabItem3)
        Me.RibbonControl1.AddTab(Me.RibbonTabItem4)
        Me.RibbonControl1.AddTab(Me.RibbonTabItem5)
        Me.RibbonControl1.AddTab(Me.RibbonTabItem6)
        Me.RibbonControl1.AddTab(Me.RibbonTabItem7)
        '
        'ToolStrip1
        '
        Me.Office2007StartButton1.Text = "Recent Files"
        Me.ToolStrip1.Items.Add(Me.Office2007StartButton1)
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Top
        '
        'AdvTree1
        '
        Me.AdvTree1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AdvTree1.Name = "AdvTree1"
        Me.AdvTree1.Columns.Add("Email Address", 220)
        Me.AdvTree1.Columns.Add("Domain", 140)
        Me.AdvTree1.Columns.Add("Probable Name", 120)
        Me.AdvTree1.Columns.Add("Status", 70)
        Me.AdvTree1.Columns.Add("Detail", 200)
        Me.AdvTree1.Columns.Add("Verified Upon", 100)
        '
        'Panel1: totals and their bars
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Size = New System.Drawing.Size(800, 56)
        Me.labelcurrent.Location = New System.Drawing.Point(8, 6)
        Me.labelcurrent.Size = New System.Drawing.Size(160, 20)
        Me.labelcurrent.Text = "Current: 0"
        Me.Label1.Location = New System.Drawing.Point(180, 6)
        Me.Label1.Size = New System.Drawing.Size(190, 20)
        Me.Label1.Text = "Valid Addresses: 0"
        Me.Label2.Location = New System.Drawing.Point(380, 6)
        Me.Label2.Size = New System.Drawing.Size(190, 20)
        Me.Label2.Text = "Bad Addresses: 0"
        Me.Label3.Location = New System.Drawing.Point(580, 6)
        Me.Label3.Size = New System.Drawing.Size(190, 20)
        Me.Label3.Text = "Looks Valid: 0"
        Me.ProgressBar1.Location = New System.Drawing.Point(180, 28)
        Me.ProgressBar1.Size = New System.Drawing.Size(190, 18)
        Me.ProgressBar2.Location = New System.Drawing.Point(380, 28)
        Me.ProgressBar2.Size = New System.Drawing.Size(190, 18)
        Me.ProgressBar3.Location = New System.Drawing.Point(580, 28)
        Me.ProgressBar3.Size = New System.Drawing.Size(190, 18)
        Me.Panel1.Controls.AddRange(New Control() {Me.labelcurrent, Me.Label1, Me.Label2, Me.Label3, Me.ProgressBar1, Me.ProgressBar2, Me.ProgressBar3})
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New ToolStripItem() {Me.ButtonItem14, Me.ToolStripProgressBar1})
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.AdvTree1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.RibbonControl1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "Form1"
        Me.Text = "Valid Email Verifier"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RibbonControl1 As DevComponents.DotNetBar.RibbonControl
    Friend WithEvents RibbonTabItem1 As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents RibbonTabItem2 As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents RibbonTabItem3 As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents RibbonTabItem4 As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents RibbonTabItem5 As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents RibbonTabItem6 As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents RibbonTabItem7 As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents ButtonItem1 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem2 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem3 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem4 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem5 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem6 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem7 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem8 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem9 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem10 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem11 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem12 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem14 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents Office2007StartButton1 As DevComponents.DotNetBar.Office2007StartButton
    Friend WithEvents AdvTree1 As DevComponents.AdvTree.AdvTree
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents labelcurrent As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar3 As System.Windows.Forms.ProgressBar
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
End Class

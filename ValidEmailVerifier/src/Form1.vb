Imports DevComponents.AdvTree

''' <summary>
''' The main window: the address list, the ribbon that starts each job, the totals and the status.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' SaveOption sets this to 1 on OK and 0 on Cancel.
    ''' </summary>
    Public Saveoptionvalue As Integer
    ''' <summary>
    ''' ButtonItem4 clears this before each verification run and ButtonItem12 sets it, so a stop
    ''' from an earlier run does not carry over to the next.
    ''' </summary>
    Public cancelflag As Boolean
    Public Delegate Sub UpdateClassDelegate(ByVal ind As Integer, ByVal result As String)

    ''' <summary>
    ''' Counting at load makes the labels show zero totals before any list is opened.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        RibbonTabItem1.Select()
        Calculatetotal()
    End Sub

    Public Sub Openfromtextfile(ByVal filename As String)
        Dim openfile As New OpenFileOperation
        openfile.Openfileinback(filename, AdvTree1)
    End Sub

    ''' <summary>
    ''' Pulls every address out of free text into AdvTree1; the tests show "No email ID found." when
    ''' there is none.
    ''' </summary>
    Public Sub Extractfromtextfile(ByVal filename As String)
        Dim extract As New ExtractFunction
        extract.Startextraction(filename, AdvTree1)
    End Sub

    ''' <summary>A CSV file is read as text: every address in it is extracted.</summary>
    Public Sub Importcsvfile(ByVal filename As String)
        Extractfromtextfile(filename)
    End Sub

    Public Sub Importexcelfromfile(ByVal filename As String)
        Dim openfile As New OpenFileOperation
        openfile.Openfilefromdata(filename, AdvTree1)
    End Sub

    ''' <summary>
    ''' Only the nodes are cleared; the labels keep their old counts until Calculatetotal runs.
    ''' </summary>
    Public Sub Newdeleteall()
        AdvTree1.Nodes.Clear()
    End Sub

    ''' <summary>Counts the list and its checked results into the labels.</summary>
    Public Sub Calculatetotal()
        ' Each node's DataKeyString holds its result. Only "Valid", "Invalid" and "Unsuccessful"
        ' reach a label; every other key, including none, counts only in the total. For keys
        ' Valid, Unsuccessful and none: Total 3, Valid 1, Bad 0, Looks Valid 1.
        Dim results = AdvTree1.Nodes.Cast(Of Node).Select(Function(n) n.DataKeyString).ToList()
        labelcurrent.Text = "Total: " & results.Count
        Label1.Text = "Valid Addresses: " & results.Where(Function(k) k = "Valid").Count()
        Label2.Text = "Bad Addresses: " & results.Where(Function(k) k = "Invalid").Count()
        ' Unsuccessful tests are reported under Looks Valid.
        Label3.Text = "Looks Valid: " & results.Where(Function(k) k = "Unsuccessful").Count()
    End Sub

    ''' <summary>Keeps the file in the recent files of the start button; a click opens it again.</summary>
    Public Sub Addtomrf(ByVal filename As String)
        ' A file whose path already matches an item's text exactly is not added again, so
        ' reopening a file keeps a single menu entry.
        For Each item As ToolStripItem In Office2007StartButton1.DropDownItems
            If item.Text = filename Then Exit Sub
        Next
        ' The handler captures filename, then reopens that file and recounts the labels.
        Office2007StartButton1.DropDownItems.Add(filename, Nothing, Sub()
                                                                       Openfromtextfile(filename)
                                                                       Calculatetotal()
                                                                   End Sub)
    End Sub

    Public Sub showfreeversionnotification()
        ' Yes opens the order page in the default browser with the stored order id appended; No
        ' does nothing.
        If MsgBox("Valid Email Verifier Free Edition verified only the first 20 email IDs of the list. Get the Valid Email Verifier Full Version to verify the whole list. Do you want to upgrade to Valid Email Verifier Full Version?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            System.Diagnostics.Process.Start("http://www.vendor-shop.example/BuyNow.aspx" & My.Settings.orderid)
        End If
    End Sub

    Private Sub ButtonItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItem1.Click
        Wizard.ShowDialog(Me)
    End Sub

    Private Sub ButtonItem2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItem2.Click
        Dim extract As New ExtractFunction
        ' Clipboard text goes through the same extraction as a text file, and the labels are
        ' recounted afterwards.
        extract.Startextraction(GetClipboardText(), AdvTree1, 1)
        Calculatetotal()
    End Sub

    Private Sub ButtonItem3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItem3.Click
        SavedList.ShowDialog(Me)
    End Sub

    Private Sub ButtonItem4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItem4.Click
        cancelflag = False
        ' The license check picks the paid verifier, given the service URL setting, or the free
        ' one.
        If CheckLicense.Checklicense() Then
            Dim paid As New Verify100Paid
            paid.startverify100(My.Settings.verifyserviceurl)
        Else
            Dim free As New Verify100Free
            free.startverify100()
        End If
    End Sub

    Private Sub ButtonItem5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItem5.Click
        ' Each delete is followed by a recount so the labels match the remaining rows.
        DeleteItem.Deletevalid()
        Calculatetotal()
    End Sub

    Private Sub ButtonItem6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItem6.Click
        DeleteItem.Deleteinvalid()
        Calculatetotal()
    End Sub

    Private Sub ButtonItem7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItem7.Click
        SaveOperation.Savetext()
    End Sub

    Private Sub ButtonItem8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItem8.Click
        SaveOperation.Savecsv()
    End Sub

    Private Sub ButtonItem9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItem9.Click
        SaveOperation.Saveexcel()
    End Sub

    Private Sub ButtonItem10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItem10.Click
        ThemeForm.ShowDialog(Me)
    End Sub

    Private Sub ButtonItem11_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItem11.Click
        AboutBox1.ShowDialog(Me)
    End Sub

    Private Sub ButtonItem12_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonItem12.Click
        ' This only sets the flag.
        cancelflag = True
    End Sub
End Class

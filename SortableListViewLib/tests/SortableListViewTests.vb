Imports System.IO
Imports SortableListViewLib
Imports Xunit

''' <summary>
''' The tests drive the sortable list through header clicks, column moves, Sort calls, row adding,
''' row marks and the save helpers, and they check row order, header images and the files written.
''' </summary>
Public Class SortableListViewTests

    ' Raises the header click and column reorder as the list's own handlers receive them.
    Private Class ClickableList
        Inherits SortableListView
        ''' <summary>
        ''' OnColumnClick is protected, so this calls it directly to sort the way a mouse click on
        ''' the header would.
        ''' </summary>
        Public Sub ClickHeader(ByVal column As Integer)
            OnColumnClick(New ColumnClickEventArgs(column))
        End Sub
        ''' <summary>
        ''' Columns(oldIndex) is passed as the moved header, which is what the event carries when a
        ''' header is dragged.
        ''' </summary>
        Public Sub MoveColumn(ByVal oldIndex As Integer, ByVal newIndex As Integer)
            OnColumnReordered(New ColumnReorderedEventArgs(oldIndex, newIndex, Columns(oldIndex)))
        End Sub
    End Class

    ''' <summary>
    ''' Builds a six-column Details list and splits each row string at "|" into item text and
    ''' subitems; "c|x" gives text "c" and subitem "x". A row with fewer pieces has no later
    ''' subitems.
    ''' </summary>
    Private Shared Function NewList(ByVal ParamArray rows As String()) As ClickableList
        Dim list As New ClickableList With {.View = View.Details}
        For Each header As String In {"Email", "Domain", "Name", "Status", "Detail", "Stage"}
            list.Columns.Add(header)
        Next
        For Each row As String In rows
            list.Items.Add(New ListViewItem(row.Split("|"c)))
        Next
        ' Mono's ListView sorts and selects only once its window exists.
        list.Handle.ToInt64()
        Return list
    End Function

    ''' <summary>
    ''' Joins one column's texts with spaces, in the list's current row order, so an order check is
    ''' a single string compare; column 0 is the item text.
    ''' </summary>
    Private Shared Function Texts(ByVal list As ListView, Optional ByVal column As Integer = 0) As String
        Return String.Join(" ", list.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(column).Text))
    End Function

    ''' <summary>
    ''' The GUID prefix keeps each test's file or folder name apart in the shared temp folder.
    ''' </summary>
    Private Shared Function TempFile(ByVal name As String) As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & name)
    End Function

    <Fact>
    Public Sub HeaderClickSortsByThatColumnAndSecondClickReverses()
        Dim list = NewList("c|x", "a|z", "b|y")
        list.SortStyle = SortableListView.SortStyles.SortSelectedColumn
        list.ClickHeader(1)
        Assert.Equal("x y z", Texts(list, 1))
        Assert.Equal("sortAscending.bmp", list.Columns(1).ImageKey)
        list.ClickHeader(1)
        Assert.Equal("z y x", Texts(list, 1))
        Assert.Equal("sortDescending.bmp", list.Columns(1).ImageKey)
        list.ClickHeader(0)
        Assert.Equal("c b a", Texts(list))
        Assert.Equal("", list.Columns(1).ImageKey)
    End Sub

    <Fact>
    Public Sub AllColumnsSortFollowsDisplayOrderAndReorder()
        Dim list = NewList("a|2", "b|1", "a|1")
        list.SortStyle = SortableListView.SortStyles.SortAllColumns
        list.Sorting = SortOrder.Ascending
        list.Sort()
        Assert.Equal("a|1 a|2 b|1", String.Join(" ", list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "|" & i.SubItems(1).Text)))
        ' Moving the domain column to the front makes it the first key.
        list.MoveColumn(1, 0)
        Assert.Equal("a|1 b|1 a|2", String.Join(" ", list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "|" & i.SubItems(1).Text)))
    End Sub

    <Fact>
    Public Sub RightAlignedColumnsCompareAsPaddedNumbersAndMissingSubitemsAsEmpty()
        ' The right-aligned column compares as padded numbers, so 7 sorts before 12 (as text, "12"
        ' would come first). Row r3 has no subitem 1 and compares as empty, which puts it first:
        ' r3 r2 r1.
        Dim list = NewList("r1|12", "r2|7", "r3")
        list.Columns(1).TextAlign = HorizontalAlignment.Right
        list.SortStyle = SortableListView.SortStyles.SortSelectedColumn
        list.ClickHeader(1)
        Assert.Equal("r3 r2 r1", Texts(list))
        ' Column 0 is "a" in every row, so SortAllColumns falls through to the right-aligned
        ' column 1 and orders it numerically as 7 9 12.
        Dim tied = NewList("a|12", "a|7", "a|9")
        tied.Columns(1).TextAlign = HorizontalAlignment.Right
        tied.Sorting = SortOrder.Ascending
        tied.SortStyle = SortableListView.SortStyles.SortAllColumns
        tied.Sort()
        Assert.Equal("7 9 12", Texts(tied, 1))
    End Sub

    <Fact>
    Public Sub FixedColumnStylesSortTheirColumnAndIgnoreHeaderClicks()
        ' In ascending order, style 2 gives a b c, which is column 0's order. Style 3 gives c b a,
        ' which follows column 1's d1 d2 d3. Style 4 orders column 3's texts alphabetically.
        Dim list = NewList("b|d2|n|Valid", "a|d3|n|Invalid", "c|d1|n|Bad")
        list.Sorting = SortOrder.Ascending
        list.SortStyle = SortableListView.SortStyles.sortselectedcolumn2
        list.Sort()
        Assert.Equal("a b c", Texts(list))
        list.SortStyle = SortableListView.SortStyles.sortselectedcolumn3
        list.Sort()
        Assert.Equal("c b a", Texts(list))
        list.SortStyle = SortableListView.SortStyles.sortselectedcolumn4
        list.Sort()
        Assert.Equal("Bad Invalid Valid", Texts(list, 3))
        ' Under a fixed-column style, a header click changes neither the order nor the header
        ' image.
        list.ClickHeader(0)
        Assert.Equal("Bad Invalid Valid", Texts(list, 3))
        Assert.Equal("", list.Columns(0).ImageKey)
    End Sub

    <Fact>
    Public Sub AddallAddsOneRowPerCommaPieceWithDomainAndName()
        Dim list As New SortableListView
        list.addall(" john@example.com ,nobody,")
        Assert.Equal(3, list.Items.Count)
        Assert.Equal({"john@example.com", "example.com", "john"}, list.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
        Assert.Equal({"nobody", "Can't retrieve", "Can't retrieve"}, list.Items(1).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
        Assert.Equal("", list.Items(2).Text)
        ' In a sorted list each new row keeps its own domain and name.
        Dim sorted = NewList()
        sorted.SortStyle = SortableListView.SortStyles.SortSelectedColumn
        ' The click leaves the list sorted ascending on column 0, so the new rows land as a, b, c
        ' rather than in the c, a, b order they were given.
        sorted.ClickHeader(0)
        sorted.addall("c@z.com,a@y.com,b@x.com")
        Assert.Equal("a@y.com|y.com|a b@x.com|x.com|b c@z.com|z.com|c", String.Join(" ", sorted.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text)))))
    End Sub

    <Fact>
    Public Sub MarkMethodsSetStatusColourDetailAndStage()
        ' Columns 3 to 5 hold status, detail and stage. markvalid writes Valid with an empty
        ' detail and "Verify Syntax". addvalidmxemail and addtestunsuccessful both write Valid,
        ' the server and "Verify Email", and differ only in colour (green or blue). addinvalidmx
        ' writes Invalid, "Can't Retrieve" and "Verify Domain" in red.
        Dim list As New SortableListView
        list.addall("a@x.com,b@x.com,c@x.com,d@x.com")
        list.markvalid(0)
        list.addvalidmxemail(1, "mx1")
        list.addtestunsuccessful(2, "mx2")
        list.addinvalidmx(3)
        ' row(i) joins the subitems from index 3 onward with "|".
        Dim row = Function(i As Integer) String.Join("|", list.Items(i).SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(3).Select(Function(s) s.Text))
        Assert.Equal("Valid||Verify Syntax", row(0))
        Assert.Equal("Valid|mx1|Verify Email", row(1))
        Assert.Equal("Valid|mx2|Verify Email", row(2))
        Assert.Equal("Invalid|Can't Retrieve|Verify Domain", row(3))
        Assert.Equal({Color.DarkGreen, Color.DarkGreen, Color.Blue, Color.Red}, list.Items.Cast(Of ListViewItem).Select(Function(i) i.ForeColor))
        ' markinvalid changes only the status and keeps the empty detail and stage that markvalid
        ' left.
        list.markinvalid(0)
        Assert.Equal("Invalid||Verify Syntax", row(0))
    End Sub

    ' Rows: valid (green), invalid (red), looks valid (blue "Valid"), blue "Invalid", untested.
    Private Shared Function MarkedList() As SortableListView
        Dim list As New SortableListView
        list.addall("v@x.com,i@x.com,l@x.com,b@x.com,u@x.com")
        list.addvalidmxemail(0, "mx")
        list.addinvalidverification(1, "mx")
        list.addtestunsuccessful(2, "mx")
        list.addtestunsuccessful1(3, "mx")
        list.Handle.ToInt64()
        Return list
    End Function

    <Fact>
    Public Sub TextAndExcelSaveTakeEachGroupByStatusAndColour()
        Dim list = MarkedList()
        Dim file = TempFile(".txt")
        ' Both saves run through the same Action, so every expectation below holds for the text
        ' save and the Excel save alike.
        For Each save As Action(Of String, Boolean, Boolean, Boolean, Boolean) In {New Action(Of String, Boolean, Boolean, Boolean, Boolean)(AddressOf list.savevalidastext), AddressOf list.savevalidasexcel}
            save(file, True, False, False, False)
            Assert.Equal({"v@x.com"}, IO.File.ReadAllLines(file))
            save(file, False, True, False, False)
            Assert.Equal({"i@x.com", "b@x.com"}, IO.File.ReadAllLines(file))
            save(file, False, False, True, False)
            Assert.Equal({"l@x.com", "b@x.com"}, IO.File.ReadAllLines(file))
            save(file, False, False, False, True)
            Assert.Equal({"u@x.com"}, IO.File.ReadAllLines(file))
            save(file, False, True, True, False)
            Assert.Equal({"i@x.com", "l@x.com", "b@x.com", "b@x.com"}, IO.File.ReadAllLines(file))
        Next
    End Sub

    <Fact>
    Public Sub CsvHtmlAndRtfWriteGroupTexts()
        Dim list = MarkedList()
        Dim file = TempFile(".csv")
        list.savevalidascsv(file, True, False, True, True)
        Assert.Equal({"Email Address,Domain,Probable Name,Result,Verified Upon",
                      "v@x.com,x.com,v,Valid,mx,Verify Email",
                      "l@x.com,x.com,l,Looks Valid,mx,Verify Email",
                      "b@x.com,x.com,b,Looks Valid,mx,Verify Email",
                      "u@x.com,x.com,u,Not Tested"}, IO.File.ReadAllLines(file))
        ' With only the invalid and untested flags, rows end in a cell holding the group label and
        ' the green row is left out.
        list.savevalidashtml(file, False, True, False, True)
        Dim html = IO.File.ReadAllText(file)
        Assert.Contains("i</TD><TD>Invalid</TD></TR>", html)
        Assert.Contains("u</TD><TD>Not Tested</TD></TR>", html)
        Assert.DoesNotContain("v@x.com", html)
        ' Every LF becomes CRLF, then the CR CRLF that an existing CRLF turns into collapses back,
        ' so the ending check holds whichever newline the writer used.
        Assert.EndsWith("</TABLE></BODY></HTML>" & vbCrLf, html.Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf))
        list.savevalidasrtf(file, True, False, False, True)
        Dim rtf = IO.File.ReadAllText(file)
        Assert.StartsWith("{\rtf1", rtf)
        Assert.Contains("v@x.com\cell", rtf)
        Assert.Contains("Not Tested\cell", rtf)
        Assert.DoesNotContain("i@x.com", rtf)
    End Sub

    <Fact>
    Public Sub ProjectFileHelpersMakeTheFolderAndWriteLines()
        ' savetofile creates the missing nested folders and writes one address per line.
        ' createsavetofilevalue makes an empty file, and each insertvalue call appends one line to
        ' it.
        Dim list As New SortableListView
        list.addall("a@x.com,b@x.com")
        Dim folder = TempFile("project")
        list.savetofile(folder & "\Saved Project\list.txt")
        Assert.Equal({"a@x.com", "b@x.com"}, IO.File.ReadAllLines(folder & "\Saved Project\list.txt"))
        Dim valuefile = folder & "\Saved Project\Value\listvalue.txt"
        list.createsavetofilevalue(valuefile)
        Assert.Equal(0, New IO.FileInfo(valuefile).Length)
        list.insertvalue(valuefile, "1")
        list.insertvalue(valuefile, "2")
        Assert.Equal({"1", "2"}, IO.File.ReadAllLines(valuefile))
    End Sub

    <Fact>
    Public Sub DeleteSelectedRemovesSelectionAndReturnselectedListsValid()
        Dim list = MarkedList()
        list.Items(0).Selected = True
        list.Items(4).Selected = True
        list.deleteselected()
        Assert.Equal("i@x.com l@x.com b@x.com", Texts(list))
        Assert.Equal(vbCrLf & "l@x.com", list.returnselected())
        Assert.Equal("", New SortableListView().returnselected())
    End Sub
End Class

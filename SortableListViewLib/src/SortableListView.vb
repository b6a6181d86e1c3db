' Extends the standard ListView with switchable row sorting and with the row bookkeeping and file
' export of an email check list. Setting SortStyle installs one of the nested IComparer classes as
' ListViewItemSorter; each comparer reads the owning control back from the item and works from the
' ascending or descending value of Sorting. Each row is laid out by position: the item text is the
' address, subitems 1 and 2 hold domain and name from addall, and the mark and add methods fill
' subitem 3 with a status, 4 with a name and 5 with a stage label, and set the row's ForeColor.
' The save methods walk all rows and pick them by that status text and colour, so a row's subitem
' count and colour decide which files it reaches.
Imports System.IO

''' <summary>
''' Takes the toolbox icon from an embedded resource named tbxSortableListView, looked up next to
''' the SortableListView type.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(SortableListView), "tbxSortableListView")> _
Public Class SortableListView

#Region " Column Sorter classes "

    ''' <summary>
    ''' Orders rows by every column at once, in the order the columns are currently displayed, by
    ''' building one key string per row.
    ''' </summary>
    Private Class AllColumnSorter
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim itemx As ListViewItem = CType(x, ListViewItem)
            Dim itemy As ListViewItem = CType(y, ListViewItem)

            ' Ascending order uses the key comparison as is; any other Sorting value, including
            ' None, negates it to reverse the order.
            If itemx.ListView.Sorting = SortOrder.Ascending Then
                Return String.Compare(ItemString(itemx), ItemString(itemy))
            Else
                Return -String.Compare(ItemString(itemx), ItemString(itemy))
            End If
        End Function

        ''' <summary>
        ''' Builds the key from m_SortSubitems, which maps display position to column index. Cells
        ''' are joined with a null character, so the next column only matters once two rows have
        ''' equal text up to that point.
        ''' </summary>
        Private Function ItemString(ByVal listview_item As ListViewItem) As String
            Dim list_view As SortableListView = CType(listview_item.ListView, SortableListView)

            ' The display-order map is built lazily on the first comparison; after that only
            ' OnColumnReordered rebuilds it.
            If list_view.m_SortSubitems Is Nothing Then
                list_view.SetSortSubitems()
            End If

            Dim num_cols As Integer = list_view.Columns.Count

            Dim sorting_substrings(num_cols - 1) As String
            For i As Integer = 0 To list_view.m_SortSubitems.Length - 1
                Dim item_num As Integer = list_view.m_SortSubitems(i)
                Dim str As String = ""

                ' A row with fewer subitems than the column index contributes an empty cell rather
                ' than throwing.
                If item_num < listview_item.SubItems.Count() Then
                    str = listview_item.SubItems(item_num).Text
                End If

                ' Right-aligned columns are padded on the left to 20 characters. For example, "7"
                ' and "12" become 19 and 18 spaces followed by the digits, so the shorter number
                ' sorts first, where plain text comparison would put "12" before "7".
                If list_view.Columns(item_num).TextAlign = HorizontalAlignment.Right Then
                    sorting_substrings(i) = str.PadLeft(20)
                Else
                    sorting_substrings(i) = str
                End If
            Next i

            Return String.Join(ControlChars.NullChar, sorting_substrings)
        End Function
    End Class

    ''' <summary>
    ''' Orders rows by the single column held in m_SelectedColumn, which OnColumnClick sets.
    ''' </summary>
    Private Class SelectedColumnSorter
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim itemx As ListViewItem = CType(x, ListViewItem)
            Dim itemy As ListViewItem = CType(y, ListViewItem)

            Dim list_view As SortableListView = CType(itemx.ListView, SortableListView)
            Dim idx As Integer = list_view.m_SelectedColumn
            ' With no column chosen yet (-1), every pair compares equal, so a sort leaves the
            ' relative order to the sort routine.
            If idx < 0 Then
                Return 0
            End If

            If itemx.ListView.Sorting = SortOrder.Ascending Then
                Return String.Compare(ItemString(itemx, idx), ItemString(itemy, idx))
            Else
                Return -String.Compare(ItemString(itemx, idx), ItemString(itemy, idx))
            End If
        End Function

        ''' <summary>
        ''' Returns the cell text of one column. A row too short to have that subitem yields an
        ''' empty string, and right-aligned columns get the same 20-character left padding as
        ''' AllColumnSorter.
        ''' </summary>
        Private Function ItemString(ByVal listview_item As ListViewItem, _
            ByVal idx As Integer) As String
            Dim list_view As SortableListView = CType(listview_item.ListView, SortableListView)

            Dim str As String = ""
            If idx <= listview_item.SubItems.Count - 1 Then
                str = listview_item.SubItems(idx).Text
            End If

            If list_view.Columns(idx).TextAlign = HorizontalAlignment.Right Then
                Return str.PadLeft(20)
            Else
                Return str
            End If
        End Function
    End Class

    ''' <summary>
    ''' Works like SelectedColumnSorter but always compares column 0, the item text, whatever column
    ''' was clicked.
    ''' </summary>
    Private Class AddressColumnSorter
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim itemx As ListViewItem = CType(x, ListViewItem)
            Dim itemy As ListViewItem = CType(y, ListViewItem)

            Dim list_view As SortableListView = CType(itemx.ListView, SortableListView)
            ' The index is fixed, so the guard below never returns early.
            Dim idx As Integer = 0
            If idx < 0 Then
                Return 0
            End If

            If itemx.ListView.Sorting = SortOrder.Ascending Then
                Return String.Compare(ItemString(itemx, idx), ItemString(itemy, idx))
            Else
                Return -String.Compare(ItemString(itemx, idx), ItemString(itemy, idx))
            End If
        End Function

        ''' <summary>
        ''' Same cell extraction as SelectedColumnSorter: short rows give an empty string,
        ''' right-aligned columns are padded to 20.
        ''' </summary>
        Private Function ItemString(ByVal listview_item As ListViewItem, _
            ByVal idx As Integer) As String
            Dim list_view As SortableListView = CType(listview_item.ListView, SortableListView)

            Dim str As String = ""
            If idx <= listview_item.SubItems.Count - 1 Then
                str = listview_item.SubItems(idx).Text
            End If

            If list_view.Columns(idx).TextAlign = HorizontalAlignment.Right Then
                Return str.PadLeft(20)
            Else
                Return str
            End If
        End Function
    End Class

    ''' <summary>
    ''' Works like SelectedColumnSorter but always compares column 1, the subitem that addall fills
    ''' from the text after the @.
    ''' </summary>
    Private Class DomainColumnSorter
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim itemx As ListViewItem = CType(x, ListViewItem)
            Dim itemy As ListViewItem = CType(y, ListViewItem)

            Dim list_view As SortableListView = CType(itemx.ListView, SortableListView)
            Dim idx As Integer = 1
            If idx < 0 Then
                Return 0
            End If

            If itemx.ListView.Sorting = SortOrder.Ascending Then
                Return String.Compare(ItemString(itemx, idx), ItemString(itemy, idx))
            Else
                Return -String.Compare(ItemString(itemx, idx), ItemString(itemy, idx))
            End If
        End Function

        ''' <summary>
        ''' Same cell extraction as the other single-column sorters, here always reading index 1.
        ''' </summary>
        Private Function ItemString(ByVal listview_item As ListViewItem, _
            ByVal idx As Integer) As String
            Dim list_view As SortableListView = CType(listview_item.ListView, SortableListView)

            Dim str As String = ""
            If idx <= listview_item.SubItems.Count - 1 Then
                str = listview_item.SubItems(idx).Text
            End If

            If list_view.Columns(idx).TextAlign = HorizontalAlignment.Right Then
                Return str.PadLeft(20)
            Else
                Return str
            End If
        End Function
    End Class

    ''' <summary>
    ''' Works like SelectedColumnSorter but always compares column 3, the status text that the mark
    ''' and add methods write.
    ''' </summary>
    Private Class StatusColumnSorter
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim itemx As ListViewItem = CType(x, ListViewItem)
            Dim itemy As ListViewItem = CType(y, ListViewItem)

            Dim list_view As SortableListView = CType(itemx.ListView, SortableListView)
            Dim idx As Integer = 3
            If idx < 0 Then
                Return 0
            End If

            If itemx.ListView.Sorting = SortOrder.Ascending Then
                Return String.Compare(ItemString(itemx, idx), ItemString(itemy, idx))
            Else
                Return -String.Compare(ItemString(itemx, idx), ItemString(itemy, idx))
            End If
        End Function

        ''' <summary>
        ''' Same cell extraction as the other single-column sorters, here always reading index 3.
        ''' </summary>
        Private Function ItemString(ByVal listview_item As ListViewItem, _
            ByVal idx As Integer) As String
            Dim list_view As SortableListView = CType(listview_item.ListView, SortableListView)

            Dim str As String = ""
            If idx <= listview_item.SubItems.Count - 1 Then
                str = listview_item.SubItems(idx).Text
            End If

            If list_view.Columns(idx).TextAlign = HorizontalAlignment.Right Then
                Return str.PadLeft(20)
            Else
                Return str
            End If
        End Function
    End Class

#End Region

#Region " SortableListView code "

    ''' <summary>
    ''' Each value maps to one comparer in the SortStyle setter. SortDefault removes the custom
    ''' comparer, and the last three values pin the sort to columns 0, 1 and 3 respectively.
    ''' </summary>
    Public Enum SortStyles
        SortDefault         ' Default sort
        SortAllColumns      ' Sort by all columns in display order
        SortSelectedColumn  ' Sort by the selected column
        sortselectedcolumn2
        sortselectedcolumn3
        sortselectedcolumn4
    End Enum

    ' The selected column for SortSelectedColumn mode.
    Private m_SelectedColumn As Integer = -1

    ' An array of column indexes for SortAllColumns mode.
    Private m_SortSubitems As Integer() = Nothing

    ' Set the sort array.
    Private Sub SetSortSubitems()
        ' The array has one slot per column, indexed by display position and holding the column's
        ' own index. For example, if columns 0, 1 and 2 have DisplayIndex 1, 2 and 0, the array
        ' becomes [2, 0, 1].
        ReDim m_SortSubitems(Columns.Count - 1)
        For i As Integer = 0 To Columns.Count - 1
            m_SortSubitems(Columns(i).DisplayIndex) = i
        Next
    End Sub

    ' The SortStyle property.
    Private m_SortStyle As SortStyles = SortStyles.SortDefault
    ''' <summary>
    ''' The setter first clears any arrow left by SortSelectedColumn mode, then swaps
    ''' ListViewItemSorter for a new comparer of the matching class.
    ''' </summary>
    Public Property SortStyle() As SortStyles
        Get
            Return m_SortStyle
        End Get
        Set(ByVal value As SortStyles)
            ' If we are unsorting, remove any previous sort arrow.
            If (m_SortStyle = SortStyles.SortSelectedColumn) AndAlso (m_SelectedColumn >= 0) Then
                ' Dropping the image key removes the arrow from the header. Resetting
                ' m_SelectedColumn means the next click in SortSelectedColumn mode starts fresh
                ' instead of toggling direction.
                Me.Columns(m_SelectedColumn).ImageKey = Nothing
                m_SelectedColumn = -1
            End If

            m_SortStyle = value
            Select Case m_SortStyle
                Case SortStyles.SortDefault
                    ' With no comparer set, the control falls back to its built-in ordering by
                    ' item text.
                    Me.ListViewItemSorter = Nothing

                Case SortStyles.SortAllColumns
                    Me.ListViewItemSorter = New AllColumnSorter()

                Case SortStyles.SortSelectedColumn
                    Me.ListViewItemSorter = New SelectedColumnSorter()
                Case SortStyles.sortselectedcolumn2
                    Me.ListViewItemSorter = New AddressColumnSorter()
                Case SortStyles.sortselectedcolumn3
                    Me.ListViewItemSorter = New DomainColumnSorter()
                Case SortStyles.sortselectedcolumn4
                    Me.ListViewItemSorter = New StatusColumnSorter()
            End Select
        End Set
    End Property

    ' If the column order changes, refresh the sort array.
    Protected Overrides Sub OnColumnReordered(ByVal e As System.Windows.Forms.ColumnReorderedEventArgs)
        ' The base call raises ColumnReordered first, so handlers can cancel the move. A cancelled
        ' move leaves the columns and the sort unchanged.
        MyBase.OnColumnReordered(e)
        If e.Cancel Then Exit Sub

        ' Update the sort array.
        SetSortSubitems()
        ' DisplayIndex values are not updated yet when this event runs. The map is therefore
        ' rebuilt from the old order, and the pending move is then applied by hand with the old
        ' and new positions.
        MoveArrayItem(m_SortSubitems, e.OldDisplayIndex, e.NewDisplayIndex)
        ' Re-sorts with the updated map, which only matters for AllColumnSorter, where display
        ' order sets key priority.
        Sort()
    End Sub

    ' Save the listview's valid rows and invalid rows into a text file
    Public Sub savevalidastext(ByVal filename As String, ByVal savevalid As Boolean, ByVal savebad As Boolean, ByVal savelooksvalid As Boolean, ByVal savetestunsuccessful As Boolean)

        Dim i As Integer
        Dim savetoit As IO.StreamWriter

        ' CreateText overwrites an existing file. One address is written per line.
        savetoit = IO.File.CreateText(filename)


        For i = 0 To Items.Count - 1
            ' Rows with more than three subitems have been marked with a status. Shorter rows have
            ' only what addall added and count as not tested.
            If Items(i).SubItems.Count > 3 Then
                ' Valid rows are written only when their text is also dark green. This excludes
                ' rows that addtestunsuccessful marks Valid but colours blue.
                If savevalid = True AndAlso Items(i).SubItems(3).Text = "Valid" AndAlso Items(i).ForeColor = Color.DarkGreen Then
                    savetoit.WriteLine(Items(i).Text)
                End If
                ' Invalid rows are matched by status text alone, whatever their colour.
                If savebad = True AndAlso Items(i).SubItems(3).Text = "Invalid" Then
                    savetoit.WriteLine(Items(i).Text)
                End If
                ' Blue marks the rows set by addtestunsuccessful and addtestunsuccessful1. A blue
                ' Invalid row matches both this check and the savebad check, so it is written once
                ' for each flag that is set.
                If savelooksvalid = True Then
                    If Items(i).ForeColor = Color.Blue Then
                        savetoit.WriteLine(Items(i).Text)
                    End If
                End If
            Else
                If savetestunsuccessful = True Then
                    savetoit.WriteLine(Items(i).Text)
                End If
            End If
        Next
        ' The writer is closed only after the last row, so an exception part-way through leaves
        ' the file open until the writer is collected.
        savetoit.Close()
        savetoit = Nothing

    End Sub

    ' Save the listview's valid rows and invalid rows into a rich text format file
    Public Sub savevalidasrtf(ByVal filename As String, ByVal savevalid As Boolean, ByVal savebad As Boolean, ByVal savelooksvalid As Boolean, ByVal savetestunsuccessful As Boolean)

        ' Writes a four-column RTF table with a bold centred title, a header row and one row for
        ' each matching row, using the same filters as savevalidastext.
        Dim savetoit As IO.StreamWriter
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim columnnumber As Integer
        Dim rowcount As Integer

        savetoit = IO.File.CreateText(filename)

        ' Fixed at four to match the four header cells written below. Each \cellx line gives one
        ' cell's right edge.
        columnnumber = 4

        rowcount = Items.Count
        ' Add the columns.
        savetoit.WriteLine("{\rtf1")
        savetoit.WriteLine("\qc")
        savetoit.WriteLine("\b Valid Email List \b0")
        savetoit.WriteLine("\par")
        savetoit.WriteLine("\par")
        ' Row definition: \trowd starts a new row format and \trautofit1 asks the reader to size
        ' columns to their content.
        savetoit.WriteLine("\trowd\trautofit1\intbl")
        k = 1
        ' Emits \cellx1 to \cellx4, right edges of 1 to 4 twips, so the actual widths depend on
        ' the autofit request above.
        For i = 1 To columnnumber
            savetoit.WriteLine("\cellx" + CStr(k))
            k += 1
        Next
        savetoit.WriteLine("{")

        savetoit.WriteLine("Email Address\cell ")
        savetoit.WriteLine("Domain Name\cell ")
        savetoit.WriteLine("Probable Names\cell ")
        savetoit.WriteLine("Status\cell ")
        savetoit.WriteLine("}")
        ' The row definition is repeated inside the group that ends with \row, and the same
        ' pattern closes every row written below.
        savetoit.WriteLine("{")
        savetoit.WriteLine("\trowd\trautofit1\intbl")
        k = 1
        For i = 1 To columnnumber
            savetoit.WriteLine("\cellx" + CStr(k))
            k += 1
        Next
        savetoit.WriteLine("\row }")

        ' Add the rows.
        For j = 1 To rowcount

            ' Items are read with j - 1 because the loop counts from 1 up to the item count.
            If Items(j - 1).SubItems.Count > 3 Then

                ' Same selection as the text export: a dark green Valid row, an Invalid row in any
                ' colour, or a blue row in any status.
                If savevalid = True AndAlso Items(j - 1).SubItems(3).Text = "Valid" AndAlso Items(j - 1).ForeColor = Color.DarkGreen Then
                    savetoit.WriteLine("\trowd\trautofit1\intbl")
                    k = 1
                    For i = 1 To columnnumber
                        savetoit.WriteLine("\cellx" + CStr(k))
                        k += 1
                    Next
                    savetoit.WriteLine("{")
                    savetoit.WriteLine(Items(j - 1).Text + "\cell ")
                    savetoit.WriteLine(Items(j - 1).SubItems(1).Text + "\cell ")
                    savetoit.WriteLine(Items(j - 1).SubItems(2).Text + "\cell ")
                    savetoit.WriteLine(Items(j - 1).SubItems(3).Text + "\cell ")
                    savetoit.WriteLine("}")
                    savetoit.WriteLine("{")
                    savetoit.WriteLine("\trowd\trautofit1\intbl")
                    k = 1
                    For i = 1 To columnnumber
                        savetoit.WriteLine("\cellx" + CStr(k))
                        k += 1
                    Next
                    savetoit.WriteLine("\row }")

                End If
                If savebad = True AndAlso Items(j - 1).SubItems(3).Text = "Invalid" Then
                    savetoit.WriteLine("\trowd\trautofit1\intbl")
                    k = 1
                    For i = 1 To columnnumber
                        savetoit.WriteLine("\cellx" + CStr(k))
                        k += 1
                    Next
                    savetoit.WriteLine("{")
                    savetoit.WriteLine(Items(j - 1).Text + "\cell ")
                    savetoit.WriteLine(Items(j - 1).SubItems(1).Text + "\cell ")
                    savetoit.WriteLine(Items(j - 1).SubItems(2).Text + "\cell ")
                    savetoit.WriteLine(Items(j - 1).SubItems(3).Text + "\cell ")
                    savetoit.WriteLine("}")
                    savetoit.WriteLine("{")
                    savetoit.WriteLine("\trowd\trautofit1\intbl")
                    k = 1
                    For i = 1 To columnnumber
                        savetoit.WriteLine("\cellx" + CStr(k))
                        k += 1
                    Next
                    savetoit.WriteLine("\row }")
                End If
                If savelooksvalid = True Then
                    If Items(j - 1).ForeColor = Color.Blue Then
                        savetoit.WriteLine("\trowd\trautofit1\intbl")
                        k = 1
                        For i = 1 To columnnumber
                            savetoit.WriteLine("\cellx" + CStr(k))
                            k += 1
                        Next
                        savetoit.WriteLine("{")
                        savetoit.WriteLine(Items(j - 1).Text + "\cell ")
                        savetoit.WriteLine(Items(j - 1).SubItems(1).Text + "\cell ")
                        savetoit.WriteLine(Items(j - 1).SubItems(2).Text + "\cell ")
                        savetoit.WriteLine(Items(j - 1).SubItems(3).Text + "\cell ")
                        savetoit.WriteLine("}")
                        savetoit.WriteLine("{")
                        savetoit.WriteLine("\trowd\trautofit1\intbl")
                        k = 1
                        For i = 1 To columnnumber
                            savetoit.WriteLine("\cellx" + CStr(k))
                            k += 1
                        Next
                        savetoit.WriteLine("\row }")
                    End If
                End If
            Else
                ' Untested rows are written with the label Not Tested in place of a status. This
                ' still reads subitems 1 and 2, which addall always adds.
                If savetestunsuccessful = True Then
                    savetoit.WriteLine("\trowd\trautofit1\intbl")
                    k = 1
                    For i = 1 To columnnumber
                        savetoit.WriteLine("\cellx" + CStr(k))
                        k += 1
                    Next
                    savetoit.WriteLine("{")
                    savetoit.WriteLine(Items(j - 1).Text + "\cell ")
                    savetoit.WriteLine(Items(j - 1).SubItems(1).Text + "\cell ")
                    savetoit.WriteLine(Items(j - 1).SubItems(2).Text + "\cell ")
                    savetoit.WriteLine("Not Tested" + "\cell ")
                    savetoit.WriteLine("}")
                    savetoit.WriteLine("{")
                    savetoit.WriteLine("\trowd\trautofit1\intbl")
                    k = 1
                    For i = 1 To columnnumber
                        savetoit.WriteLine("\cellx" + CStr(k))
                        k += 1
                    Next
                    savetoit.WriteLine("\row }")
                End If

            End If

        Next j

        ' Closes the outer group opened by {\rtf1 at the start of the document.
        savetoit.WriteLine("}")

        ' Close up the file
        savetoit.Close()
        savetoit.Dispose()

    End Sub

    ''' <summary>
    ''' Writes the same plain list as savevalidastext, one address per line with the same filters,
    ''' whatever extension the file name carries.
    ''' </summary>
    Public Sub savevalidasexcel(ByVal filename As String, ByVal savevalid As Boolean, ByVal savebad As Boolean, ByVal savelooksvalid As Boolean, ByVal savetestunsuccessful As Boolean)

        Dim i As Integer
        Dim savetoit As IO.StreamWriter

        savetoit = IO.File.CreateText(filename)


        ' Untested rows are those with three or fewer subitems, and savetestunsuccessful alone
        ' decides whether they are written.
        For i = 0 To Items.Count - 1
            If Items(i).SubItems.Count > 3 Then
                If savevalid = True AndAlso Items(i).SubItems(3).Text = "Valid" AndAlso Items(i).ForeColor = Color.DarkGreen Then
                    savetoit.WriteLine(Items(i).Text)
                End If
                If savebad = True AndAlso Items(i).SubItems(3).Text = "Invalid" Then
                    savetoit.WriteLine(Items(i).Text)
                End If
                If savelooksvalid = True Then
                    If Items(i).ForeColor = Color.Blue Then
                        savetoit.WriteLine(Items(i).Text)
                    End If
                End If
            Else
                If savetestunsuccessful = True Then
                    savetoit.WriteLine(Items(i).Text)
                End If
            End If
        Next
        savetoit.Close()
        savetoit = Nothing

    End Sub

    ' Save the first column of every row to a flat text file
    Public Sub savetofile(ByVal savefilename As String)

        Dim i As Integer
        Dim createfilepath As String = savefilename

        ' Keeps everything before the last backslash as the folder. The name must contain a
        ' backslash, or Substring gets a length of -1 and throws.
        createfilepath = createfilepath.Substring(0, createfilepath.LastIndexOf("\"))

        ' When Dir returns nothing for that path, the folder is created. CreateDirectory also
        ' makes any missing parent folders.
        If Dir(createfilepath) <> "" Then
        Else
            System.IO.Directory.CreateDirectory(createfilepath)
        End If

        Dim savetoit As IO.StreamWriter
        savetoit = IO.File.CreateText(savefilename)
        ' Writes every row's address with no status filter, overwriting any existing file.
        For i = 0 To Items.Count - 1
            savetoit.WriteLine(Items(i).Text)
        Next
        savetoit.Close()
        savetoit = Nothing

    End Sub


    Public Sub insertvalue(ByVal valuefilename As String, ByVal insertparam As String)

        ' AppendText creates the file if it is missing and otherwise adds the line at the end,
        ' keeping earlier lines.
        Dim writer As IO.StreamWriter = IO.File.AppendText(valuefilename)
        writer.WriteLine(insertparam)
        writer.Close()
        writer = Nothing
    End Sub


    ''' <summary>
    ''' Makes sure the folder exists, then creates or empties the file so later insertvalue calls
    ''' start from an empty file.
    ''' </summary>
    Public Sub createsavetofilevalue(ByVal savefilename As String)

        Dim createfilepath As String = savefilename

        ' As in savetofile, the path must contain a backslash for this Substring to succeed.
        createfilepath = createfilepath.Substring(0, createfilepath.LastIndexOf("\"))

        If Dir(createfilepath) <> "" Then
        Else
            System.IO.Directory.CreateDirectory(createfilepath)
        End If

        Dim savetoit As IO.StreamWriter

        ' CreateText truncates an existing file to zero length, and it is closed at once without
        ' writing anything.
        savetoit = IO.File.CreateText(savefilename)

        savetoit.Close()
        savetoit = Nothing

    End Sub

    ' Save the listview's valid rows and invalid rows into a csv format file
    Public Sub savevalidascsv(ByVal filename As String, ByVal savevalid As Boolean, ByVal savebad As Boolean, ByVal savelooksvalid As Boolean, ByVal savetestunsuccessful As Boolean)

        Dim i As Integer
        Dim savetoit As IO.StreamWriter

        savetoit = IO.File.CreateText(filename)

        ' Header with six fields. Tested rows fill all six, while untested rows write four.
        savetoit.WriteLine("Email Address" + "," + "Domain" + "," + "Probable Name" + "," + "Result" + "," + "Verified Upon" + "")

        For i = 0 To Items.Count - 1
            If Items(i).SubItems.Count > 3 Then
                ' Tested rows are assumed to have subitems 4 and 5. The mark and add methods
                ' guarantee this by padding each row to six subitems.
                If savevalid = True AndAlso Items(i).SubItems(3).Text = "Valid" AndAlso Items(i).ForeColor = Color.DarkGreen Then
                    ' Fields are joined with bare commas, and the status column is written as a
                    ' literal rather than copied from subitem 3.
                    savetoit.WriteLine(Items(i).Text + "," + Items(i).SubItems(1).Text + "," + Items(i).SubItems(2).Text _
                              + ",Valid," + Items(i).SubItems(4).Text + "," + Items(i).SubItems(5).Text)
                End If
                If savebad = True AndAlso Items(i).SubItems(3).Text = "Invalid" Then
                    savetoit.WriteLine(Items(i).Text + "," + Items(i).SubItems(1).Text + "," + Items(i).SubItems(2).Text + ",Invalid," _
                              + Items(i).SubItems(4).Text + "," + Items(i).SubItems(5).Text)
                End If
                If savelooksvalid = True Then
                    If Items(i).ForeColor = Color.Blue Then
                        ' The status for blue rows is always written as Looks Valid, even when
                        ' subitem 3 says Invalid.
                        savetoit.WriteLine(Items(i).Text + "," + Items(i).SubItems(1).Text + "," + Items(i).SubItems(2).Text + ",Looks Valid," _
                              + Items(i).SubItems(4).Text + "," + Items(i).SubItems(5).Text)
                    End If
                End If
            Else
                If savetestunsuccessful = True Then
                    ' Untested rows have no subitems 4 or 5, so only four fields are written.
                    savetoit.WriteLine(Items(i).Text + "," + Items(i).SubItems(1).Text + "," + Items(i).SubItems(2).Text + "," + "Not Tested")
                End If
            End If

        Next

        savetoit.Close()
        savetoit = Nothing

    End Sub

    ' Save the listview's valid rows and invalid rows into a html format file
    Public Sub savevalidashtml(ByVal filename As String, ByVal savevalid As Boolean, ByVal savebad As Boolean, ByVal savelooksvalid As Boolean, ByVal savetestunsuccessful As Boolean)

        Dim i As Integer
        Dim savetoit As IO.StreamWriter

        savetoit = IO.File.CreateText(filename)

        ' The header has three columns: address, name from subitem 2, and a status literal. The
        ' domain is not exported here.
        savetoit.WriteLine("<HTML><HEAD><TITLE>EMAIL VERIFIER SAVED LIST</TITLE></HEAD><BODY>" _
                                    + "<H2>VALID EMAIL LIST</H2>" _
                                    + "<TABLE WIDTH='100%'>" _
                                    + "<TR><TD>Email Address</TD>" _
                                    + "<TD>Probable Name</TD>" _
                                    + "<TD>Status</TD></TR>")


        For i = 0 To Items.Count - 1
            ' Selection follows the same four flags and the same status and colour tests as the
            ' other exports.
            If Items(i).SubItems.Count > 3 Then
                If savevalid = True AndAlso Items(i).SubItems(3).Text = "Valid" AndAlso Items(i).ForeColor = Color.DarkGreen Then
                    savetoit.WriteLine("<TR><TD>")
                    savetoit.WriteLine(Items(i).Text)
                    savetoit.WriteLine("</TD><TD>")
                    ' The name cell and the status cell are closed on the same line, and the
                    ' status is written as a literal rather than taken from subitem 3.
                    savetoit.WriteLine(Items(i).SubItems(2).Text + "</TD><TD>Valid</TD></TR>")
                End If
                If savebad = True AndAlso Items(i).SubItems(3).Text = "Invalid" Then
                    savetoit.WriteLine("<TR><TD>")
                    savetoit.WriteLine(Items(i).Text)
                    savetoit.WriteLine("</TD><TD>")
                    savetoit.WriteLine(Items(i).SubItems(2).Text + "</TD><TD>Invalid</TD></TR>")
                End If
                If savelooksvalid = True Then
                    If Items(i).ForeColor = Color.Blue Then
                        savetoit.WriteLine("<TR><TD>")
                        savetoit.WriteLine(Items(i).Text)
                        savetoit.WriteLine("</TD><TD>")
                        savetoit.WriteLine(Items(i).SubItems(2).Text + "</TD><TD>Looks Valid</TD></TR>")
                    End If
                End If
            Else
                If savetestunsuccessful = True Then
                    savetoit.WriteLine("<TR><TD>")
                    savetoit.WriteLine(Items(i).Text)
                    savetoit.WriteLine("</TD><TD>")
                    savetoit.WriteLine(Items(i).SubItems(2).Text + "</TD><TD>Not Tested</TD></TR>")
                End If

            End If
        Next

        ' Closes the table and document opened in the header line.
        savetoit.WriteLine("</TABLE></BODY></HTML>")

        savetoit.Close()
        savetoit = Nothing

    End Sub

    'Add a new row to the listview
    Public Sub addall(ByVal extractedemail As String)


        Dim pieces As String()

        ' Accepts a comma-separated list, adding one row per piece. An empty piece, such as one
        ' after a trailing comma, still adds an empty row.
        pieces = extractedemail.Split(","c)

        Dim piece As String
        Dim singlepiece As String = ""
        extractedemail = ""

        For Each piece In pieces

            ' Trims the spaces around each address before it becomes the item text.
            singlepiece = Trim(piece)

            Dim mydomain As String = ""
            Dim myname As String = ""
            Dim added As ListViewItem = Items.Add(singlepiece)

            If singlepiece.Contains("@") Then

                mydomain = singlepiece.Substring(InStr(singlepiece, "@"))
                myname = singlepiece.Substring(0, InStr(singlepiece, "@") - 1)
            Else

                ' Pieces without an @ still get both subitems, so every row from here has exactly
                ' three subitems and counts as untested.
                mydomain = "Can't retrieve"
                myname = "Can't retrieve"

            End If

            ' A sorted list inserts the row at its sorted place, so the subitems go to the row itself.
            added.SubItems.Add(mydomain)
            added.SubItems.Add(myname)

        Next

        pieces = Nothing

    End Sub

    'Set a row to be checked for valid syntax - initial
    Public Sub markvalid(ByVal id As Integer)

        ' When subitem 3 does not exist the indexer throws and the Catch appends it. The appended
        ' value lands at index 3 only if the row has exactly three subitems, as addall leaves it.
        Try
            Items(id).SubItems(3).Text = "Valid"
            Items(id).ForeColor = Color.DarkGreen
        Catch
            Items(id).SubItems.Add("Valid")
            Items(id).ForeColor = Color.DarkGreen
        End Try

        ' Pads subitem 4 with an empty string, so the stage label below lands at index 5. For a
        ' fresh row the count goes 3 to 4 to 5 to 6.
        If Items(id).SubItems.Count <= 4 Then
            Items(id).SubItems.Add("")
        End If

        ' A row that already has a sixth subitem keeps its length and only has its stage label
        ' overwritten.
        If Items(id).SubItems.Count <= 5 Then
            Items(id).SubItems.Add("Verify Syntax")
        Else
            Items(id).SubItems(5).Text = "Verify Syntax"
        End If

    End Sub

    'Set a row to be checked for invalid syntax - initial
    Public Sub markinvalid(ByVal id As Integer)

        ' Same steps as markvalid, but the status is Invalid and the text is red.
        Try
            Items(id).SubItems(3).Text = "Invalid"
            Items(id).ForeColor = Color.Red
        Catch
            Items(id).SubItems.Add("Invalid")
            Items(id).ForeColor = Color.Red
        End Try

        If Items(id).SubItems.Count <= 4 Then
            Items(id).SubItems.Add("")
        End If

        If Items(id).SubItems.Count <= 5 Then
            Items(id).SubItems.Add("Verify Syntax")
        Else
            Items(id).SubItems(5).Text = "Verify Syntax"
        End If


    End Sub

    'Set a row to be checked for valid syntax - intermediate
    Public Sub addvalidmx(ByVal id As Integer, ByVal mxname As String)

        ' Each of the three fields follows the same pattern: overwrite when it exists, append in
        ' the Catch otherwise. The pattern relies on the earlier subitems being present so that
        ' appends land at indexes 3, 4 and 5 in turn.
        Try
            Items(id).SubItems(3).Text = "Valid"
            Items(id).ForeColor = Color.DarkGreen
        Catch
            Items(id).SubItems.Add("Valid")
            Items(id).ForeColor = Color.DarkGreen
        End Try

        Try
            ' Stores the given name in subitem 4. The CSV export later writes this subitem as its
            ' fifth field.
            Items(id).SubItems(4).Text = mxname
        Catch
            Items(id).SubItems.Add(mxname)
        End Try

        Try
            Items(id).SubItems(5).Text = "Verify Domain"
        Catch
            Items(id).SubItems.Add("Verify Domain")
        End Try

    End Sub

    'Set a row to be checked for valid syntax - verify
    Public Sub addvalidmxemail(ByVal id As Integer, ByVal mxname As String)

        ' Same as addvalidmx except for the stage label, Verify Email, in subitem 5.
        Try
            Items(id).SubItems(3).Text = "Valid"
            Items(id).ForeColor = Color.DarkGreen
        Catch
            Items(id).SubItems.Add("Valid")
            Items(id).ForeColor = Color.DarkGreen
        End Try

        Try
            Items(id).SubItems(4).Text = mxname
        Catch
            Items(id).SubItems.Add(mxname)
        End Try

        Try
            Items(id).SubItems(5).Text = "Verify Email"
        Catch
            Items(id).SubItems.Add("Verify Email")
        End Try

    End Sub

    'catch all condition
    Public Sub addtestunsuccessful(ByVal id As Integer, ByVal mxname As String)

        ' Writes a Valid status but colours the row blue. The exports then treat it as Looks Valid
        ' rather than Valid, because their Valid filter also requires dark green.
        Try
            Items(id).SubItems(3).Text = "Valid"
            Items(id).ForeColor = Color.Blue
        Catch
            Items(id).SubItems.Add("Valid")
            Items(id).ForeColor = Color.Blue
        End Try

        Try
            Items(id).SubItems(4).Text = mxname
        Catch
            Items(id).SubItems.Add(mxname)
        End Try

        Try
            Items(id).SubItems(5).Text = "Verify Email"
        Catch
            Items(id).SubItems.Add("Verify Email")
        End Try

    End Sub

    ''' <summary>
    ''' Like addtestunsuccessful but with an Invalid status. The blue colour still puts the row in
    ''' the Looks Valid export, and the Invalid text puts it in the savebad export as well.
    ''' </summary>
    Public Sub addtestunsuccessful1(ByVal id As Integer, ByVal mxname As String)

        Try
            Items(id).SubItems(3).Text = "Invalid"
            Items(id).ForeColor = Color.Blue
        Catch
            Items(id).SubItems.Add("Invalid")
            Items(id).ForeColor = Color.Blue
        End Try

        Try
            Items(id).SubItems(4).Text = mxname
        Catch
            Items(id).SubItems.Add(mxname)
        End Try

        Try
            Items(id).SubItems(5).Text = "Verify Email"
        Catch
            Items(id).SubItems.Add("Verify Email")
        End Try

    End Sub

    'Set a row to be checked for invalid syntax - verify
    Public Sub addinvalidverification(ByVal id As Integer, ByVal mxname As String)

        ' Marks the row Invalid in red, stores the given name, and sets the stage label to Verify
        ' Email.
        Try
            Items(id).SubItems(3).Text = "Invalid"
            Items(id).ForeColor = Color.Red
        Catch
            Items(id).SubItems.Add("Invalid")
            Items(id).ForeColor = Color.Red
        End Try

        Try
            Items(id).SubItems(4).Text = mxname
        Catch
            Items(id).SubItems.Add(mxname)
        End Try

        Try
            Items(id).SubItems(5).Text = "Verify Email"
        Catch
            Items(id).SubItems.Add("Verify Email")
        End Try

    End Sub

    'Set a row to be checked for invalid syntax - initial
    Public Sub addinvalidmx(ByVal id As Integer)

        ' Used when no name is available: subitem 4 gets the fixed text Can't Retrieve and the
        ' stage is Verify Domain.
        Try
            Items(id).SubItems(3).Text = "Invalid"
            Items(id).ForeColor = Color.Red
        Catch
            Items(id).SubItems.Add("Invalid")
            Items(id).ForeColor = Color.Red
        End Try

        Try
            Items(id).SubItems(4).Text = "Can't Retrieve"
        Catch
            Items(id).SubItems.Add("Can't Retrieve")
        End Try

        Try
            Items(id).SubItems(5).Text = "Verify Domain"
        Catch
            Items(id).SubItems.Add("Verify Domain")
        End Try
    End Sub

    'Set a row to be checked for invalid syntax - verify
    Public Sub addinvalidmxemail(ByVal id As Integer)

        ' Same as addinvalidmx except the stage label is Verify Email.
        Try
            Items(id).SubItems(3).Text = "Invalid"
            Items(id).ForeColor = Color.Red
        Catch
            Items(id).SubItems.Add("Invalid")
            Items(id).ForeColor = Color.Red
        End Try

        Try
            Items(id).SubItems(4).Text = "Can't Retrieve"
        Catch
            Items(id).SubItems.Add("Can't Retrieve")
        End Try

        Try
            Items(id).SubItems(5).Text = "Verify Email"
        Catch
            Items(id).SubItems.Add("Verify Email")
        End Try
    End Sub

    'delete the current selected row listview
    Public Sub deleteselected()

        Dim i As Integer
        i = 0

        If Items.Count > 0 Then

            ' Hides the control before removing and shows it again afterwards, with a Refresh
            ' around each change of visibility.
            Me.Visible = False
            Refresh()
            ' The upper bound is read once at the start, so the loop runs once per row selected at
            ' that moment. Each pass removes whatever is currently first in SelectedItems, because
            ' removing a row shrinks the collection.
            For i = 0 To SelectedItems.Count - 1

                SelectedItems(0).Remove()

            Next

            Me.Visible = True
            Refresh()

        End If

    End Sub

    'return all valid rows
    Public Function returnselected() As String

        ' Collects every row whose status is Valid, whatever its colour or selection. Each address
        ' is preceded by CrLf, so a non-empty result starts with a line break and no rows give
        ' String.Empty.
        Dim returnedstring As String = String.Empty

        Dim i As Integer
        For i = 0 To Items.Count - 1
            If Items(i).SubItems.Count > 3 Then
                If Items(i).SubItems(3).Text = "Valid" Then
                    returnedstring = returnedstring + ControlChars.CrLf + Items(i).Text
                End If
            End If
        Next
        Return returnedstring
    End Function

    ' Move an array item from index idx_fr to index idx_to.
    Private Sub MoveArrayItem(ByVal values() As Integer, ByVal idx_fr As Integer, ByVal idx_to As Integer)
        Dim item As Integer
        Dim dist As Integer

        item = values(idx_fr)
        ' Example: [a, b, c, d] moving from 1 to 3 copies c and d left to give [a, c, d, d], then
        ' stores b at 3 to give [a, c, d, b]. Moving from 3 to 1 copies b and c right, then stores
        ' d at 1 to give [a, d, b, c].
        dist = Math.Abs(idx_fr - idx_to)
        If idx_to < idx_fr Then
            Array.Copy(values, idx_to, values, idx_to + 1, dist)
        Else
            Array.Copy(values, idx_fr + 1, values, idx_fr, dist)
        End If
        values(idx_to) = item
    End Sub

    Protected Overrides Sub OnColumnClick(ByVal e As ColumnClickEventArgs)
        MyBase.OnColumnClick(e)

        ' Clicks only change the sort in SortSelectedColumn mode. In every other mode the base
        ' handling is all that runs.
        If Me.SortStyle = SortStyles.SortSelectedColumn Then
            ' Clicking the column that is already sorted flips the direction. Clicking a new
            ' column keeps the current direction.
            If e.Column = m_SelectedColumn Then
                ' Reverse the current sort direction for this column.
                If (Me.Sorting = SortOrder.Ascending) Then
                    Me.Sorting = SortOrder.Descending
                Else
                    Me.Sorting = SortOrder.Ascending
                End If
            End If

            ' Remove the old sort indicator, if any.
            If m_SelectedColumn >= 0 Then
                ' Only one header shows an arrow at a time, so the old column's image is cleared
                ' before the new one is set.
                Me.Columns(m_SelectedColumn).ImageKey = Nothing
            End If

            ' Display the new sort order.
            If Me.Sorting = SortOrder.None Then Me.Sorting = SortOrder.Ascending
            m_SelectedColumn = e.Column
            If Me.Sorting = SortOrder.Descending Then
                ' The keys name images in the header image list. A key with no matching image
                ' shows no arrow.
                Me.Columns(m_SelectedColumn).ImageKey = "sortDescending.bmp"
            Else
                Me.Columns(m_SelectedColumn).ImageKey = "sortAscending.bmp"
            End If

            ' Sort.
            Me.Sort()
        End If
    End Sub

#End Region

    Public Sub New()
        ' Double buffering reduces flicker while rows are added, re-coloured or re-sorted.
        Me.DoubleBuffered = True

    End Sub

End Class

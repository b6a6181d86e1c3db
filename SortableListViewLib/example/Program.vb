Imports SortableListViewLib

' Shows a SortableListView filled with addall and marked rows; a header click sorts by that column.
Module Program
    Sub Main()
        ' Dock fill makes the list follow the form's size, and Details view is what shows the six
        ' column headers.
        Dim list As New SortableListView With {.Dock = DockStyle.Fill, .View = View.Details}
        For Each header As String In {"Email Address", "Domain", "Probable Name", "Status", "Detail", "Stage"}
            list.Columns.Add(header, 150)
        Next
        ' Each comma piece becomes one row, so there are four rows here, and row indexes 0 to 2
        ' are the first three addresses in the order given.
        list.addall("zoe@example.org, adam@mail.example.com, mike@example.net, not-an-address")
        ' The marks pick rows by index, so they run before SortStyle is set and before any header
        ' click can reorder the rows.
        list.addvalidmxemail(0, "mx.example.org")
        list.addinvalidverification(1, "mx.mail.example.com")
        list.addtestunsuccessful(2, "mx.example.net")
        list.SortStyle = SortableListView.SortStyles.SortSelectedColumn
        Dim form As New Form With {.Text = "SortableListView example", .Width = 920, .Height = 300}
        form.Controls.Add(list)
        Application.Run(form)
    End Sub
End Module

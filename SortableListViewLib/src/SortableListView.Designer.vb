Partial Class SortableListView
    Inherits ListView

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.DoubleBuffered = True
        '
        'SortableListView
        '
        Me.ResumeLayout(False)

    End Sub

End Class

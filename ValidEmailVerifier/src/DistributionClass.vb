Imports Mibera.Facade
Imports Mibera.Bal
Imports DevComponents.AdvTree
Public Class DistributionClass
    ''' <summary>
    ''' Set through Limitedlicense; when True, Calculatearr caps the highest index it reads at
    ''' limitcount.
    ''' </summary>
    Private limitlicense As Boolean
    Private limitcount As Integer
    ''' <summary>
    ''' Chooses the filter in both calculate functions; the default "none" matches no case, so they
    ''' return an empty list until Opermode is set.
    ''' </summary>
    Private operatemode As String = "none"
    Public WriteOnly Property Limitedlicense() As Boolean
        Set(ByVal value As Boolean)
            limitlicense = value
        End Set
    End Property
    Public WriteOnly Property Licensecount() As Integer
        Set(ByVal value As Integer)
            limitcount = value
        End Set
    End Property
    Public WriteOnly Property Opermode() As String
        Set(ByVal value As String)
            operatemode = value
        End Set
    End Property
    ''' <summary>
    ''' Takes every totalconn-th node from arrpos through totalcount inclusive, so callers using
    ''' arrpos 0, 1 and 2 with totalconn 3 get interleaved slices; with arrpos 1 and totalcount 7,
    ''' the indices are 1, 4 and 7. Only nodes that still need work for the current mode are kept.
    ''' </summary>
    Function calculatewithoutreverify(ByVal addresslist As AdvTree, ByVal arrpos As Integer, ByVal totalconn As Integer, ByVal totalcount As Integer) As ArrayList
        Dim templist As New ArrayList
        Select Case operatemode
            Case "verifysyntax"
                For regindex As Integer = arrpos To totalcount Step totalconn
                    ' Fewer than four cells means the node has no result yet.
                    If addresslist.Nodes(regindex).Cells.Count < 4 Then
                        ' Commas are stripped from the address so each entry splits at its single
                        ' comma into the address and its tree index.
                        templist.Add(addresslist.Nodes(regindex).Text.Replace(",", "") & "," & regindex)
                    End If
                Next
            Case "verifydomain"
                For regindex As Integer = arrpos To totalcount Step totalconn
                    If addresslist.Nodes(regindex).Cells.Count > 3 Then
                        ' A node that already has a result is sent for a domain check only when
                        ' cell 5 shows the syntax stage.
                        If addresslist.Nodes(regindex).Cells(5).Text = "Verify Syntax" Then
                            templist.Add(addresslist.Nodes(regindex).Text.Replace(",", "") & "," & regindex)
                        End If
                    Else
                        templist.Add(addresslist.Nodes(regindex).Text.Replace(",", "") & "," & regindex)
                    End If
                Next
            Case "verifyemail"
                For regindex As Integer = arrpos To totalcount Step totalconn
                    If addresslist.Nodes(regindex).Cells.Count > 3 Then
                        ' Any result that did not come from the email stage is passed on for email
                        ' verification.
                        If addresslist.Nodes(regindex).Cells(5).Text <> "Verify Email" Then
                            templist.Add(addresslist.Nodes(regindex).Text.Replace(",", "") & "," & regindex)
                        End If
                    Else
                        templist.Add(addresslist.Nodes(regindex).Text.Replace(",", "") & "," & regindex)
                    End If
                Next
        End Select
        Return templist
    End Function
    ''' <summary>
    ''' Uses the same interleaved slice as calculatewithoutreverify but keeps every node regardless
    ''' of existing results; all three modes build identical lists.
    ''' </summary>
    Function calculatewithreverify(ByVal addresslist As AdvTree, ByVal arrpos As Integer, ByVal totalconn As Integer, ByVal totalcount As Integer) As ArrayList
        Dim templist As New ArrayList
        Select Case operatemode
            Case "verifysyntax"
                For regindex As Integer = arrpos To totalcount Step totalconn
                    templist.Add(addresslist.Nodes(regindex).Text.Replace(",", "") & "," & regindex)
                Next
            Case "verifydomain"
                For regindex As Integer = arrpos To totalcount Step totalconn
                    templist.Add(addresslist.Nodes(regindex).Text.Replace(",", "") & "," & regindex)
                Next
            Case "verifyemail"
                For regindex As Integer = arrpos To totalcount Step totalconn
                    templist.Add(addresslist.Nodes(regindex).Text.Replace(",", "") & "," & regindex)
                Next
        End Select
        Return templist
    End Function
    Function Calculatearr(ByVal addresslist As AdvTree, ByVal arrpos As Integer, ByVal totalconn As Integer) As Chilkat.StringArray
        Dim isreverif As Boolean = My.Settings.reverification
        Dim templist As New ArrayList
        Try
            ' Highest node index to read; a limited license lowers it to limitcount, so 500 nodes
            ' with a limit of 100 stop at index 100.
            Dim totalcount As Integer = addresslist.Nodes.Count - 1
            If limitlicense = True AndAlso totalcount > limitcount Then
                totalcount = limitcount
            End If
            templist.Clear()


            ' When the reverification setting is True, the filtering path is taken; otherwise
            ' every node in the slice is returned.
            If isreverif = True Then ''not reverify
                templist = calculatewithoutreverify(addresslist, arrpos, totalconn, totalcount)
            Else
                templist = calculatewithreverify(addresslist, arrpos, totalconn, totalcount)
            End If
        Catch ex As Exception
            ' Any exception while reading the tree yields an empty list, so the caller receives an
            ' empty StringArray.
            templist = New ArrayList
        End Try
        ' The result is built by assigning to the function name, copying each entry into a Chilkat
        ' StringArray.
        Calculatearr = New Chilkat.StringArray
        For Each item As String In templist
            Calculatearr.Append(item)
        Next
    End Function

End Class

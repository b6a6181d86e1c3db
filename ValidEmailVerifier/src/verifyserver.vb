Imports MySql.Data.MySqlClient

''' <summary>
''' Looks up many addresses at once by turning each non-empty group into a parameterised SELECT on
''' its own table and joining them with UNION ALL into one query.
''' </summary>
Public Class verifyserver
    ''' <summary>
    ''' Filled afresh on each startserververify call; each entry is read as text whose part before
    ''' the first comma is the address to look up.
    ''' </summary>
    Private alist As New ArrayList
    Private blist As New ArrayList
    Private clist As New ArrayList
    Private dlist As New ArrayList
    Private elist As New ArrayList
    Private flist As New ArrayList
    Private glist As New ArrayList
    Private hlist As New ArrayList
    Private ilist As New ArrayList
    Private jlist As New ArrayList
    Private klist As New ArrayList
    Private llist As New ArrayList
    Private mlist As New ArrayList
    Private nlist As New ArrayList
    Private olist As New ArrayList
    Private plist As New ArrayList
    Private qlist As New ArrayList
    Private rlist As New ArrayList
    Private slist As New ArrayList
    Private tlist As New ArrayList
    Private ulist As New ArrayList
    Private vlist As New ArrayList
    Private wlist As New ArrayList
    Private xlist As New ArrayList
    Private ylist As New ArrayList
    Private zlist As New ArrayList
    Private numlist As New ArrayList

    Public Sub New()
        alist.Clear()
        blist.Clear()
        clist.Clear()
        dlist.Clear()
        elist.Clear()
        flist.Clear()
        glist.Clear()
        hlist.Clear()
        ilist.Clear()
        jlist.Clear()
        klist.Clear()
        llist.Clear()
        mlist.Clear()
        nlist.Clear()
        olist.Clear()
        plist.Clear()
        qlist.Clear()
        rlist.Clear()
        slist.Clear()
        tlist.Clear()
        ulist.Clear()
        vlist.Clear()
        wlist.Clear()
        xlist.Clear()
        ylist.Clear()
        zlist.Clear()
        numlist.Clear()
    End Sub

    ''' <summary>
    ''' Returns an empty list when the query fails. The error is only shown in a message box, so
    ''' callers cannot tell a failure apart from no matches.
    ''' </summary>
    Public Function startserververify(ByVal advlist As ArrayList) As ArrayList
        Dim returnlist As New ArrayList
        returnlist.Clear()

        ' This uses returnalphabetlist and returnnumlist, not the ...1 variants that
        ' VerifyServerInsert uses, so entries here follow the comma format that addqueryparameters
        ' splits.
        alist = SeparateListAlphabetically.returnalphabetlist(advlist, "a")
        blist = SeparateListAlphabetically.returnalphabetlist(advlist, "b")
        clist = SeparateListAlphabetically.returnalphabetlist(advlist, "c")
        dlist = SeparateListAlphabetically.returnalphabetlist(advlist, "d")
        elist = SeparateListAlphabetically.returnalphabetlist(advlist, "e")
        flist = SeparateListAlphabetically.returnalphabetlist(advlist, "f")
        glist = SeparateListAlphabetically.returnalphabetlist(advlist, "g")
        hlist = SeparateListAlphabetically.returnalphabetlist(advlist, "h")
        ilist = SeparateListAlphabetically.returnalphabetlist(advlist, "i")
        jlist = SeparateListAlphabetically.returnalphabetlist(advlist, "j")
        klist = SeparateListAlphabetically.returnalphabetlist(advlist, "k")
        llist = SeparateListAlphabetically.returnalphabetlist(advlist, "l")
        mlist = SeparateListAlphabetically.returnalphabetlist(advlist, "m")
        nlist = SeparateListAlphabetically.returnalphabetlist(advlist, "n")
        olist = SeparateListAlphabetically.returnalphabetlist(advlist, "o")
        plist = SeparateListAlphabetically.returnalphabetlist(advlist, "p")
        qlist = SeparateListAlphabetically.returnalphabetlist(advlist, "q")
        rlist = SeparateListAlphabetically.returnalphabetlist(advlist, "r")
        slist = SeparateListAlphabetically.returnalphabetlist(advlist, "s")
        tlist = SeparateListAlphabetically.returnalphabetlist(advlist, "t")
        ulist = SeparateListAlphabetically.returnalphabetlist(advlist, "u")
        vlist = SeparateListAlphabetically.returnalphabetlist(advlist, "v")
        wlist = SeparateListAlphabetically.returnalphabetlist(advlist, "w")
        xlist = SeparateListAlphabetically.returnalphabetlist(advlist, "x")
        ylist = SeparateListAlphabetically.returnalphabetlist(advlist, "y")
        zlist = SeparateListAlphabetically.returnalphabetlist(advlist, "z")
        numlist = SeparateListAlphabetically.returnnumlist(advlist)

        ' A letter with no addresses contributes an empty string, so only tables that have
        ' addresses appear in the union.
        Dim statement As String = listtoquery(alist, "a") + listtoquery(blist, "b") + listtoquery(clist, "c") + listtoquery(dlist, "d") + listtoquery(elist, "e") + listtoquery(flist, "f") + listtoquery(glist, "g") + listtoquery(hlist, "h") + listtoquery(ilist, "i") + listtoquery(jlist, "j") + listtoquery(klist, "k") + listtoquery(llist, "l") + listtoquery(mlist, "m") + listtoquery(nlist, "n") + listtoquery(olist, "o") + listtoquery(plist, "p") + listtoquery(qlist, "q") + listtoquery(rlist, "r") + listtoquery(slist, "s") + listtoquery(tlist, "t") + listtoquery(ulist, "u") + listtoquery(vlist, "v") + listtoquery(wlist, "w") + listtoquery(xlist, "x") + listtoquery(ylist, "y") + listtoquery(zlist, "z") + listtoquery(numlist, "num")
        ' Strips the separator left after the last SELECT. If every list is empty the statement is
        ' "" and there is nothing to look up.
        If statement = "" Then Return returnlist
        ' With two "a" entries and one "c" entry, the statement "SELECT * FROM atable WHERE
        ' EmailID IN (@a_0,@a_1) Union All SELECT * FROM ctable WHERE EmailID IN (@c_0) Union All
        ' " is cut back so that it ends at "(@c_0)".
        statement = statement.Remove(statement.LastIndexOf(" Union All "))
        Dim strconstring As String = My.Settings.verifydatabase
        Dim conn As New MySqlConnection(strconstring)
        Try
            conn.Open()
            Dim sqlcmd As New MySqlCommand
            sqlcmd.Connection = conn
            sqlcmd.CommandText = statement
            ' Each call must use the same list and prefix as listtoquery, in the same order, so
            ' that @a_0, @a_1 and the rest line up with their placeholders.
            addqueryparameters(sqlcmd, alist, "a")
            addqueryparameters(sqlcmd, blist, "b")
            addqueryparameters(sqlcmd, clist, "c")
            addqueryparameters(sqlcmd, dlist, "d")
            addqueryparameters(sqlcmd, elist, "e")
            addqueryparameters(sqlcmd, flist, "f")
            addqueryparameters(sqlcmd, glist, "g")
            addqueryparameters(sqlcmd, hlist, "h")
            addqueryparameters(sqlcmd, ilist, "i")
            addqueryparameters(sqlcmd, jlist, "j")
            addqueryparameters(sqlcmd, klist, "k")
            addqueryparameters(sqlcmd, llist, "l")
            addqueryparameters(sqlcmd, mlist, "m")
            addqueryparameters(sqlcmd, nlist, "n")
            addqueryparameters(sqlcmd, olist, "o")
            addqueryparameters(sqlcmd, plist, "p")
            addqueryparameters(sqlcmd, qlist, "q")
            addqueryparameters(sqlcmd, rlist, "r")
            addqueryparameters(sqlcmd, slist, "s")
            addqueryparameters(sqlcmd, tlist, "t")
            addqueryparameters(sqlcmd, ulist, "u")
            addqueryparameters(sqlcmd, vlist, "v")
            addqueryparameters(sqlcmd, wlist, "w")
            addqueryparameters(sqlcmd, xlist, "x")
            addqueryparameters(sqlcmd, ylist, "y")
            addqueryparameters(sqlcmd, zlist, "z")
            addqueryparameters(sqlcmd, numlist, "num")
            ' The timeout is in seconds; a query that runs longer raises an exception that the
            ' Catch below handles.
            sqlcmd.CommandTimeout = 20
            ' CloseConnection makes rdr.Close also close conn, so the conn.Close that follows has
            ' nothing left to do.
            Dim rdr As MySqlDataReader = sqlcmd.ExecuteReader(CommandBehavior.CloseConnection)
            ' A row read before an exception stays in returnlist, so a failure partway through the
            ' reader returns the matches read so far.
            Do While (rdr.Read)
                ' Reads the second and third columns of SELECT *, so every letter table must keep
                ' the same column order.
                returnlist.Add(rdr.Item(1) & "," & rdr.Item(2))
            Loop
            rdr.Close()
            conn.Close()
        Catch ex As Exception
            ' Shown to the user and not rethrown; returnlist is returned below either way.
            MsgBox(ex.Message)
            conn.Close()
        End Try

        Return returnlist
    End Function

    Public Function listtoquery(ByVal whatlist As ArrayList, ByVal alphabet As String) As String
        Dim returnstring As String = ""
        Dim index As Integer = 0
        For Each value As String In whatlist
            If returnstring = "" Then
                returnstring = "@" + alphabet + "_" + CStr(index)
            Else
                returnstring = returnstring + "," + "@" + alphabet + "_" + CStr(index)
            End If
            index += 1
        Next

        If whatlist.Count > 0 Then
            returnstring = "SELECT * FROM " + alphabet + "table WHERE EmailID IN (" + returnstring + ") Union All "
        Else
            returnstring = ""
        End If
        Return returnstring
    End Function

    Private Sub addqueryparameters(ByVal cmd As MySqlCommand, ByVal whatlist As ArrayList, ByVal alphabet As String)
        Dim index As Integer = 0
        For Each value As String In whatlist
            cmd.Parameters.AddWithValue("@" + alphabet + "_" + CStr(index), unquote(value.Split(",")(0)))
            index += 1
        Next
    End Sub

    ''' <summary>
    ''' Removes one pair of surrounding single quotes, so "'ab'" gives "ab" and "''" gives an empty
    ''' string. A value quoted on one side only is returned unchanged.
    ''' </summary>
    Private Function unquote(ByVal value As String) As String
        ' The length check keeps a lone "'" from reaching Substring with a length of -1.
        If value.Length >= 2 AndAlso value.StartsWith("'") AndAlso value.EndsWith("'") Then
            Return value.Substring(1, value.Length - 2)
        End If
        Return value
    End Function

End Class

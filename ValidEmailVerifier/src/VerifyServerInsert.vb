Imports MySql.Data.MySqlClient

''' <summary>
''' Writes checked addresses to the per-letter tables and failed checks to unsuccesstable in one
''' transaction, so an error in any table leaves all of them unchanged.
''' </summary>
Public Class VerifyServerInsert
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
    Private unsuccessfullist As New ArrayList

    ''' <summary>
    ''' Splits advlist into 27 groups and allunsuccessfull into one more, then inserts each
    ''' non-empty group into its own table over a single connection and transaction. Nothing is
    ''' returned, and errors are shown in a message box and not rethrown, so a caller cannot tell a
    ''' committed write from a rolled-back one.
    ''' </summary>
    Public Sub insertintodatabase(ByVal advlist As ArrayList, ByVal allunsuccessfull As ArrayList)
        ' These Clear calls act on the lists held from the previous call, before each field is
        ' replaced by a new list below.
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
        unsuccessfullist.Clear()

        ' The letter passed here and to generatestatement picks the target table, for example "a"
        ' writes to atable. Which entries land in each group is decided by
        ' SeparateListAlphabetically, not by this class.
        alist = SeparateListAlphabetically.returnalphabetlist1(advlist, "a")
        blist = SeparateListAlphabetically.returnalphabetlist1(advlist, "b")
        clist = SeparateListAlphabetically.returnalphabetlist1(advlist, "c")
        dlist = SeparateListAlphabetically.returnalphabetlist1(advlist, "d")
        elist = SeparateListAlphabetically.returnalphabetlist1(advlist, "e")
        flist = SeparateListAlphabetically.returnalphabetlist1(advlist, "f")
        glist = SeparateListAlphabetically.returnalphabetlist1(advlist, "g")
        hlist = SeparateListAlphabetically.returnalphabetlist1(advlist, "h")
        ilist = SeparateListAlphabetically.returnalphabetlist1(advlist, "i")
        jlist = SeparateListAlphabetically.returnalphabetlist1(advlist, "j")
        klist = SeparateListAlphabetically.returnalphabetlist1(advlist, "k")
        llist = SeparateListAlphabetically.returnalphabetlist1(advlist, "l")
        mlist = SeparateListAlphabetically.returnalphabetlist1(advlist, "m")
        nlist = SeparateListAlphabetically.returnalphabetlist1(advlist, "n")
        olist = SeparateListAlphabetically.returnalphabetlist1(advlist, "o")
        plist = SeparateListAlphabetically.returnalphabetlist1(advlist, "p")
        qlist = SeparateListAlphabetically.returnalphabetlist1(advlist, "q")
        rlist = SeparateListAlphabetically.returnalphabetlist1(advlist, "r")
        slist = SeparateListAlphabetically.returnalphabetlist1(advlist, "s")
        tlist = SeparateListAlphabetically.returnalphabetlist1(advlist, "t")
        ulist = SeparateListAlphabetically.returnalphabetlist1(advlist, "u")
        vlist = SeparateListAlphabetically.returnalphabetlist1(advlist, "v")
        wlist = SeparateListAlphabetically.returnalphabetlist1(advlist, "w")
        xlist = SeparateListAlphabetically.returnalphabetlist1(advlist, "x")
        ylist = SeparateListAlphabetically.returnalphabetlist1(advlist, "y")
        zlist = SeparateListAlphabetically.returnalphabetlist1(advlist, "z")
        ' Entries from returnnumlist1 are written to numtable, because generatestatement appends
        ' "table" to the "num" prefix.
        numlist = SeparateListAlphabetically.returnnumlist1(advlist)
        ' Failed checks come from a separate list and are written last, inside the same
        ' transaction as the letter tables.
        unsuccessfullist = SeparateListAlphabetically.returnunsuccessfullist(allunsuccessfull)

        ' verifyserver reads the same setting, so lookups and inserts go to the same database.
        Dim strconstring As String = My.Settings.verifydatabase

        Dim conn As New MySqlConnection(strconstring)
        Dim trans As MySqlTransaction = Nothing
        Try
            conn.Open()
            ' Every ExecuteNonQuery below joins this transaction through sqlcmd.Transaction, so
            ' nothing is visible to other connections until Commit.
            trans = conn.BeginTransaction
            Dim sqlcmd As New MySql.Data.MySqlClient.MySqlCommand
            sqlcmd.Connection = conn
            ' One command and one transaction serve every table; only CommandText and the
            ' parameters change between executions.
            sqlcmd.Transaction = trans

            ' Empty lists are skipped because generatestatement would return "VALUES " with no
            ' rows, which MySQL rejects as a syntax error.
            If alist.Count > 0 Then
                ' generatestatement and addinsertparameters both number placeholders from @e0 in
                ' list order, so they must always get the same list; a different list or order
                ' would bind addresses to the wrong rows.
                sqlcmd.CommandText = generatestatement(alist, "a")
                addinsertparameters(sqlcmd, alist)
                ' INSERT IGNORE makes MySQL skip rows that would duplicate a unique or primary
                ' key, so an address already stored does not fail the batch.
                sqlcmd.ExecuteNonQuery()
            End If
            If blist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(blist, "b")
                addinsertparameters(sqlcmd, blist)
                sqlcmd.ExecuteNonQuery()
            End If
            If clist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(clist, "c")
                addinsertparameters(sqlcmd, clist)
                sqlcmd.ExecuteNonQuery()
            End If
            If dlist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(dlist, "d")
                addinsertparameters(sqlcmd, dlist)
                sqlcmd.ExecuteNonQuery()
            End If
            If elist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(elist, "e")
                addinsertparameters(sqlcmd, elist)
                sqlcmd.ExecuteNonQuery()
            End If
            If flist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(flist, "f")
                addinsertparameters(sqlcmd, flist)
                sqlcmd.ExecuteNonQuery()
            End If
            If glist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(glist, "g")
                addinsertparameters(sqlcmd, glist)
                sqlcmd.ExecuteNonQuery()
            End If
            If hlist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(hlist, "h")
                addinsertparameters(sqlcmd, hlist)
                sqlcmd.ExecuteNonQuery()
            End If
            If ilist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(ilist, "i")
                addinsertparameters(sqlcmd, ilist)
                sqlcmd.ExecuteNonQuery()
            End If
            If jlist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(jlist, "j")
                addinsertparameters(sqlcmd, jlist)
                sqlcmd.ExecuteNonQuery()
            End If
            If klist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(klist, "k")
                addinsertparameters(sqlcmd, klist)
                sqlcmd.ExecuteNonQuery()
            End If
            If llist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(llist, "l")
                addinsertparameters(sqlcmd, llist)
                sqlcmd.ExecuteNonQuery()
            End If
            If mlist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(mlist, "m")
                addinsertparameters(sqlcmd, mlist)
                sqlcmd.ExecuteNonQuery()
            End If
            If nlist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(nlist, "n")
                addinsertparameters(sqlcmd, nlist)
                sqlcmd.ExecuteNonQuery()
            End If
            If olist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(olist, "o")
                addinsertparameters(sqlcmd, olist)
                sqlcmd.ExecuteNonQuery()
            End If
            If plist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(plist, "p")
                addinsertparameters(sqlcmd, plist)
                sqlcmd.ExecuteNonQuery()
            End If
            If qlist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(qlist, "q")
                addinsertparameters(sqlcmd, qlist)
                sqlcmd.ExecuteNonQuery()
            End If
            If rlist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(rlist, "r")
                addinsertparameters(sqlcmd, rlist)
                sqlcmd.ExecuteNonQuery()
            End If
            If slist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(slist, "s")
                addinsertparameters(sqlcmd, slist)
                sqlcmd.ExecuteNonQuery()
            End If
            If tlist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(tlist, "t")
                addinsertparameters(sqlcmd, tlist)
                sqlcmd.ExecuteNonQuery()
            End If
            If ulist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(ulist, "u")
                addinsertparameters(sqlcmd, ulist)
                sqlcmd.ExecuteNonQuery()
            End If
            If vlist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(vlist, "v")
                addinsertparameters(sqlcmd, vlist)
                sqlcmd.ExecuteNonQuery()
            End If
            If wlist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(wlist, "w")
                addinsertparameters(sqlcmd, wlist)
                sqlcmd.ExecuteNonQuery()
            End If
            If xlist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(xlist, "x")
                addinsertparameters(sqlcmd, xlist)
                sqlcmd.ExecuteNonQuery()
            End If
            If ylist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(ylist, "y")
                addinsertparameters(sqlcmd, ylist)
                sqlcmd.ExecuteNonQuery()
            End If
            If zlist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(zlist, "z")
                addinsertparameters(sqlcmd, zlist)
                sqlcmd.ExecuteNonQuery()
            End If
            If numlist.Count > 0 Then
                sqlcmd.CommandText = generatestatement(numlist, "num")
                addinsertparameters(sqlcmd, numlist)
                sqlcmd.ExecuteNonQuery()
            End If
            If unsuccessfullist.Count > 0 Then
                ' "unsuccess" plus "table" gives unsuccesstable; the failed checks pass through
                ' the same status and address parsing as the letter groups.
                sqlcmd.CommandText = generatestatement(unsuccessfullist, "unsuccess")
                addinsertparameters(sqlcmd, unsuccessfullist)
                sqlcmd.ExecuteNonQuery()
            End If

            ' The commit runs only after every insert has succeeded. Any exception before this
            ' point goes to the rollback instead.
            trans.Commit()
            sqlcmd = Nothing
            ' Success path; the failure path closes the connection in its own Catch.
            conn.Close()
        Catch ex As Exception
            ' The error is reported only here; insertintodatabase then returns normally after the
            ' rollback attempt.
            MsgBox(ex.Message)
            ' If Open or BeginTransaction failed, trans is still Nothing, so Rollback throws and
            ' this inner Catch shows that error in turn.
            Try
                trans.Rollback()
            Catch ex1 As Exception
                MsgBox(ex1.Message)
            End Try
            ' Runs whether or not the rollback succeeded.
            conn.Close()
        End Try
    End Sub

    Public Function generatestatement(ByVal whatlist As ArrayList, ByVal alphabet As String) As String
        Dim statement As String = ""
        Dim resultstatus As Integer

        ' Counts rows the same way addinsertparameters does, so row n uses placeholder @en.
        Dim index As Integer = 0

        For Each value As String In whatlist
            ' The status is the second-to-last character; for a 12-character value that is
            ' Substring(10, 1). CInt throws on a non-digit, and a value shorter than 2 characters
            ' makes Substring throw. Either one rolls back the whole transaction.
            Dim statusdigit As String = value.Substring(value.Length - 2, 1)
            resultstatus = CInt(statusdigit)
            Dim placeholder As String = "@e" + CStr(index)
            index += 1
            ' The first row has no leading separator; every later row is joined with " , ".
            If statement = "" Then
                ' The status is inlined as a number that has already passed through CInt, so only
                ' the address needs a parameter.
                statement = "(" + placeholder + "," + CStr(resultstatus) + ")"
            Else
                statement = statement + " , " + "(" + placeholder + "," + CStr(resultstatus) + ")"
            End If
        Next

        Return "INSERT IGNORE INTO " + alphabet + "table (EmailID, Result) VALUES " + statement
    End Function

    Private Sub addinsertparameters(ByVal cmd As MySqlCommand, ByVal whatlist As ArrayList)
        ' Placeholders restart at @e0 for every table, so the previous table's parameters must be
        ' cleared first or their names would collide.
        cmd.Parameters.Clear()
        Dim index As Integer = 0
        ' Each value is expected to be at least 2 characters long, as generatestatement already
        ' required.
        For Each value As String In whatlist
            ' Drops the last two characters (the status digit and the one after it) and then one
            ' leading quote, so a 12-character value keeps characters 0 to 9. This must stay in
            ' step with the Substring in generatestatement.
            Dim email As String = value.Remove(value.Length - 2)
            ' A value without a leading quote is bound exactly as it is after the two-character
            ' trim.
            If email.StartsWith("'") Then
                email = email.Substring(1)
            End If
            ' AddWithValue sends the address as a parameter value, so the address text never
            ' becomes part of the SQL string.
            cmd.Parameters.AddWithValue("@e" + CStr(index), email)
            index += 1
        Next
    End Sub
End Class

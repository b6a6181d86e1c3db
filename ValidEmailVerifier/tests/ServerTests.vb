Imports Amazon.DynamoDBv2
Imports Amazon.DynamoDBv2.Model
Imports MySql.Data.MySqlClient
Imports ValidEmailVerifier
Imports Xunit

' Needs MariaDB with the avev schema and moto_server with the emailresources table (.ci/run starts both).
Public Class ServerTests
    Private ReadOnly settings As Global.ValidEmailVerifier.My.MySettings = Global.ValidEmailVerifier.My.MySettings.Default
    ''' <summary>
    ''' xUnit builds a new class instance for each test, so every test gets its own eight hex
    ''' characters. These are put into every address, so Stored and the DynamoDB scan see only this
    ''' test's rows, even though rows from earlier runs stay in the databases.
    ''' </summary>
    Private ReadOnly tag As String = Guid.NewGuid().ToString("N").Substring(0, 8)

    Private Function Stored(ByVal table As String) As List(Of String)
        Dim rows As New List(Of String)
        Using conn As New MySqlConnection(settings.verifydatabase)
            conn.Open()
            Dim cmd As New MySqlCommand("SELECT EmailID, Result FROM " & table & " WHERE EmailID LIKE @tag", conn)
            cmd.Parameters.AddWithValue("@tag", "%" & tag & "%")
            Using reader = cmd.ExecuteReader()
                While reader.Read()
                    ' Result is read as an integer, so every table holds a numeric code rather
                    ' than the status text.
                    rows.Add(reader.GetString(0) & "," & reader.GetInt32(1))
                End While
            End Using
        End Using
        Return rows
    End Function

    <Fact>
    Public Sub InsertStoresTheCheckedRowsAndServerVerifyReadsThemBack()
        Dim form = Ui.Reset()
        ' The last argument becomes the row's DataKeyString, the final outcome; 'Unsuccessful'
        ' below keeps the status 'Valid' but is stored with code 2.
        Ui.AddRow(form, "ann" & tag & "@x.com", "Valid", "Valid")
        Ui.AddRow(form, "bob" & tag & "@x.com", "Invalid", "Invalid")
        Ui.AddRow(form, "7up" & tag & "@x.com", "Valid", "Valid")
        Ui.AddRow(form, "cat" & tag & "@x.com", "Valid", "Unsuccessful")
        ' A row with no status or key is unchecked; the assertions show it reaches no table, so
        ' dtable stays empty.
        Ui.AddRow(form, "dan" & tag & "@x.com")
        ' The two arrays are built from the rows in the list. The assertions show the table is
        ' picked from the first character of the address: ann to atable, bob to btable, 7up (a
        ' digit) to numtable, and any Unsuccessful row to unsuccesstable.
        Ui.Run(Sub() Call New VerifyServerInsert().insertintodatabase(SaveOperation.getdesirednodesarray(), SaveOperation.getdesirednodesunsuccessfullarray()))
        Assert.Empty(Ui.Messages)
        Assert.Equal({"ann" & tag & "@x.com,1"}, Stored("atable"))
        Assert.Equal({"bob" & tag & "@x.com,0"}, Stored("btable"))
        Assert.Equal({"7up" & tag & "@x.com,1"}, Stored("numtable"))
        Assert.Equal({"cat" & tag & "@x.com,2"}, Stored("unsuccesstable"))
        Assert.Empty(Stored("dtable"))
        ' Only stored addresses come back, each as "address,code". dan was never stored, and the
        ' capitalised Ann entry adds nothing to the result.
        Dim found = Ui.Run(Function() New verifyserver().startserververify(New ArrayList From {"ann" & tag & "@x.com", "bob" & tag & "@x.com", "7up" & tag & "@x.com", "dan" & tag & "@x.com", "Ann" & tag & "@x.com"}))
        Assert.Equal({"ann" & tag & "@x.com,1", "bob" & tag & "@x.com,0", "7up" & tag & "@x.com,1"}, found.Cast(Of String))
    End Sub

    <Fact>
    Public Sub AddressesWithQuotesOrCommasAreStoredAndFoundAgain()
        Ui.Reset()
        ' Each entry of the first list is an address with a one-character result code appended:
        ' "…@x.com1" stores code 1 and "…@x.com0" stores code 0.
        Ui.Run(Sub() Call New VerifyServerInsert().insertintodatabase(New ArrayList From {"o'neil" & tag & "@x.com1", "e,ve" & tag & "@x.com0"}, New ArrayList))
        Assert.Empty(Ui.Messages)
        ' The comma is removed before storing, so "e,ve<tag>@x.com" is held as "eve<tag>@x.com",
        ' which keeps the "address,result" form unambiguous.
        Assert.Equal({"eve" & tag & "@x.com,0"}, Stored("etable"))
        Dim found = Ui.Run(Function() New verifyserver().startserververify(New ArrayList From {"o'neil" & tag & "@x.com", "e,ve" & tag & "@x.com"}))
        Assert.Equal(2, found.Count)
        ' The results are not in input order: eve comes first although o'neil was asked for first.
        Assert.Equal("eve" & tag & "@x.com,0", found(0))
        ' Only the end of the quoted address is checked, because the shown code does not pin down
        ' how the part before "neil" is stored.
        Assert.EndsWith("neil" & tag & "@x.com,1", found(1).ToString())
    End Sub

    <Fact>
    Public Sub AFailingInsertRollsBackTheWholeTransaction()
        Ui.Reset()
        ' "X" is not a valid code, so the second insert fails. One message is shown, and the amy
        ' row that came before it is missing as well, which shows that both inserts share one
        ' transaction.
        Ui.Run(Sub() Call New VerifyServerInsert().insertintodatabase(New ArrayList From {"amy" & tag & "@x.com1", "ben" & tag & "@x.comX"}, New ArrayList))
        Assert.Single(Ui.Messages)
        Assert.Empty(Stored("atable"))
        Assert.Empty(Stored("btable"))
    End Sub

    <Fact>
    Public Sub AnEmptyListInsertsNothingAndFindsNothing()
        Ui.Reset()
        Ui.Run(Sub() Call New VerifyServerInsert().insertintodatabase(New ArrayList, New ArrayList))
        Assert.Empty(Ui.Messages)
        ' An empty lookup list returns an empty collection and shows no message box.
        Assert.Empty(New verifyserver().startserververify(New ArrayList))
        Assert.Empty(Ui.Messages)
    End Sub

    <Fact>
    Public Sub ProcessWriteStoresEachCheckedRowInDynamoDB()
        Dim form = Ui.Reset()
        Ui.AddRow(form, "v" & tag & "@x.com", "Valid", "Valid")
        Ui.AddRow(form, "i" & tag & "@x.com", "Invalid", "Invalid")
        Ui.AddRow(form, "n" & tag & "@x.com")
        Ui.Run(Sub() Call New ProcessDynamo().ProcessWrite())
        ' The fixed "test" credentials are only there so that the client can be built.
        Dim client As New AmazonDynamoDBClient(New Amazon.Runtime.BasicAWSCredentials("test", "test"), Amazon.RegionEndpoint.USEast1)
        Dim items As List(Of Dictionary(Of String, AttributeValue)) = Nothing
        ' The test polls every 200 ms for up to 30 s because the write may finish after
        ' ProcessWrite returns. It waits for two items, since the unchecked "n" row is never
        ' written.
        Dim until = DateTime.Now.AddSeconds(30)
        Do
            Threading.Thread.Sleep(200)
            items = client.ScanAsync(New ScanRequest("emailresources")).Result.Items.Where(Function(i) i("email").S.Contains(tag)).OrderBy(Function(i) i("email").S).ToList()
        Loop Until items.Count >= 2 OrElse DateTime.Now > until
        Assert.Equal({"i" & tag & "@x.com:Invalid", "v" & tag & "@x.com:Valid"}, items.Select(Function(i) i("email").S & ":" & i("result").S))
        ' The DateTime attribute holds the UTC date as a short date string in the current culture.
        ' Items are sorted by address, so items(0) is the "i" row.
        Assert.Equal(DateTime.UtcNow.ToShortDateString(), items(0)("DateTime").S)
    End Sub

    <Fact>
    Public Sub LicenceCallsAreRefusedWithoutTheLicenceServer()
        ' With no licence server reachable, each call answers False, and the days-left call
        ' answers "0,none".
        Assert.False(CheckLicense.Checklicense())
        Assert.False(CheckLicense.returnlicensekey("key", "machine"))
        Assert.False(CheckLicense.unregisterlicense("key"))
        Assert.False(ReturnVerifierLicenseStatus.Returnlicensestatus("key"))
        Assert.Equal("0,none", ReturnVerifierLicenseStatus.Returndaysleft("key"))
    End Sub

    <Fact>
    Public Sub EncryptionRoundTripsAndAnswersFalseOnAWrongKeyOrBadInput()
        Dim secret = EncryptionClass.Encrypt("list of 20 addresses", "first key")
        Assert.Equal("list of 20 addresses", EncryptionClass.Decrypt(secret, "first key"))
        ' Decrypt does not throw on a wrong key or on input that is not Base64; it returns the
        ' text "False", so a caller must compare against that string.
        Assert.Equal("False", EncryptionClass.Decrypt(secret, "second key"))
        Assert.Equal("False", EncryptionClass.Decrypt("not base64!", "first key"))
    End Sub
End Class

Imports System.Data.SqlClient

Module CheckLicense
    ''' <summary>
    ''' Whatever Decrypt returns for the stored Fullversion setting is converted to Boolean on
    ''' return, and any exception, including a failed conversion, yields False.
    ''' </summary>
    Public Function Checklicense() As Boolean
        Try

            Return EncryptionClass.Decrypt(My.Settings.Fullversion, "verifier")
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Binds a unique key to a license row on first use. It returns True when the row's stored key
    ''' equals uniquekey, or when that key is empty and gets set to uniquekey. It returns False when
    ''' no row has this license key, when the stored key differs, or when any exception occurs.
    ''' </summary>
    Public Function returnlicensekey(ByVal licensekey As String, ByVal uniquekey As String) As Boolean
        Try
            Dim stakey As String = String.Empty
            Dim connString As String = My.Settings.licenseserver
            Dim conn As SqlConnection
            conn = New SqlConnection(connString)
            conn.Open()
            Dim cmdText As String = "SELECT * FROM emailverifierlicense WHERE amalgatekey=@licensekey"
            Dim sqlCmd As SqlCommand = New SqlCommand(cmdText, conn)
            ' A Nothing license key is sent as an empty string, so it matches only a row whose
            ' amalgatekey is empty.
            sqlCmd.Parameters.AddWithValue("@licensekey", If(licensekey, ""))
            Dim dataReader As SqlClient.SqlDataReader = sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)

            If dataReader.HasRows = True Then
                dataReader.Read()
                ' Column index 1 of SELECT * is read as the stored unique key, so this depends on
                ' the table's column order.
                If Not IsDBNull(dataReader(1)) Then
                    stakey = dataReader(1)
                    If uniquekey = stakey Then
                        returnlicensekey = True
                    Else
                        returnlicensekey = False
                    End If
                Else
                    ' The reader was opened with CloseConnection, so the connection has to be
                    ' reopened before the UPDATE can run on it.
                    dataReader.Close()
                    conn.Close()
                    cmdText = "UPDATE emailverifierlicense SET processkey=@uniquekey WHERE amalgatekey=@licensekey"
                    conn.Open()
                    Dim sqlCmd2 As SqlCommand = New SqlCommand(cmdText, conn)
                    sqlCmd2.Parameters.AddWithValue("@uniquekey", If(uniquekey, ""))
                    sqlCmd2.Parameters.AddWithValue("@licensekey", If(licensekey, ""))
                    Dim result As Integer
                    result = sqlCmd2.ExecuteNonQuery()
                    ' True is returned whatever ExecuteNonQuery reports, even when it reports zero
                    ' rows updated.
                    returnlicensekey = True

                End If

            Else
                returnlicensekey = False
            End If
            dataReader.Close()
            conn.Close()
            conn.Dispose()
            conn = Nothing
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Runs the same lookup as returnlicensekey but only reads, so an empty stored key gives False
    ''' instead of being bound to uniquekey.
    ''' </summary>
    Public Function checklicensevalidity(ByVal licensekey As String, ByVal uniquekey As String) As Boolean
        Dim stakey As String = String.Empty
        Dim connString As String = My.Settings.licenseserver
        Dim conn As SqlConnection
        conn = New SqlConnection(connString)
        ' If the connection cannot open or the query cannot run, a message is shown and End stops
        ' the whole application, so callers never get False for a network failure.
        Try
            conn.Open()
        Catch ex As Exception
            MsgBox("Error connecting with license server. Please check your internet connection and try again.")
            End
        End Try

        Dim cmdText As String = "SELECT * FROM emailverifierlicense WHERE amalgatekey=@licensekey"
        Dim sqlCmd As SqlCommand = New SqlCommand(cmdText, conn)
        sqlCmd.Parameters.AddWithValue("@licensekey", If(licensekey, ""))
        Dim dataReader As SqlClient.SqlDataReader
        Try
            dataReader = sqlCmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch ex As Exception
            MsgBox("Error connecting with license server. Please check your internet connection and try again." & " Original Message" & vbNewLine & ex.Message)
            End
        End Try
        
        If dataReader.HasRows = True Then
            dataReader.Read()
            If Not IsDBNull(dataReader(1)) Then
                stakey = dataReader(1)
                If uniquekey = stakey Then
                    checklicensevalidity = True
                Else
                    checklicensevalidity = False
                End If
            Else
                checklicensevalidity = False
            End If

        Else
            checklicensevalidity = False
        End If
        dataReader.Close()
        conn.Close()
        conn.Dispose()
        conn = Nothing
    End Function
    ''' <summary>
    ''' Resets a license by deleting its row and inserting a new one that holds only the key, so the
    ''' other columns take the table defaults. When the stored-key column defaults to NULL, the next
    ''' returnlicensekey call binds a fresh unique key. Any exception returns False, possibly after
    ''' the DELETE has already run.
    ''' </summary>
    Public Function unregisterlicense(ByVal licensekey As String) As Boolean
        Try

            Dim connString As String = My.Settings.licenseserver
            Dim conn As SqlConnection
            conn = New SqlConnection(connString)
            conn.Open()
            Dim cmdText As String = "DELETE FROM emailverifierlicense WHERE amalgatekey=@licensekey"
            Dim sqlCmd As SqlCommand = New SqlCommand(cmdText, conn)
            sqlCmd.Parameters.AddWithValue("@licensekey", If(licensekey, ""))
            Dim result As Integer
            result = sqlCmd.ExecuteNonQuery()
            conn.Close()
            cmdText = "INSERT INTO emailverifierlicense (amalgatekey) VALUES (@licensekey)"
            conn.Open()
            Dim sqlCmd2 As SqlCommand = New SqlCommand(cmdText, conn)
            sqlCmd2.Parameters.AddWithValue("@licensekey", If(licensekey, ""))

            result = sqlCmd2.ExecuteNonQuery()
            conn.Close()
            conn.Dispose()
            conn = Nothing
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


End Module

' Looks up a license key in the VerifierLicense table on the server named in the settings and
' reports on the first matching row. Both functions read column 3 of that row as a whole number of
' days. Returnlicensestatus turns it into yes or no, and Returndaysleft joins it with column 1
' into one comma-separated string. Each call opens and closes its own connection and keeps no
' state between calls.
Imports System.Data.SqlClient
Imports System.Data
Imports Mibera.Bal
Imports Mibera.Fal

Module ReturnVerifierLicenseStatus
    Public Function Returnlicensestatus(ByVal licensekey As String) As Boolean
        Try
            Dim strConnection As String = My.Settings.licenseserver
            Dim sqlConnection1 As New SqlConnection(strConnection)
            sqlConnection1.Open()
            Dim strQuery As String = "SELECT * FROM [vipsmtpuser2].[VerifierLicense] WHERE LicenseKey=@LicenseKey"
            Dim cmdQuery As New SqlCommand(strQuery, sqlConnection1)
            cmdQuery.Parameters.AddWithValue("@LicenseKey", licensekey)
            Dim reader As SqlDataReader = cmdQuery.ExecuteReader(CommandBehavior.CloseConnection)
            Dim datediffent As Integer = 0

            ' When no row matches, the result is never assigned, so the Boolean default False is
            ' returned.
            If reader.HasRows Then
                reader.Read()
                datediffent = CInt(reader(3))
                ' For example, 5 in column 3 gives True, while 0 or a negative count gives False.
                If datediffent > 0 Then
                    Returnlicensestatus = True
                Else
                    Returnlicensestatus = False
                End If

                reader.Close()
            End If

            sqlConnection1.Close()
            sqlConnection1.Dispose()
            sqlConnection1 = Nothing

        Catch ex As Exception
            ' Any failure, such as no connection or a column 3 value that cannot be converted, is
            ' reported as unlicensed.
            Returnlicensestatus = False
        End Try

    End Function
    Public Function Returndaysleft(ByVal licensekey As String) As String
        ' These starting values are kept when no row matches, so the result is then "0,none".
        Dim noofdayleft As String = "none"
        Dim totaldaysleft As Integer = 0
        Try
            Dim strConnection As String = My.Settings.licenseserver
            Dim sqlConnection1 As New SqlConnection(strConnection)
            sqlConnection1.Open()
            Dim strQuery As String = "SELECT * FROM [vipsmtpuser2].VerifierLicense WHERE LicenseKey=@LicenseKey"
            Dim cmdQuery As New SqlCommand(strQuery, sqlConnection1)
            cmdQuery.Parameters.AddWithValue("@LicenseKey", licensekey)
            Dim reader As SqlDataReader = cmdQuery.ExecuteReader(CommandBehavior.CloseConnection)
            Dim datediffent As Integer = 0
            If reader.HasRows Then
                reader.Read()
                datediffent = CInt(reader(3))

                noofdayleft = CStr(reader(1))
                totaldaysleft = datediffent

                reader.Close()
            End If

            sqlConnection1.Close()
            sqlConnection1.Dispose()
            sqlConnection1 = Nothing

            ' For example, 12 in column 3 and "X" in column 1 give "12,X".
            Returndaysleft = totaldaysleft & "," & noofdayleft

        Catch ex As Exception
            ' The count is reset to 0 on error, so callers always get a number before the comma.
            totaldaysleft = 0
            Returndaysleft = totaldaysleft & "," & noofdayleft

        End Try

    End Function
End Module

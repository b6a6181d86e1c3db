' Saves the verification results shown in the main form's AdvTree to the "emailresources" DynamoDB
' table. It builds a client and loads the table, then queues one put per qualifying tree node.
' Each item holds the node text, its fourth cell's text and today's UTC date. It then sends the
' batch and waits for it to finish.
Imports Amazon
Imports Amazon.DynamoDBv2
Imports Amazon.DynamoDBv2.DocumentModel
Imports Amazon.Runtime

Public Class ProcessDynamo
    Sub ProcessWrite()
        Dim credentials As BasicAWSCredentials = New BasicAWSCredentials("YOUR_AWS_ACCESS_KEY_ID", "YOUR_AWS_SECRET_ACCESS_KEY")
        Dim clientConfig = New AmazonDynamoDBConfig
        Dim endpoint = RegionEndpoint.GetBySystemName("us-east-1")
        clientConfig.RegionEndpoint = RegionEndpoint.USEast1
        Dim dynamoDBClient = New AmazonDynamoDBClient(credentials, endpoint)
        Dim emailTable As Table = Table.LoadTable(dynamoDBClient, "emailresources")
        Dim batchWrite As DocumentBatchWrite = emailTable.CreateBatchWrite()

        For Each n As DevComponents.AdvTree.Node In Form1.AdvTree1.Nodes
            ' Cells(3) is the fourth cell, so nodes with three or fewer cells are skipped.
            If n.Cells.Count > 3 Then
                Dim dctadd As New Document
                dctadd("email") = n.Text
                dctadd("result") = n.Cells(3).Text
                dctadd("DateTime") = DateTime.UtcNow.ToShortDateString
                batchWrite.AddDocumentToPut(dctadd)
            End If

        Next

        ' Blocks until the batch finishes, so the client is disposed only after every put has been
        ' sent.
        batchWrite.ExecuteAsync().Wait()
        dynamoDBClient.Dispose()

    End Sub

End Class

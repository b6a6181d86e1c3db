''' <summary>
''' Reads the clipboard's current contents as plain text, and returns Nothing when there is no data
''' object or it offers no text format.
''' </summary>
Module ClipboardFunction

    Public Function GetClipboardText() As String
        Dim cliptext As String
        ' Mono hands back Nothing for an empty clipboard.
        Dim clipdata As IDataObject = Clipboard.GetDataObject()
        If clipdata IsNot Nothing AndAlso clipdata.GetDataPresent(DataFormats.Text) Then
            cliptext = CStr(clipdata.GetData(DataFormats.Text))
        Else
            cliptext = Nothing
        End If
        Return cliptext
    End Function

End Module

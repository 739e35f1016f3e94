' Placeholder of the application-server stand-in's database part: the SQL queries, documents and
' DAD update that the real server keeps in its database. The stand-in's database helper replaces
' this file whole; until then every database request is answered with an error.
Public Module Database

    ''' Called once at start with the data folder.
    Public Sub Init(ByVal strDataFolder As String)
    End Sub

    ''' Answers a database request element (sql-query, get-document, save-document, update-dad); Nothing when the element is not one of those.
    Public Function Answer(ByVal objReq As System.Xml.XmlElement, ByVal objOut As System.Xml.XmlDocument) As System.Xml.XmlElement
        Select Case objReq.LocalName
            Case "sql-query", "get-document", "save-document", "update-dad"
                Dim objErr As System.Xml.XmlElement = objOut.CreateElement("error")
                objErr.SetAttribute("number", "503")
                objErr.SetAttribute("detail", "The stand-in server has no database: '" & objReq.LocalName & "' is not answered.")
                Return objErr
        End Select
        Return Nothing
    End Function

    ''' Runs one SQL select with named parameters (@name in the SQL) and gives the rows, column alias -> value.
    Public Function RunSelect(ByVal strSql As String, ByVal objParams As System.Collections.Generic.Dictionary(Of String, String)) As System.Collections.Generic.List(Of System.Collections.Generic.Dictionary(Of String, String))
        Throw New InvalidOperationException("The stand-in server has no database to run the select on.")
    End Function

End Module

' Stand-in for the database side of the application server (the real server keeps the application's
' data in MS SQL Server and is not to be had here). It keeps the data in MariaDB through the
' MySqlConnector package and answers the requests the program sends about it:
'   sql-query      runs each select as sent, after turning the few MS SQL Server forms into MariaDB's
'                  (TOP n, GETDATE(), DATEADD, dbo., CAST(... AS varchar) and the table-name marker -!-);
'   get-document   reads documents as rows of the tables of their DAD document;
'   save-document  writes them back (new documents and rows on '#' keys, changed fields, deleted rows);
'   update-dad     creates or alters the tables and columns of the DAD files in <data>\database\.
' The connection is a MySqlConnector connection string in <data>\db-connection.txt (one line; lines
' starting with # are skipped); without that file it is the local server's socket, the current user
' and the database "sellavan". The database is created when it is missing.
Public Module Database

    ''' One field of a DAD array: a column of the array's table.
    Private Class DadField
        Public Name As String
        Public DType As String
        Public XSource As String
        Public XdsId As String
        Public Join As String
        Public XJoin As String
        Public DefaultValue As String
        Public HasDefault As Boolean
    End Class

    ''' One DAD array: a table, its fields, the path of its rows in the document and its sub-arrays.
    Private Class DadArray
        Public Id As String
        Public Table As String
        Public Basic As Boolean
        Public ParentId As String
        Public KeyName As String
        Public Path As String = ""
        Public Fields As New List(Of DadField)
        Public Children As New List(Of DadArray)
    End Class

    ''' One DAD document: its main array and all its arrays by id.
    Private Class DadDocument
        Public Name As String
        Public Main As DadArray
        Public Arrays As New Dictionary(Of String, DadArray)
    End Class

    Private mstrDataFolder As String = ""
    Private mstrConnection As String = ""
    Private mstrDatabase As String = ""
    Private mobjDocs As New Dictionary(Of String, DadDocument)
    Private mlngDadFiles As Integer

    ''' Called once at start with the data folder.
    Public Sub Init(ByVal strDataFolder As String)
        Dim objBuilder As MySqlConnector.MySqlConnectionStringBuilder
        Dim strFile As String
        Dim strLine As String
        Dim strConn As String = ""

        mstrDataFolder = strDataFolder
        strFile = System.IO.Path.Combine(strDataFolder, "db-connection.txt")
        If System.IO.File.Exists(strFile) Then
            For Each strLine In System.IO.File.ReadAllLines(strFile)
                If strLine.Trim() <> "" And Not strLine.Trim().StartsWith("#") Then strConn = strLine.Trim() : Exit For
            Next
        End If
        If strConn = "" Then strConn = "Server=/run/mysqld/mysqld.sock;Protocol=Unix;User ID=" & Environment.UserName & ";Database=sellavan"

        objBuilder = New MySqlConnector.MySqlConnectionStringBuilder(strConn)
        ' @name in a select is a parameter where one is given, else a MariaDB user variable; bit
        ' values come back as 1 and 0, as MS SQL Server gives them.
        objBuilder.AllowUserVariables = True
        objBuilder.TreatTinyAsBoolean = False
        objBuilder.ConvertZeroDateTime = True
        objBuilder.IgnoreCommandTransaction = True
        mstrDatabase = objBuilder.Database
        mstrConnection = objBuilder.ConnectionString

        LoadDads()
    End Sub

    ''' Answers a database request element (sql-query, get-document, save-document, update-dad);
    ''' Nothing when the element is not one of those.
    Public Function Answer(ByVal objReq As System.Xml.XmlElement, ByVal objOut As System.Xml.XmlDocument) As System.Xml.XmlElement
        Select Case objReq.LocalName
            Case "sql-query" : Return AnswerSqlQuery(objReq, objOut)
            Case "get-document" : Return AnswerGetDocument(objReq, objOut)
            Case "save-document" : Return AnswerSaveDocument(objReq, objOut)
            Case "update-dad" : Return AnswerUpdateDad(objOut)
        End Select
        Return Nothing
    End Function

    ''' Runs one SQL select with named parameters (@name in the SQL) and gives the rows, column alias
    ''' -> value (a NULL value gives no entry).
    Public Function RunSelect(ByVal strSql As String, ByVal objParams As Dictionary(Of String, String)) As List(Of Dictionary(Of String, String))
        Dim objRows As New List(Of Dictionary(Of String, String))
        Dim objRow As Dictionary(Of String, String)
        Dim strName As String
        Dim intCol As Integer

        Using objConn As MySqlConnector.MySqlConnection = OpenConnection()
            Using objCmd As New MySqlConnector.MySqlCommand(ToMariaDbSql(strSql), objConn)
                If Not objParams Is Nothing Then
                    For Each strName In objParams.Keys
                        objCmd.Parameters.AddWithValue(IIf(strName.StartsWith("@"), strName, "@" & strName), objParams(strName))
                    Next
                End If
                Using objReader As MySqlConnector.MySqlDataReader = objCmd.ExecuteReader()
                    While objReader.Read()
                        objRow = New Dictionary(Of String, String)
                        For intCol = 0 To objReader.FieldCount - 1
                            If Not objReader.IsDBNull(intCol) And Not objRow.ContainsKey(objReader.GetName(intCol)) Then
                                objRow.Add(objReader.GetName(intCol), FormatSqlValue(objReader, intCol))
                            End If
                        Next
                        objRows.Add(objRow)
                    End While
                End Using
            End Using
        End Using
        Return objRows
    End Function

    '--- sql-query ------------------------------------------------------------------------------------------------

    ''' One result[@type] per select, its rows with the column aliases as attributes; a select that
    ''' fails gives error[@type @number @detail] in its place, as the tools read it.
    Private Function AnswerSqlQuery(ByVal objReq As System.Xml.XmlElement, ByVal objOut As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim objResElm As System.Xml.XmlElement = objOut.CreateElement("sql-query-result")
        Dim objResult, objRowElm, objErrElm As System.Xml.XmlElement
        Dim objSelect As System.Xml.XmlElement
        Dim strName As String
        Dim intCol As Integer

        Using objConn As MySqlConnector.MySqlConnection = OpenConnection()
            For Each objSelect In objReq.SelectNodes("select")
                Try
                    Using objCmd As New MySqlConnector.MySqlCommand(ToMariaDbSql(objSelect.InnerText), objConn)
                        Using objReader As MySqlConnector.MySqlDataReader = objCmd.ExecuteReader()
                            objResult = objOut.CreateElement("result")
                            objResult.SetAttribute("type", objSelect.GetAttribute("type"))
                            While objReader.Read()
                                objRowElm = objOut.CreateElement("row")
                                For intCol = 0 To objReader.FieldCount - 1
                                    strName = System.Xml.XmlConvert.EncodeLocalName(objReader.GetName(intCol))
                                    If strName = "" Then strName = "column" & (intCol + 1)
                                    If Not objReader.IsDBNull(intCol) And Not objRowElm.HasAttribute(strName) Then
                                        objRowElm.SetAttribute(strName, FormatSqlValue(objReader, intCol))
                                    End If
                                Next
                                objResult.AppendChild(objRowElm)
                            End While
                            objResElm.AppendChild(objResult)
                        End Using
                    End Using
                Catch ex As MySqlConnector.MySqlException
                    objErrElm = objOut.CreateElement("error")
                    objErrElm.SetAttribute("type", objSelect.GetAttribute("type"))
                    objErrElm.SetAttribute("number", CStr(ex.Number))
                    objErrElm.SetAttribute("detail", ex.Message)
                    objResElm.AppendChild(objErrElm)
                End Try
            Next
        End Using
        Return objResElm
    End Function

    ''' The select as MariaDB takes it. Only MS SQL Server forms outside of quoted text change:
    ''' "dbo." and the table-name marker "-!-" go, GETDATE() is NOW(), DATEADD(part, n, date) is
    ''' DATE_ADD(date, INTERVAL (n) part), CAST(x AS varchar) is CAST(x AS CHAR), CAST(x AS bigint) is
    ''' CAST(x AS SIGNED), CHARINDEX(find, text, start) is LOCATE(find, text, start), and
    ''' "SELECT [DISTINCT] TOP n" becomes a LIMIT n at the end of that select.
    Friend Function ToMariaDbSql(ByVal strSql As String) As String
        Dim strMask As String = MaskQuoted(strSql)
        Dim objEdits As New SortedDictionary(Of Integer, KeyValuePair(Of Integer, String))
        Dim objMatch As System.Text.RegularExpressions.Match
        Dim intEnd As Integer
        Dim intDepth As Integer
        Dim intPos As Integer
        Dim strResult As String
        Dim intKey As Integer
        Const RX As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.IgnoreCase

        ' DATEADD(part, n, date) is DATE_ADD(date, INTERVAL (n) PART), its arguments turned as the rest.
        objMatch = System.Text.RegularExpressions.Regex.Match(strMask, "\bDATEADD\s*\(", RX)
        Do While objMatch.Success
            Dim objArgs As New List(Of String)
            Dim strUnit As String
            intDepth = 0
            intEnd = -1
            intKey = objMatch.Index + objMatch.Length
            For intPos = intKey To strMask.Length - 1
                If strMask(intPos) = "("c Then
                    intDepth += 1
                ElseIf strMask(intPos) = ")"c And intDepth > 0 Then
                    intDepth -= 1
                ElseIf (strMask(intPos) = ","c Or strMask(intPos) = ")"c) And intDepth = 0 Then
                    objArgs.Add(strSql.Substring(intKey, intPos - intKey).Trim())
                    intKey = intPos + 1
                    If strMask(intPos) = ")"c Then intEnd = intPos : Exit For
                End If
            Next
            strUnit = ""
            If objArgs.Count = 3 Then
                Select Case LCase(objArgs(0))
                    Case "year", "yy", "yyyy" : strUnit = "YEAR"
                    Case "quarter", "qq", "q" : strUnit = "QUARTER"
                    Case "month", "mm", "m" : strUnit = "MONTH"
                    Case "day", "dd", "d", "dayofyear", "dy", "y", "weekday", "dw" : strUnit = "DAY"
                    Case "week", "wk", "ww" : strUnit = "WEEK"
                    Case "hour", "hh" : strUnit = "HOUR"
                    Case "minute", "mi", "n" : strUnit = "MINUTE"
                    Case "second", "ss", "s" : strUnit = "SECOND"
                End Select
            End If
            If strUnit = "" Or intEnd < 0 Then Exit Do
            strSql = strSql.Substring(0, objMatch.Index) & "DATE_ADD(" & ToMariaDbSql(objArgs(2)) & ", INTERVAL (" & ToMariaDbSql(objArgs(1)) & ") " & strUnit & ")" & strSql.Substring(intEnd + 1)
            strMask = MaskQuoted(strSql)
            objMatch = System.Text.RegularExpressions.Regex.Match(strMask, "\bDATEADD\s*\(", RX)
        Loop

        ' The forms that are replaced whole: MS SQL Server's pattern, MariaDB's text.
        For Each astrForm As String() In {New String() {"-!-|\bdbo\.", ""}, New String() {"\bGETDATE\s*\(\s*\)", "NOW()"},
                                          New String() {"\bAS\s+N?VARCHAR\s*\)", "AS CHAR)"}, New String() {"\bAS\s+BIGINT\s*\)", "AS SIGNED)"}}
            For Each objMatch In System.Text.RegularExpressions.Regex.Matches(strMask, astrForm(0), RX)
                objEdits(objMatch.Index) = New KeyValuePair(Of Integer, String)(objMatch.Length, astrForm(1))
            Next
        Next
        ' CHARINDEX(find, text, start) searches from 1 for a start up to 1; LOCATE(find, text, 0) finds nothing
        For Each objMatch In System.Text.RegularExpressions.Regex.Matches(strMask, "\bCHARINDEX\s*\(([^()]*),\s*(\d+)\s*\)", RX)
            objEdits(objMatch.Index) = New KeyValuePair(Of Integer, String)(objMatch.Length, "LOCATE(" & strSql.Substring(objMatch.Groups(1).Index, objMatch.Groups(1).Length) & ", " & Math.Max(1, CInt(objMatch.Groups(2).Value)) & ")")
        Next
        For Each objMatch In System.Text.RegularExpressions.Regex.Matches(strMask, "\bSELECT(\s+DISTINCT)?(\s+TOP(\s*\(\s*(\d+)\s*\)|\s+(\d+)\b))", RX)
            objEdits(objMatch.Groups(2).Index) = New KeyValuePair(Of Integer, String)(objMatch.Groups(2).Length, "")
            ' The select ends at the bracket that closes the one it stands in, or at the end.
            intDepth = 0
            intEnd = strMask.Length
            For intPos = objMatch.Index + objMatch.Length To strMask.Length - 1
                If strMask(intPos) = "("c Then
                    intDepth += 1
                ElseIf strMask(intPos) = ")"c Then
                    If intDepth = 0 Then intEnd = intPos : Exit For
                    intDepth -= 1
                End If
            Next
            Do While intEnd > 0 AndAlso (Char.IsWhiteSpace(strMask(intEnd - 1)) Or strMask(intEnd - 1) = ";"c)
                intEnd -= 1
            Loop
            objEdits(intEnd) = New KeyValuePair(Of Integer, String)(0, " LIMIT " & objMatch.Groups(4).Value & objMatch.Groups(5).Value)
        Next

        strResult = strSql
        For intKey = objEdits.Count - 1 To 0 Step -1
            intPos = objEdits.Keys(intKey)
            strResult = strResult.Substring(0, intPos) & objEdits(intPos).Value & strResult.Substring(intPos + objEdits(intPos).Key)
        Next
        Return strResult
    End Function

    ''' The text with the inside of '...', "..." and `...` blanked out, so that no form is looked for
    ''' in quoted text.
    Private Function MaskQuoted(ByVal strSql As String) As String
        Dim chrMask() As Char = strSql.ToCharArray()
        Dim chrQuote As Char = Nothing
        Dim blnIn As Boolean
        Dim intPos As Integer

        For intPos = 0 To chrMask.Length - 1
            If blnIn Then
                If chrMask(intPos) = chrQuote Then
                    blnIn = False
                Else
                    chrMask(intPos) = " "c
                End If
            ElseIf chrMask(intPos) = "'"c Or chrMask(intPos) = """"c Or chrMask(intPos) = "`"c Then
                blnIn = True
                chrQuote = chrMask(intPos)
            End If
        Next
        Return New String(chrMask)
    End Function

    ''' A value as MS SQL Server gives it in XML: dates as yyyy-MM-dd, date and time as
    ''' yyyy-MM-ddTHH:mm:ss, times as the datetime it keeps them in (1900-01-01THH:mm:ss, as the
    ''' csv export reads them), numbers with a dot.
    Private Function FormatSqlValue(ByVal objReader As MySqlConnector.MySqlDataReader, ByVal intCol As Integer) As String
        Dim objValue As Object = objReader.GetValue(intCol)

        If TypeOf objValue Is DateTime Then
            If objReader.GetDataTypeName(intCol).ToUpperInvariant() = "DATE" Then Return CDate(objValue).ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)
            Return FormatDateTime(CDate(objValue))
        ElseIf TypeOf objValue Is TimeSpan Then
            Return "1900-01-01T" & FormatTime(CType(objValue, TimeSpan))
        ElseIf TypeOf objValue Is Byte() Then
            Return Convert.ToBase64String(CType(objValue, Byte()))
        ElseIf TypeOf objValue Is IFormattable Then
            Return CType(objValue, IFormattable).ToString(Nothing, System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return CStr(objValue)
    End Function

    Private Function FormatDateTime(ByVal dtmValue As DateTime) As String
        If dtmValue.Millisecond <> 0 Then Return dtmValue.ToString("yyyy-MM-ddTHH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture)
        Return dtmValue.ToString("yyyy-MM-ddTHH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function FormatTime(ByVal tspValue As TimeSpan) As String
        Return New DateTime(tspValue.Ticks Mod TimeSpan.TicksPerDay).ToString("HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    '--- update-dad -----------------------------------------------------------------------------------------------

    ''' Reads the DAD files under <data>\database\ again and makes each table of their arrays exist
    ''' with each field as a column: missing tables are created, missing columns added, and columns
    ''' whose type the DAD changed are altered. Nothing is dropped.
    Private Function AnswerUpdateDad(ByVal objOut As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim objTables As New Dictionary(Of String, Dictionary(Of String, DadField))(StringComparer.OrdinalIgnoreCase)
        Dim objOrder As New List(Of String)
        Dim objExisting As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
        Dim objDoc As DadDocument
        Dim objArr As DadArray
        Dim objFld As DadField
        Dim objCols As Dictionary(Of String, DadField)
        Dim objHave As Dictionary(Of String, String)
        Dim objResElm As System.Xml.XmlElement
        Dim objParts As List(Of String)
        Dim strTable, strKey, strType As String
        Dim intCreated, intAdded, intAltered As Integer

        LoadDads()
        If mlngDadFiles = 0 Then Throw New ApplicationException("No DAD file in " & System.IO.Path.Combine(mstrDataFolder, "database") & ".")

        ' Arrays of the documents themselves first, so that their definition of a table wins over
        ' the foreign arrays that only read it.
        For Each blnBasic As Boolean In New Boolean() {True, False}
            For Each objDoc In mobjDocs.Values
                For Each objArr In objDoc.Arrays.Values
                    If objArr.Basic = blnBasic Then
                        If Not objTables.ContainsKey(objArr.Table) Then
                            objTables.Add(objArr.Table, New Dictionary(Of String, DadField)(StringComparer.OrdinalIgnoreCase))
                            objOrder.Add(objArr.Table)
                        End If
                        For Each objFld In objArr.Fields
                            If Not objTables(objArr.Table).ContainsKey(objFld.Name) Then objTables(objArr.Table).Add(objFld.Name, objFld)
                        Next
                    End If
                Next
            Next
        Next

        Using objConn As MySqlConnector.MySqlConnection = OpenConnection()
            Using objCmd As New MySqlConnector.MySqlCommand("SELECT TABLE_NAME, COLUMN_NAME, COLUMN_TYPE FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE()", objConn)
                Using objReader As MySqlConnector.MySqlDataReader = objCmd.ExecuteReader()
                    While objReader.Read()
                        If Not objExisting.ContainsKey(objReader.GetString(0)) Then objExisting.Add(objReader.GetString(0), New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase))
                        objExisting(objReader.GetString(0))(objReader.GetString(1)) = objReader.GetString(2)
                    End While
                End Using
            End Using

            For Each strTable In objOrder
                objCols = objTables(strTable)
                strKey = IIf(objCols.ContainsKey("pdk"), "pdk", IIf(objCols.ContainsKey("psk"), "psk", ""))
                If Not objExisting.ContainsKey(strTable) Then
                    objParts = New List(Of String)
                    For Each objFld In objCols.Values
                        If objFld.Name.Equals(strKey, StringComparison.OrdinalIgnoreCase) Then
                            objParts.Add(QuoteName(objFld.Name) & " BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY")
                        Else
                            objParts.Add(QuoteName(objFld.Name) & " " & ColumnDefinition(objFld))
                        End If
                    Next
                    If objCols.ContainsKey("tdk") Then objParts.Add("INDEX (" & QuoteName("tdk") & ")")
                    If objCols.ContainsKey("tak") Then objParts.Add("INDEX (" & QuoteName("tak") & ")")
                    ExecuteDdl(objConn, "CREATE TABLE " & QuoteName(strTable) & " (" & String.Join(", ", objParts) & ") ENGINE=InnoDB DEFAULT CHARSET=utf8mb4 COLLATE=utf8mb4_unicode_ci")
                    intCreated += 1
                Else
                    objHave = objExisting(strTable)
                    For Each objFld In objCols.Values
                        If objFld.Name.Equals(strKey, StringComparison.OrdinalIgnoreCase) Then
                            If Not objHave.ContainsKey(objFld.Name) Then
                                ExecuteDdl(objConn, "ALTER TABLE " & QuoteName(strTable) & " ADD COLUMN " & QuoteName(objFld.Name) & " BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY")
                                intAdded += 1
                            End If
                        ElseIf Not objHave.ContainsKey(objFld.Name) Then
                            ExecuteDdl(objConn, "ALTER TABLE " & QuoteName(strTable) & " ADD COLUMN " & QuoteName(objFld.Name) & " " & ColumnDefinition(objFld))
                            intAdded += 1
                        Else
                            strType = ColumnType(objFld.DType)
                            If NormalType(strType) <> NormalType(objHave(objFld.Name)) Then
                                ExecuteDdl(objConn, "ALTER TABLE " & QuoteName(strTable) & " MODIFY COLUMN " & QuoteName(objFld.Name) & " " & ColumnDefinition(objFld))
                                intAltered += 1
                            End If
                        End If
                    Next
                End If
            Next
        End Using

        objResElm = objOut.CreateElement("update-dad")
        objResElm.SetAttribute("status", "ok")
        objResElm.SetAttribute("dad-files", CStr(mlngDadFiles))
        objResElm.SetAttribute("documents", CStr(mobjDocs.Count))
        objResElm.SetAttribute("tables", CStr(objOrder.Count))
        objResElm.SetAttribute("created", CStr(intCreated))
        objResElm.SetAttribute("columns-added", CStr(intAdded))
        objResElm.SetAttribute("columns-altered", CStr(intAltered))
        Return objResElm
    End Function

    Private Sub ExecuteDdl(ByVal objConn As MySqlConnector.MySqlConnection, ByVal strDdl As String)
        Using objCmd As New MySqlConnector.MySqlCommand(strDdl, objConn)
            objCmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function QuoteName(ByVal strName As String) As String
        Return "`" & strName.Replace("`", "``") & "`"
    End Function

    Private Function ColumnDefinition(ByVal objFld As DadField) As String
        Dim strType As String = ColumnType(objFld.DType)
        ' A flag has a value in every row, as a bit column has in MS SQL Server.
        If strType = "TINYINT(1)" Then Return strType & " NOT NULL DEFAULT 0"
        Return strType & " NULL"
    End Function

    ''' The MariaDB type of a DAD d-type: numb(p,s) and curr(p,s,'x') DECIMAL, char/varc/text(n)
    ''' VARCHAR(n) up to 255 characters and TEXT above, bool TINYINT(1), date DATE, datetime and dttm
    ''' DATETIME, time TIME, keys BIGINT; file, image and any other type TEXT.
    Private Function ColumnType(ByVal strDType As String) As String
        Dim strKind As String = LCase(Left(Trim(strDType), 4))
        Dim strArgs() As String = ArgumentsOf(strDType)
        Dim intLen, intPrec, intScale As Integer

        Select Case strKind
            Case "num-", "nkey"
                Return "BIGINT"
            Case "numb", "curr"
                If strArgs.Length >= 1 AndAlso Integer.TryParse(strArgs(0), intPrec) Then
                    If strArgs.Length < 2 OrElse Not Integer.TryParse(strArgs(1), intScale) Then intScale = 0
                    intPrec = Math.Max(1, Math.Min(65, intPrec))
                    intScale = Math.Max(0, Math.Min(Math.Min(30, intPrec), intScale))
                    Return "DECIMAL(" & intPrec & "," & intScale & ")"
                End If
                Return "DECIMAL(38,10)"
            Case "char", "varc", "text"
                If strArgs.Length >= 1 AndAlso Integer.TryParse(strArgs(0), intLen) AndAlso intLen > 0 AndAlso intLen <= 255 Then Return "VARCHAR(" & intLen & ")"
                Return "TEXT"
            Case "bool"
                Return "TINYINT(1)"
            Case "date"
                If LCase(Trim(strDType)).StartsWith("datetime") Then Return "DATETIME"
                Return "DATE"
            Case "dttm"
                Return "DATETIME"
            Case "time"
                Return "TIME"
        End Select
        Return "TEXT"
    End Function

    Private Function ArgumentsOf(ByVal strDType As String) As String()
        Dim intOpen As Integer = strDType.IndexOf("("c)
        Dim intClose As Integer = strDType.LastIndexOf(")"c)
        Dim strArgs() As String
        Dim intI As Integer

        If intOpen < 0 Or intClose < intOpen Then Return New String() {}
        strArgs = strDType.Substring(intOpen + 1, intClose - intOpen - 1).Split(","c)
        For intI = 0 To strArgs.Length - 1
            strArgs(intI) = strArgs(intI).Trim()
        Next
        Return strArgs
    End Function

    ''' A column type without the display width of integers, so that BIGINT and bigint(20) agree.
    Private Function NormalType(ByVal strType As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(LCase(strType), "^(bigint|int)\(\d+\)", "$1").Replace(" ", "")
    End Function

    '--- the DAD --------------------------------------------------------------------------------------------------

    ''' Reads every DAD file (root element DAD) under <data>\database\: the documents, their arrays and
    ''' fields. A document that several files hold (one DAD per role, the history DAD) has the arrays
    ''' and fields of all of them, the roles' dad.xml first; what a history DAD marks off is left out.
    Private Sub LoadDads()
        Dim strFolder As String = System.IO.Path.Combine(mstrDataFolder, "database")
        Dim objDocElms As New Dictionary(Of String, List(Of System.Xml.XmlElement))
        Dim objDom As System.Xml.XmlDocument
        Dim objDocElm As System.Xml.XmlElement
        Dim objDoc As DadDocument
        Dim strFile As String

        mobjDocs = New Dictionary(Of String, DadDocument)
        mlngDadFiles = 0
        If Not System.IO.Directory.Exists(strFolder) Then Exit Sub

        For Each strFile In System.IO.Directory.GetFiles(strFolder, "*.xml", System.IO.SearchOption.AllDirectories).OrderBy(Function(s As String) If(System.IO.Path.GetFileName(s).ToLowerInvariant() = "dad.xml", 0, 1)).ThenBy(Function(s As String) s, StringComparer.Ordinal)
            objDom = New System.Xml.XmlDocument
            Try
                objDom.Load(strFile)
            Catch ex As System.Xml.XmlException
                Continue For
            End Try
            If objDom.DocumentElement Is Nothing OrElse objDom.DocumentElement.LocalName <> "DAD" Then Continue For
            mlngDadFiles += 1
            For Each objDocElm In objDom.SelectNodes("/DAD/DocumentGroup/document[@name and not(@off='true')]")
                If Not objDocElms.ContainsKey(objDocElm.GetAttribute("name")) Then objDocElms.Add(objDocElm.GetAttribute("name"), New List(Of System.Xml.XmlElement))
                objDocElms(objDocElm.GetAttribute("name")).Add(objDocElm)
            Next
        Next

        For Each strName As String In objDocElms.Keys
            objDoc = ReadDadDocument(strName, objDocElms(strName))
            If Not objDoc.Main Is Nothing Then mobjDocs.Add(objDoc.Name, objDoc)
        Next
    End Sub

    Private Function ReadDadDocument(ByVal strName As String, ByVal objDocElms As List(Of System.Xml.XmlElement)) As DadDocument
        Dim objDoc As New DadDocument
        Dim objArrElm, objFldElm As System.Xml.XmlElement
        Dim objArr As DadArray
        Dim objFld As DadField

        objDoc.Name = strName
        For Each objDocElm As System.Xml.XmlElement In objDocElms
            For Each objArrElm In objDocElm.SelectNodes("array[@id and @table and not(@off='true')]")
                If objDoc.Arrays.ContainsKey(objArrElm.GetAttribute("id")) Then
                    objArr = objDoc.Arrays(objArrElm.GetAttribute("id"))
                Else
                    objArr = New DadArray
                    objArr.Id = objArrElm.GetAttribute("id")
                    objArr.Table = objArrElm.GetAttribute("table")
                    objArr.Basic = LCase(objArrElm.GetAttribute("basic")) = "true"
                    objArr.ParentId = objArrElm.GetAttribute("key-prev")
                End If
                For Each objFldElm In objArrElm.SelectNodes("field[@name and not(@off='true')]")
                    If objArr.Fields.Exists(Function(f As DadField) f.Name = objFldElm.GetAttribute("name")) Then Continue For
                    objFld = New DadField
                    objFld.Name = objFldElm.GetAttribute("name")
                    objFld.DType = objFldElm.GetAttribute("d-type")
                    objFld.XSource = objFldElm.GetAttribute("x-source")
                    objFld.XdsId = objFldElm.GetAttribute("xds-id")
                    objFld.Join = objFldElm.GetAttribute("join")
                    objFld.XJoin = objFldElm.GetAttribute("xjoin")
                    objFld.HasDefault = objFldElm.HasAttribute("default")
                    objFld.DefaultValue = objFldElm.GetAttribute("default")
                    Select Case LCase(objFld.Name)
                        Case "pdk", "psk"
                            objArr.KeyName = LCase(objFld.Name)
                            If objArr.KeyName = "psk" Then objArr.Path = objFld.XSource
                        Case "tak"
                            objArr.ParentId = objFld.Join
                    End Select
                    objArr.Fields.Add(objFld)
                Next
                If objArr.KeyName <> "" And Not objDoc.Arrays.ContainsKey(objArr.Id) Then objDoc.Arrays.Add(objArr.Id, objArr)
            Next
        Next
        For Each objArr In objDoc.Arrays.Values
            If objArr.Basic Then
                If objArr.KeyName = "pdk" And objDoc.Main Is Nothing Then
                    objDoc.Main = objArr
                ElseIf objArr.KeyName = "psk" AndAlso objDoc.Arrays.ContainsKey(objArr.ParentId) Then
                    objDoc.Arrays(objArr.ParentId).Children.Add(objArr)
                End If
            End If
        Next
        Return objDoc
    End Function

    ''' A field of the document's own data, at its x-source: not a key, not a size or change mark
    ''' that goes with another element.
    Private Function IsValueField(ByVal objFld As DadField) As Boolean
        If objFld.XSource = "" Then Return False
        If IsKeyField(objFld) Then Return False
        ' the DAD step joins the change mark of a count (name_chng) and the size of a file to their
        ' element by join
        If objFld.XdsId = "0" And (objFld.XJoin <> "" And objFld.XJoin <> "0" Or objFld.Join <> "" And objFld.Join <> "0") Then Return False
        Return True
    End Function

    Private Function IsKeyField(ByVal objFld As DadField) As Boolean
        Select Case LCase(objFld.Name)
            Case "pdk", "psk", "tdk", "tak" : Return True
        End Select
        Return IsForeignKey(objFld)
    End Function

    ''' fdkN holds the key of a foreign document, fskN the key of a row of one.
    Private Function IsForeignKey(ByVal objFld As DadField) As Boolean
        Return System.Text.RegularExpressions.Regex.IsMatch(objFld.Name, "^f[ds]k\d+$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

    ''' The path of strPath below strBase, without the leading slash; "" for the same path; Nothing
    ''' when strPath is not below strBase.
    Private Function RelativePath(ByVal strPath As String, ByVal strBase As String) As String
        If strPath = strBase Then Return ""
        If strBase = "" Then Return strPath.TrimStart("/"c)
        If strPath.StartsWith(strBase & "/") Then Return strPath.Substring(strBase.Length + 1)
        Return Nothing
    End Function

    Private Function GetDocument(ByVal strType As String) As DadDocument
        If Not mobjDocs.ContainsKey(strType) Then Throw New ApplicationException("The document type '" & strType & "' is in no DAD of the server (update-dad takes up an installed DAD).")
        Return mobjDocs(strType)
    End Function

    '--- get-document ---------------------------------------------------------------------------------------------

    ''' document-set with one element per document found, named after its type, with its dkey.
    Private Function AnswerGetDocument(ByVal objReq As System.Xml.XmlElement, ByVal objOut As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim objSetElm As System.Xml.XmlElement = objOut.CreateElement("document-set")
        Dim objReqDoc As System.Xml.XmlElement
        Dim objDocElm As System.Xml.XmlElement
        Dim lngKey As Long

        Using objConn As MySqlConnector.MySqlConnection = OpenConnection()
            For Each objReqDoc In objReq.SelectNodes("document")
                If Long.TryParse(objReqDoc.GetAttribute("dkey"), lngKey) Then
                    objDocElm = ReadDocument(objConn, GetDocument(objReqDoc.GetAttribute("type")), lngKey, objOut)
                    If Not objDocElm Is Nothing Then objSetElm.AppendChild(objDocElm)
                End If
            Next
        End Using
        Return objSetElm
    End Function

    Private Function ReadDocument(ByVal objConn As MySqlConnector.MySqlConnection, ByVal objDoc As DadDocument, ByVal lngKey As Long, ByVal objOut As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim objRows As List(Of Dictionary(Of String, Object))
        Dim objDocElm As System.Xml.XmlElement

        objRows = ReadRows(objConn, objDoc.Main.Table, "pdk", lngKey)
        If objRows.Count = 0 Then Return Nothing
        objDocElm = objOut.CreateElement(objDoc.Name)
        objDocElm.SetAttribute("dkey", CStr(lngKey))
        WriteRow(objConn, objDoc, objDoc.Main, objRows(0), objDocElm, lngKey, 0)
        Return objDocElm
    End Function

    Private Function ReadRows(ByVal objConn As MySqlConnector.MySqlConnection, ByVal strTable As String, ByVal strKeyCol As String, ByVal lngKey As Long) As List(Of Dictionary(Of String, Object))
        Dim objRows As New List(Of Dictionary(Of String, Object))
        Dim objRow As Dictionary(Of String, Object)
        Dim intCol As Integer

        Using objCmd As New MySqlConnector.MySqlCommand("SELECT * FROM " & QuoteName(strTable) & " WHERE " & QuoteName(strKeyCol) & " = @key ORDER BY 1", objConn)
            objCmd.Parameters.AddWithValue("@key", lngKey)
            Using objReader As MySqlConnector.MySqlDataReader = objCmd.ExecuteReader()
                While objReader.Read()
                    objRow = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                    For intCol = 0 To objReader.FieldCount - 1
                        objRow(objReader.GetName(intCol)) = objReader.GetValue(intCol)
                    Next
                    objRows.Add(objRow)
                End While
            End Using
        End Using
        Return objRows
    End Function

    ''' Puts one row of objArr into objRowElm: each field at its path below the array's path, the
    ''' foreign keys as @fdk/@fsk with the foreign fields read from the foreign document, and the
    ''' rows of the sub-arrays as elements with @skey.
    Private Sub WriteRow(ByVal objConn As MySqlConnector.MySqlConnection, ByVal objDoc As DadDocument, ByVal objArr As DadArray, ByVal objRow As Dictionary(Of String, Object), ByVal objRowElm As System.Xml.XmlElement, ByVal lngDocKey As Long, ByVal intDepth As Integer)
        Dim objFld As DadField
        Dim objElm As System.Xml.XmlElement
        Dim objChild As DadArray
        Dim objSubRow As Dictionary(Of String, Object)
        Dim strRel As String
        Dim objValue As Object

        For Each objFld In objArr.Fields
            If Not objRow.ContainsKey(objFld.Name) Then Continue For
            strRel = RelativePath(objFld.XSource, objArr.Path)
            If strRel Is Nothing Then Continue For
            objValue = objRow(objFld.Name)
            If IsValueField(objFld) Then
                objElm = PathElement(objRowElm, strRel)
                If Not IsDBNull(objValue) Then objElm.InnerText = FormatFieldValue(objValue, objFld.DType)
            ElseIf IsForeignKey(objFld) And objFld.XSource <> "" Then
                objElm = PathElement(objRowElm, strRel)
                If Not IsDBNull(objValue) Then
                    objElm.SetAttribute(LCase(Left(objFld.Name, 3)), CStr(objValue))
                    If objDoc.Arrays.ContainsKey(objFld.Join) And intDepth < 5 Then
                        WriteForeign(objConn, objDoc, objDoc.Arrays(objFld.Join), CLng(objValue), objRowElm, objArr.Path, intDepth + 1)
                    End If
                End If
            End If
        Next

        If Not objArr.Basic Then Exit Sub
        For Each objChild In objArr.Children
            strRel = RelativePath(objChild.Path, objArr.Path)
            If strRel Is Nothing Or strRel = "" Then Continue For
            For Each objSubRow In ReadRows(objConn, objChild.Table, "tak", CLng(objRow(objArr.KeyName)))
                If objArr Is objDoc.Main OrElse CLng(objSubRow("tdk")) = lngDocKey Then
                    objElm = PathElement(objRowElm, strRel, True)
                    objElm.SetAttribute("skey", CStr(objSubRow("psk")))
                    WriteRow(objConn, objDoc, objChild, objSubRow, objElm, lngDocKey, intDepth)
                End If
            Next
        Next
    End Sub

    ''' The fields of a foreign array (the foreign document's table, read by its pdk or psk) at their
    ''' paths below the row that holds the key.
    Private Sub WriteForeign(ByVal objConn As MySqlConnector.MySqlConnection, ByVal objDoc As DadDocument, ByVal objForArr As DadArray, ByVal lngKey As Long, ByVal objRowElm As System.Xml.XmlElement, ByVal strBasePath As String, ByVal intDepth As Integer)
        Dim objRows As List(Of Dictionary(Of String, Object))
        Dim objFld As DadField
        Dim strRel As String

        If objForArr.Basic Then Exit Sub
        objRows = ReadRows(objConn, objForArr.Table, objForArr.KeyName, lngKey)
        If objRows.Count = 0 Then Exit Sub
        For Each objFld In objForArr.Fields
            If IsValueField(objFld) And objRows(0).ContainsKey(objFld.Name) Then
                strRel = RelativePath(objFld.XSource, strBasePath)
                If Not strRel Is Nothing AndAlso strRel <> "" AndAlso Not IsDBNull(objRows(0)(objFld.Name)) Then
                    PathElement(objRowElm, strRel).InnerText = FormatFieldValue(objRows(0)(objFld.Name), objFld.DType)
                End If
            End If
        Next
    End Sub

    ''' The element at a relative path below objParent, made where missing; with blnNewLast the last
    ''' step is always a new element (a row of a repeated part).
    Private Function PathElement(ByVal objParent As System.Xml.XmlElement, ByVal strRel As String, Optional ByVal blnNewLast As Boolean = False) As System.Xml.XmlElement
        Dim strSteps() As String
        Dim objElm As System.Xml.XmlElement = objParent
        Dim objNext As System.Xml.XmlElement
        Dim intI As Integer

        If strRel = "" Then Return objParent
        strSteps = strRel.Split("/"c)
        For intI = 0 To strSteps.Length - 1
            objNext = Nothing
            If Not (blnNewLast And intI = strSteps.Length - 1) Then
                For Each objNode As System.Xml.XmlNode In objElm.ChildNodes
                    If objNode.NodeType = System.Xml.XmlNodeType.Element AndAlso objNode.LocalName = strSteps(intI) AndAlso Not CType(objNode, System.Xml.XmlElement).HasAttribute("skey") Then
                        objNext = CType(objNode, System.Xml.XmlElement)
                        Exit For
                    End If
                Next
            End If
            If objNext Is Nothing Then objNext = CType(objElm.AppendChild(objElm.OwnerDocument.CreateElement(strSteps(intI))), System.Xml.XmlElement)
            objElm = objNext
        Next
        Return objElm
    End Function

    ''' A value as the document carries it: flags true/false, dates yyyy-MM-dd, times HH:mm:ss.
    Private Function FormatFieldValue(ByVal objValue As Object, ByVal strDType As String) As String
        Dim strKind As String = LCase(Left(Trim(strDType), 4))

        If strKind = "bool" Then Return IIf(Convert.ToInt64(objValue) <> 0, "true", "false")
        If TypeOf objValue Is DateTime Then
            If ColumnType(strDType) = "DATE" Then Return CDate(objValue).ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)
            Return FormatDateTime(CDate(objValue))
        ElseIf TypeOf objValue Is TimeSpan Then
            Return FormatTime(CType(objValue, TimeSpan))
        ElseIf TypeOf objValue Is IFormattable Then
            Return CType(objValue, IFormattable).ToString(Nothing, System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return CStr(objValue)
    End Function

    '--- save-document --------------------------------------------------------------------------------------------

    ''' One save-result per document, in the order sent. A document whose dkey is empty, 0 or starts
    ''' with # is new; its new key stands for that dkey in the @fdk of the documents after it, and a new
    ''' row's key for its '#' skey in @fsk. Each document is saved whole or not at all.
    Private Function AnswerSaveDocument(ByVal objReq As System.Xml.XmlElement, ByVal objOut As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim objKeys As New Dictionary(Of String, Long)
        Dim objResults As New List(Of System.Xml.XmlElement)
        Dim objDocElm As System.Xml.XmlElement
        Dim objResElm, objErrElm As System.Xml.XmlElement
        Dim lngKey As Long
        Dim intI As Integer

        Using objConn As MySqlConnector.MySqlConnection = OpenConnection()
            For Each objNode As System.Xml.XmlNode In objReq.ChildNodes
                If objNode.NodeType <> System.Xml.XmlNodeType.Element Then Continue For
                objDocElm = CType(objNode, System.Xml.XmlElement)
                objResElm = objOut.CreateElement("save-result")
                objResElm.SetAttribute("doc-type", objDocElm.LocalName)
                objResElm.SetAttribute("orig-dkey", objDocElm.GetAttribute("dkey"))
                Using objTrans As MySqlConnector.MySqlTransaction = objConn.BeginTransaction()
                    Try
                        lngKey = SaveDocument(objConn, objTrans, GetDocument(objDocElm.LocalName), objDocElm, objKeys)
                        objTrans.Commit()
                        objResElm.SetAttribute("type", "ok")
                        objResElm.SetAttribute("dkey", CStr(lngKey))
                    Catch ex As Exception When TypeOf ex Is MySqlConnector.MySqlException Or TypeOf ex Is ApplicationException Or TypeOf ex Is FormatException Or TypeOf ex Is OverflowException
                        objTrans.Rollback()
                        objResElm.SetAttribute("type", "error")
                        objResElm.SetAttribute("dkey", "0")
                        objErrElm = objOut.CreateElement("error")
                        objErrElm.SetAttribute("number", If(TypeOf ex Is MySqlConnector.MySqlException, CStr(CType(ex, MySqlConnector.MySqlException).Number), "1"))
                        objErrElm.SetAttribute("detail", ex.Message)
                        objResElm.AppendChild(objErrElm)
                    End Try
                End Using
                objResults.Add(objResElm)
            Next
        End Using

        If objResults.Count = 0 Then Throw New ApplicationException("save-document holds no document.")
        ' The results before the last go straight into the response, the last is the answer.
        For intI = 0 To objResults.Count - 2
            objOut.DocumentElement.AppendChild(objResults(intI))
        Next
        Return objResults(objResults.Count - 1)
    End Function

    Private Function SaveDocument(ByVal objConn As MySqlConnector.MySqlConnection, ByVal objTrans As MySqlConnector.MySqlTransaction, ByVal objDoc As DadDocument, ByVal objDocElm As System.Xml.XmlElement, ByVal objKeys As Dictionary(Of String, Long)) As Long
        Dim strKey As String = objDocElm.GetAttribute("dkey")
        Dim lngKey As Long

        If Long.TryParse(strKey, lngKey) AndAlso lngKey > 0 Then
            If ReadRows(objConn, objDoc.Main.Table, "pdk", lngKey).Count = 0 Then Throw New ApplicationException("The document " & objDoc.Name & " " & lngKey & " does not exist.")
            SaveRow(objConn, objTrans, objDoc, objDoc.Main, objDocElm, False, lngKey, lngKey, 0, objKeys)
        Else
            lngKey = SaveRow(objConn, objTrans, objDoc, objDoc.Main, objDocElm, True, 0, 0, 0, objKeys)
            If strKey <> "" Then objKeys(strKey) = lngKey
        End If
        Return lngKey
    End Function

    ''' Writes one row of objArr from objRowElm (inserted when new, else its changed fields updated),
    ''' then the rows of its sub-arrays; gives the row's key.
    Private Function SaveRow(ByVal objConn As MySqlConnector.MySqlConnection, ByVal objTrans As MySqlConnector.MySqlTransaction, ByVal objDoc As DadDocument, ByVal objArr As DadArray, ByVal objRowElm As System.Xml.XmlElement, ByVal blnNew As Boolean, ByVal lngRowKey As Long, ByVal lngDocKey As Long, ByVal lngParentKey As Long, ByVal objKeys As Dictionary(Of String, Long)) As Long
        Dim objCols As New List(Of String)
        Dim objVals As New List(Of Object)
        Dim objFld As DadField
        Dim objElm As System.Xml.XmlElement
        Dim objChild As DadArray
        Dim strRel, strSkey, strAttr As String
        Dim lngSubKey As Long
        Dim intI As Integer

        For Each objFld In objArr.Fields
            strRel = RelativePath(objFld.XSource, objArr.Path)
            If strRel Is Nothing Then Continue For
            If IsValueField(objFld) Then
                objElm = FindPath(objRowElm, strRel)
                If Not objElm Is Nothing AndAlso (blnNew Or objElm.GetAttribute("changed") = "true") Then
                    objCols.Add(objFld.Name)
                    objVals.Add(ParseFieldValue(ElementValue(objElm, strRel), objFld))
                ElseIf objElm Is Nothing And blnNew And objFld.HasDefault Then
                    ' The DAD's default of a field a new row doesn't give, where it is a value of
                    ' the field's type.
                    Try
                        objVals.Add(ParseFieldValue(objFld.DefaultValue.Trim("'"c), objFld))
                        objCols.Add(objFld.Name)
                    Catch ex As FormatException
                    End Try
                End If
            ElseIf IsForeignKey(objFld) And objFld.XSource <> "" Then
                strAttr = LCase(Left(objFld.Name, 3))
                objElm = FindPath(objRowElm, strRel)
                If Not objElm Is Nothing AndAlso objElm.HasAttribute(strAttr) AndAlso (blnNew Or objElm.GetAttribute("changed") = "true" Or objElm.GetAttribute("change-key") = "true") Then
                    objCols.Add(objFld.Name)
                    objVals.Add(ResolveKey(objElm.GetAttribute(strAttr), objKeys))
                End If
            End If
        Next

        ' The server stamps each save of a document with its date and time of change (x_common's
        ' xc_chdt and xc_chtm, which the lists of changed items read).
        If objArr Is objDoc.Main Then
            For Each objFld In objArr.Fields
                strAttr = ColumnType(objFld.DType)
                If (LCase(objFld.Name) = "xc_chdt" Or LCase(objFld.Name) = "xc_chtm") And (strAttr = "DATE" Or strAttr = "DATETIME" Or strAttr = "TIME") Then
                    intI = objCols.IndexOf(objFld.Name)
                    If intI >= 0 Then objCols.RemoveAt(intI) : objVals.RemoveAt(intI)
                    objCols.Add(objFld.Name)
                    If strAttr = "TIME" Then
                        objVals.Add(DateTime.Now.TimeOfDay)
                    ElseIf LCase(objFld.Name) = "xc_chdt" Then
                        objVals.Add(DateTime.Now.Date)
                    Else
                        objVals.Add(DateTime.Now)
                    End If
                End If
            Next
        End If

        If blnNew Then
            If objArr.KeyName = "psk" Then
                objCols.Insert(0, "tdk") : objVals.Insert(0, lngDocKey)
                objCols.Insert(1, "tak") : objVals.Insert(1, lngParentKey)
            End If
            Using objCmd As New MySqlConnector.MySqlCommand("", objConn, objTrans)
                For intI = 0 To objCols.Count - 1
                    objCmd.Parameters.AddWithValue("@v" & intI, objVals(intI))
                Next
                objCmd.CommandText = "INSERT INTO " & QuoteName(objArr.Table) & " (" & String.Join(", ", objCols.ConvertAll(AddressOf QuoteName)) & ") VALUES (" & String.Join(", ", Enumerable.Range(0, objCols.Count).Select(Function(i As Integer) "@v" & i)) & ")"
                objCmd.ExecuteNonQuery()
                lngRowKey = objCmd.LastInsertedId
            End Using
            If objArr Is objDoc.Main Then lngDocKey = lngRowKey
        ElseIf objCols.Count > 0 Then
            Using objCmd As New MySqlConnector.MySqlCommand("", objConn, objTrans)
                For intI = 0 To objCols.Count - 1
                    objCmd.Parameters.AddWithValue("@v" & intI, objVals(intI))
                Next
                objCmd.Parameters.AddWithValue("@key", lngRowKey)
                objCmd.CommandText = "UPDATE " & QuoteName(objArr.Table) & " SET " & String.Join(", ", Enumerable.Range(0, objCols.Count).Select(Function(i As Integer) QuoteName(objCols(i)) & " = @v" & i)) & " WHERE " & QuoteName(objArr.KeyName) & " = @key"
                objCmd.ExecuteNonQuery()
            End Using
        End If

        For Each objChild In objArr.Children
            strRel = RelativePath(objChild.Path, objArr.Path)
            If strRel Is Nothing Or strRel = "" Then Continue For
            For Each objElm In objRowElm.SelectNodes(strRel)
                strSkey = objElm.GetAttribute("skey")
                If objElm.GetAttribute("deleted") = "true" Then
                    If Long.TryParse(strSkey, lngSubKey) Then DeleteRow(objConn, objTrans, objChild, lngSubKey, lngDocKey)
                ElseIf Long.TryParse(strSkey, lngSubKey) AndAlso lngSubKey > 0 And Not blnNew Then
                    If ReadRows(objConn, objChild.Table, "psk", lngSubKey).Where(Function(r) CLng(r("tdk")) = lngDocKey).Count() = 0 Then
                        Throw New ApplicationException("The row " & strSkey & " of " & objChild.Table & " is not a row of the document " & lngDocKey & ".")
                    End If
                    SaveRow(objConn, objTrans, objDoc, objChild, objElm, False, lngSubKey, lngDocKey, lngRowKey, objKeys)
                Else
                    lngSubKey = SaveRow(objConn, objTrans, objDoc, objChild, objElm, True, 0, lngDocKey, lngRowKey, objKeys)
                    If strSkey.StartsWith("#") Then objKeys(strSkey) = lngSubKey
                End If
            Next
        Next
        Return lngRowKey
    End Function

    ''' Deletes a row of a sub-array with the rows below it.
    Private Sub DeleteRow(ByVal objConn As MySqlConnector.MySqlConnection, ByVal objTrans As MySqlConnector.MySqlTransaction, ByVal objArr As DadArray, ByVal lngKey As Long, ByVal lngDocKey As Long)
        For Each objChild As DadArray In objArr.Children
            For Each objSub As Dictionary(Of String, Object) In ReadRows(objConn, objChild.Table, "tak", lngKey)
                If CLng(objSub("tdk")) = lngDocKey Then DeleteRow(objConn, objTrans, objChild, CLng(objSub("psk")), lngDocKey)
            Next
        Next
        Using objCmd As New MySqlConnector.MySqlCommand("DELETE FROM " & QuoteName(objArr.Table) & " WHERE psk = @key AND tdk = @doc", objConn, objTrans)
            objCmd.Parameters.AddWithValue("@key", lngKey)
            objCmd.Parameters.AddWithValue("@doc", lngDocKey)
            objCmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' The element at a relative path (the first of its name at each step); objRowElm itself for "".
    Private Function FindPath(ByVal objRowElm As System.Xml.XmlElement, ByVal strRel As String) As System.Xml.XmlElement
        If strRel = "" Then Return objRowElm
        Return CType(objRowElm.SelectSingleNode(strRel), System.Xml.XmlElement)
    End Function

    ''' The value of a field's element: its own text, without the text of the elements in it (a
    ''' repeated element that is also a row may hold other fields).
    Private Function ElementValue(ByVal objElm As System.Xml.XmlElement, ByVal strRel As String) As String
        Dim strText As String = ""
        For Each objNode As System.Xml.XmlNode In objElm.ChildNodes
            If objNode.NodeType = System.Xml.XmlNodeType.Text Or objNode.NodeType = System.Xml.XmlNodeType.CDATA Or objNode.NodeType = System.Xml.XmlNodeType.SignificantWhitespace Or objNode.NodeType = System.Xml.XmlNodeType.Whitespace Then strText &= objNode.Value
        Next
        If objElm.ChildNodes.Count > 0 AndAlso objElm.SelectNodes("*").Count > 0 Then Return strText.Trim()
        Return strText
    End Function

    ''' A key from @fdk/@fsk: a number as it is, a '#' key of a document or row saved before in the
    ''' same request as its new key, anything else none.
    Private Function ResolveKey(ByVal strKey As String, ByVal objKeys As Dictionary(Of String, Long)) As Object
        Dim lngKey As Long
        If Long.TryParse(strKey, lngKey) AndAlso lngKey > 0 Then Return lngKey
        If objKeys.ContainsKey(strKey) Then Return objKeys(strKey)
        Return DBNull.Value
    End Function

    ''' The column value of an element's text by the field's d-type: flags from true/false/1/0, numbers
    ''' with a dot or comma, dates and times in ISO or d.M.yyyy form; empty text is NULL but for texts
    ''' and flags.
    Private Function ParseFieldValue(ByVal strText As String, ByVal objFld As DadField) As Object
        Dim strType As String = ColumnType(objFld.DType)
        Dim strValue As String = strText.Trim()
        Dim objCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
        Dim dtmValue As DateTime
        Dim tspValue As TimeSpan
        Dim strFormats() As String = {"yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-ddTHH:mm", "d.M.yyyy", "d.M.yyyy H:mm:ss", "d.M.yyyy H:mm", "yyyyMMdd"}

        If strType = "TINYINT(1)" Then
            Select Case LCase(strValue)
                Case "true", "1", "yes", "on" : Return 1
                Case "false", "0", "no", "off", "" : Return 0
            End Select
            Throw New FormatException("'" & strText & "' is no flag value for " & objFld.Name & ".")
        End If
        If strType = "TEXT" Or strType.StartsWith("VARCHAR") Then Return strText
        If strValue = "" Then Return DBNull.Value
        Select Case strType
            Case "DATE", "DATETIME"
                If Not DateTime.TryParseExact(strValue, strFormats, objCulture, System.Globalization.DateTimeStyles.None, dtmValue) Then Throw New FormatException("'" & strText & "' is no date for " & objFld.Name & ".")
                If strType = "DATE" Then Return dtmValue.Date
                Return dtmValue
            Case "TIME"
                If DateTime.TryParseExact(strValue, strFormats, objCulture, System.Globalization.DateTimeStyles.None, dtmValue) AndAlso strValue.Contains("T") Then Return dtmValue.TimeOfDay
                If Not TimeSpan.TryParse(strValue, objCulture, tspValue) Then Throw New FormatException("'" & strText & "' is no time for " & objFld.Name & ".")
                Return tspValue
        End Select
        ' numbers and keys
        strValue = strValue.Replace(" ", "")
        If Not strValue.Contains(".") Then strValue = strValue.Replace(",", ".")
        Return Decimal.Parse(strValue, System.Globalization.NumberStyles.Float, objCulture)
    End Function

    '--- connection -----------------------------------------------------------------------------------------------

    ''' An open connection to the stand-in's database; the database is created on first use.
    Private Function OpenConnection() As MySqlConnector.MySqlConnection
        Dim objConn As New MySqlConnector.MySqlConnection(mstrConnection)
        Dim objBuilder As MySqlConnector.MySqlConnectionStringBuilder

        If mstrConnection = "" Then Throw New ApplicationException("The database is not set up (Database.Init).")
        Try
            objConn.Open()
        Catch ex As MySqlConnector.MySqlException When ex.ErrorCode = MySqlConnector.MySqlErrorCode.UnknownDatabase
            objConn.Dispose()
            objBuilder = New MySqlConnector.MySqlConnectionStringBuilder(mstrConnection)
            objBuilder.Database = ""
            Using objServer As New MySqlConnector.MySqlConnection(objBuilder.ConnectionString)
                objServer.Open()
                ExecuteDdl(objServer, "CREATE DATABASE IF NOT EXISTS " & QuoteName(mstrDatabase) & " CHARACTER SET utf8mb4 COLLATE utf8mb4_unicode_ci")
            End Using
            objConn = New MySqlConnector.MySqlConnection(mstrConnection)
            objConn.Open()
        End Try
        Return objConn
    End Function

End Module

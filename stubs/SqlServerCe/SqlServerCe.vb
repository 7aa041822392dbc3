' Stand-in for System.Data.SqlServerCe (Microsoft SQL Server Compact) running on SQLite through
' Mono.Data.Sqlite, written from its callers. The .sdf file is kept as a SQLite file; SqlCeCommand
' translates the SQL Server CE forms the library writes.
' SQL Server Compact 的替代：以 SQLite 保存 .sdf 文件，只转换本库写出的语句形式。

Public Class SqlCeConnection
    Inherits DbConnection
    Friend ReadOnly oLite As New SqliteConnection
    Private cConnStr As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal cConnectionString As String)
        ConnectionString = cConnectionString
    End Sub

    ' "Data Source=<file>"; the file must exist, as in SQL CE (SqlCeEngine.CreateDatabase makes it)
    Public Overrides Property ConnectionString As String
        Get
            Return cConnStr
        End Get
        Set(ByVal value As String)
            cConnStr = value
            oLite.ConnectionString = New SqliteConnectionStringBuilder With {.DataSource = FileOf(value), .FailIfMissing = True}.ToString
        End Set
    End Property

    Friend Shared Function FileOf(ByVal cConnectionString As String) As String
        Dim oBuilder As New DbConnectionStringBuilder With {.ConnectionString = cConnectionString}
        Return If(oBuilder.ContainsKey("Data Source"), CStr(oBuilder("Data Source")), "")
    End Function

    Public Overrides ReadOnly Property DataSource As String
        Get
            Return FileOf(cConnStr)
        End Get
    End Property

    Public Overrides ReadOnly Property Database As String
        Get
            Return DataSource
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
        Get
            Return oLite.ServerVersion
        End Get
    End Property

    Public Overrides ReadOnly Property State As ConnectionState
        Get
            Return oLite.State
        End Get
    End Property

    Public Overrides Sub Open()
        oLite.Open()
    End Sub

    Public Overrides Sub Close()
        oLite.Close()
    End Sub

    Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
        Throw New NotSupportedException
    End Sub

    Protected Overrides Function CreateDbCommand() As DbCommand
        Return New SqlCeCommand("", Me)
    End Function

    Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
        Return New SqlCeTransaction(Me, oLite.BeginTransaction(isolationLevel))
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then oLite.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class

Public Class SqlCeTransaction
    Inherits DbTransaction
    Friend ReadOnly oTx As SqliteTransaction
    Private ReadOnly oConn As SqlCeConnection

    Friend Sub New(ByVal oConnection As SqlCeConnection, ByVal oTransaction As SqliteTransaction)
        oConn = oConnection
        oTx = oTransaction
    End Sub

    Protected Overrides ReadOnly Property DbConnection As DbConnection
        Get
            Return oConn
        End Get
    End Property

    Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
        Get
            Return oTx.IsolationLevel
        End Get
    End Property

    Public Overrides Sub Commit()
        oTx.Commit()
    End Sub

    Public Overrides Sub Rollback()
        oTx.Rollback()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then oTx.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class

Public Class SqlCeCommand
    Inherits DbCommand
    Private ReadOnly oPars As New SqlCeParameterCollection

    Public Sub New(Optional ByVal cCommandText As String = "", Optional ByVal oConnection As SqlCeConnection = Nothing)
        CommandText = cCommandText
        Connection = oConnection
    End Sub

    Public Overrides Property CommandText As String
    Public Overrides Property CommandTimeout As Integer
    Public Overrides Property CommandType As CommandType = CommandType.Text
    Public Overrides Property DesignTimeVisible As Boolean
    Public Overrides Property UpdatedRowSource As UpdateRowSource
    Protected Overrides Property DbConnection As DbConnection
    Protected Overrides Property DbTransaction As DbTransaction

    Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
        Get
            Return oPars
        End Get
    End Property

    Public Overrides Sub Cancel()
    End Sub

    ''' <summary>
    ''' Prepare does nothing here, while SQL Server Compact compiles the command on the data source.
    ''' </summary>
    Public Overrides Sub Prepare()
    End Sub

    Protected Overrides Function CreateDbParameter() As DbParameter
        Return New SqlCeParameter
    End Function

    Public Overrides Function ExecuteNonQuery() As Integer
        ' SQL Server Compact has no triggers and stores DateTime natively. This stub drops the
        ' table's INSERT and UPDATE triggers before any CREATE or ALTER TABLE. In the Finally, so
        ' that it runs even when the DDL fails, it rebuilds them for the DateTime columns the
        ' table then has.
        Dim oDdl As Match = Regex.Match(CommandText, "^\s*(CREATE|ALTER)\s+TABLE\s+\[?(\w+)", RegexOptions.IgnoreCase)
        If oDdl.Success Then DateTriggers(oDdl.Groups(2).Value, False)
        Try
            Using oCmd As SqliteCommand = LiteCommand()
                Return oCmd.ExecuteNonQuery()
            End Using
        Finally
            If oDdl.Success Then DateTriggers(oDdl.Groups(2).Value, True)
        End Try
    End Function

    Public Overrides Function ExecuteScalar() As Object
        Using oReader As DbDataReader = ExecuteReader()
            Return If(oReader.Read(), oReader.GetValue(0), Nothing)
        End Using
    End Function

    Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
        Dim oCmd As SqliteCommand = LiteCommand()
        Return New SqlCeDataReader(oCmd, oCmd.ExecuteReader(behavior))
    End Function

    ' 转换后的 SQLite 命令，带连接、事务和参数值（按值的类型绑定；DateTime 写为 yyyy-MM-dd HH:mm:ss，有毫秒时带小数）
    Private Function LiteCommand() As SqliteCommand
        ' Only each parameter's name and value reach SQLite, so a DbType, Size or Direction set on
        ' a SqlCeParameter is ignored, unlike SQL Server Compact, which types the value by its
        ' DbType.
        Dim oCmd As New SqliteCommand(ToSqlite(CommandText), CType(Connection, SqlCeConnection).oLite)
        If Transaction IsNot Nothing Then oCmd.Transaction = CType(Transaction, SqlCeTransaction).oTx
        For Each oPar As DbParameter In oPars
            oCmd.Parameters.Add(New SqliteParameter(oPar.ParameterName, oPar.Value))
        Next
        Return oCmd
    End Function

    ' SQL Server CE -> SQLite, only the forms DatumDea_ and DataBase write. String literals are
    ' masked as '<n>' first so their text is never changed.
    Friend Shared Function ToSqlite(ByVal cSql As String) As String
        ' SQL Server Compact runs the text as written; this stub rewrites only the forms below and
        ' passes other T-SQL to SQLite unchanged. Each quoted literal, doubled quotes included, is
        ' first swapped for its list index, so 'It''s' becomes '0' until it is put back.
        Dim aLits As New List(Of String)
        Dim s As String = Regex.Replace(cSql, "'(?:[^']|'')*'", Function(m As Match) As String
                                                                   aLits.Add(m.Value)
                                                                   Return "'" & (aLits.Count - 1) & "'"
                                                               End Function)
        ' Select Top (n) ... -> Select ... LIMIT n, at the end of that Select (its closing bracket)
        For Each oTop As Match In Regex.Matches(s, "\bTop\s*\(\s*(\d+)\s*\)", RegexOptions.IgnoreCase).Cast(Of Match).Reverse
            ' The first unmatched closing bracket after Top (n), or else the end of the text, ends
            ' that Select: Select Top (5) Name From T becomes Select  Name From T LIMIT 5. Matches
            ' run last to first so each edit leaves earlier indexes valid.
            Dim nEnd As Integer = oTop.Index + oTop.Length, nDepth As Integer = 0
            Do While nEnd < s.Length
                If s(nEnd) = "("c Then nDepth += 1
                If s(nEnd) = ")"c Then nDepth -= 1
                If nDepth < 0 Then Exit Do
                nEnd += 1
            Loop
            s = s.Insert(nEnd, " LIMIT " & oTop.Groups(1).Value).Remove(oTop.Index, oTop.Length)
        Next
        s = Regex.Replace(s, "\bOFFSET\s+(\d+)\s+ROWS\s+FETCH\s+NEXT\s+(\d+)\s+ROWS\s+ONLY\b", "LIMIT $2 OFFSET $1", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "CAST\(CONVERT\(nvarchar\(10\), (\w+), 102\) AS DateTime\)", "date($1)", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "\bINFORMATION_SCHEMA\.Tables\b", "(SELECT name COLLATE NOCASE AS Table_name FROM sqlite_master WHERE type='table')", RegexOptions.IgnoreCase)
        ' text + text -> ||: a string literal or a WJ1_C column on either side of +
        s = Regex.Replace(s, "(?<=('|\bWJ1_C\w*)\s*)\+|\+(?=\s*('|(\w+\.)?WJ1_C))", "||", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "'(\d+)'", Function(m As Match) aLits(CInt(m.Groups(1).Value)))
        ' DDL: Integer is Int (Int32) in SQL CE; DateTime DEFAULT '' is 1900-01-01; text compares ignoring case
        If Regex.IsMatch(s, "^\s*(CREATE|ALTER)\s+TABLE\b", RegexOptions.IgnoreCase) Then
            s = Regex.Replace(s, "\bInteger\b", "Int", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\b(DateTime(\s+NOT\s+NULL)?\s+DEFAULT\s+)''", "$1'1900-01-01 00:00:00'", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\b(nVarChar\(\d+\)|nText)", "$1 COLLATE NOCASE", RegexOptions.IgnoreCase)
        End If
        Return s
    End Function

    ' DateTime 列统一存为 "yyyy-MM-dd HH:mm:ss"：写入的 '' 与 '2024-05-01' 由触发器补全。
    ' 改表前删去触发器（lCreate=False），改表后按现有 DateTime 列重建
    Private Sub DateTriggers(ByVal cTable As String, ByVal lCreate As Boolean)
        Dim aSet As New List(Of String)
        ' With lCreate False the read loop never runs, so only the two DROP TRIGGER statements
        ' execute, as also happens when the table has no DateTime column; otherwise an empty value
        ' gets the fixed default and a 10-character one gets ' 00:00:00' appended.
        Using oCmd As New SqliteCommand("SELECT name FROM pragma_table_info('" & cTable & "') WHERE type LIKE 'DateTime%'", CType(Connection, SqlCeConnection).oLite)
            Using oReader As SqliteDataReader = oCmd.ExecuteReader()
                Do While lCreate AndAlso oReader.Read()
                    Dim c As String = "[" & oReader.GetString(0) & "]"
                    aSet.Add(c & "=CASE length(" & c & ") WHEN 0 THEN '1900-01-01 00:00:00' WHEN 10 THEN " & c & "||' 00:00:00' ELSE " & c & " END")
                Loop
            End Using
            For Each cEvent As String In {"INSERT", "UPDATE"}
                oCmd.CommandText = "DROP TRIGGER IF EXISTS [" & cTable & "_" & cEvent & "]"
                oCmd.ExecuteNonQuery()
                If aSet.Count = 0 Then Continue For
                oCmd.CommandText = "CREATE TRIGGER [" & cTable & "_" & cEvent & "] AFTER " & cEvent & " ON [" & cTable & "] BEGIN UPDATE [" _
                    & cTable & "] SET " & String.Join(", ", aSet) & " WHERE rowid=NEW.rowid; END"
                oCmd.ExecuteNonQuery()
            Next
        End Using
    End Sub
End Class

Public Class SqlCeParameter
    Inherits DbParameter

    Public Sub New()
    End Sub

    Public Sub New(ByVal cParameterName As String, ByVal oValue As Object)
        ParameterName = cParameterName
        Value = oValue
    End Sub

    Public Overrides Property DbType As DbType = DbType.String
    Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
    Public Overrides Property IsNullable As Boolean
    Public Overrides Property ParameterName As String = ""
    Public Overrides Property Size As Integer
    Public Overrides Property SourceColumn As String = ""
    Public Overrides Property SourceColumnNullMapping As Boolean
    Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
    Public Overrides Property Value As Object

    Public Overrides Sub ResetDbType()
        DbType = DbType.String
    End Sub
End Class

Public Class SqlCeParameterCollection
    Inherits DbParameterCollection
    Private ReadOnly aPars As New ArrayList

    Public Overrides ReadOnly Property Count As Integer
        Get
            Return aPars.Count
        End Get
    End Property

    Public Overrides ReadOnly Property SyncRoot As Object
        Get
            Return aPars.SyncRoot
        End Get
    End Property

    Public Overrides Function Add(ByVal value As Object) As Integer
        Return aPars.Add(value)
    End Function

    Public Overrides Sub AddRange(ByVal values As Array)
        aPars.AddRange(values)
    End Sub

    Public Overrides Sub Clear()
        aPars.Clear()
    End Sub

    Public Overrides Function Contains(ByVal value As Object) As Boolean
        Return aPars.Contains(value)
    End Function

    Public Overrides Function Contains(ByVal value As String) As Boolean
        Return IndexOf(value) >= 0
    End Function

    Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
        aPars.CopyTo(array, index)
    End Sub

    Public Overrides Function GetEnumerator() As IEnumerator
        Return aPars.GetEnumerator()
    End Function

    Public Overrides Function IndexOf(ByVal value As Object) As Integer
        Return aPars.IndexOf(value)
    End Function

    Public Overrides Function IndexOf(ByVal parameterName As String) As Integer
        For i As Integer = 0 To aPars.Count - 1
            If String.Equals(aPars(i).ParameterName, parameterName, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
        aPars.Insert(index, value)
    End Sub

    Public Overrides Sub Remove(ByVal value As Object)
        aPars.Remove(value)
    End Sub

    Public Overrides Sub RemoveAt(ByVal index As Integer)
        aPars.RemoveAt(index)
    End Sub

    Public Overrides Sub RemoveAt(ByVal parameterName As String)
        aPars.RemoveAt(IndexOf(parameterName))
    End Sub

    Protected Overrides Function GetParameter(ByVal index As Integer) As DbParameter
        Return aPars(index)
    End Function

    Protected Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
        Return aPars(IndexOf(parameterName))
    End Function

    Protected Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
        aPars(index) = value
    End Sub

    Protected Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
        aPars(IndexOf(parameterName)) = value
    End Sub
End Class

' Reader over SqliteDataReader: Int64 values (Count(*) and other expressions) come back as Int32, as in SQL CE
Public Class SqlCeDataReader
    Inherits DbDataReader
    Private ReadOnly oCmd As SqliteCommand
    Private ReadOnly r As SqliteDataReader

    Friend Sub New(ByVal oCommand As SqliteCommand, ByVal oReader As SqliteDataReader)
        oCmd = oCommand
        r = oReader
    End Sub

    Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
        ' Every Int64 type and value is reported as Int32 here, so a bigint column also comes back
        ' as Integer, while SQL Server Compact gives Int64 for bigint.
        Dim t As Type = r.GetFieldType(ordinal)
        Return If(t Is GetType(Long), GetType(Integer), t)
    End Function

    Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
        Dim v As Object = r.GetValue(ordinal)
        Return If(TypeOf v Is Long, CInt(v), v)
    End Function

    Public Overrides Function GetValues(ByVal values() As Object) As Integer
        Dim n As Integer = Math.Min(values.Length, FieldCount)
        For i As Integer = 0 To n - 1
            values(i) = GetValue(i)
        Next
        Return n
    End Function

    Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
        Get
            Return GetValue(ordinal)
        End Get
    End Property

    Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
        Get
            Return GetValue(GetOrdinal(name))
        End Get
    End Property

    Public Overrides Sub Close()
        r.Close()
        oCmd.Dispose()
    End Sub

    ' 其余直接转给 SqliteDataReader
    Public Overrides ReadOnly Property Depth As Integer
        Get
            Return r.Depth
        End Get
    End Property

    Public Overrides ReadOnly Property FieldCount As Integer
        Get
            Return r.FieldCount
        End Get
    End Property

    Public Overrides ReadOnly Property HasRows As Boolean
        Get
            Return r.HasRows
        End Get
    End Property

    Public Overrides ReadOnly Property IsClosed As Boolean
        Get
            Return r.IsClosed
        End Get
    End Property

    Public Overrides ReadOnly Property RecordsAffected As Integer
        Get
            Return r.RecordsAffected
        End Get
    End Property

    Public Overrides Function Read() As Boolean
        Return r.Read()
    End Function

    Public Overrides Function NextResult() As Boolean
        Return r.NextResult()
    End Function

    Public Overrides Function GetName(ByVal ordinal As Integer) As String
        Return r.GetName(ordinal)
    End Function

    Public Overrides Function GetOrdinal(ByVal name As String) As Integer
        Return r.GetOrdinal(name)
    End Function

    Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
        Return r.GetDataTypeName(ordinal)
    End Function

    Public Overrides Function GetSchemaTable() As DataTable
        Return r.GetSchemaTable()
    End Function

    Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
        Return r.IsDBNull(ordinal)
    End Function

    Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
        Return r.GetBoolean(ordinal)
    End Function

    Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
        Return r.GetByte(ordinal)
    End Function

    Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
        Return r.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
    End Function

    Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
        Return r.GetChar(ordinal)
    End Function

    Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
        Return r.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
    End Function

    Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
        Return r.GetDateTime(ordinal)
    End Function

    Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
        Return r.GetDecimal(ordinal)
    End Function

    Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
        Return r.GetDouble(ordinal)
    End Function

    Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
        Return r.GetFloat(ordinal)
    End Function

    Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
        Return r.GetGuid(ordinal)
    End Function

    Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
        Return r.GetInt16(ordinal)
    End Function

    Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
        Return r.GetInt32(ordinal)
    End Function

    Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
        Return r.GetInt64(ordinal)
    End Function

    Public Overrides Function GetString(ByVal ordinal As Integer) As String
        Return r.GetString(ordinal)
    End Function

    Public Overrides Function GetEnumerator() As IEnumerator
        Return New DbEnumerator(Me)
    End Function
End Class

Public Class SqlCeDataAdapter
    Inherits DbDataAdapter

    Public Sub New()
    End Sub

    Public Sub New(ByVal selectCommand As SqlCeCommand)
        Me.SelectCommand = selectCommand
    End Sub
End Class

Public Class SqlCeEngine
    Implements IDisposable
    Private ReadOnly cConnStr As String

    Public Sub New(ByVal cConnectionString As String)
        cConnStr = cConnectionString
    End Sub

    ' 建空数据库文件；文件已存在时报错（同 SQL CE）
    Public Sub CreateDatabase()
        Dim cFile As String = SqlCeConnection.FileOf(cConnStr)
        ' An existing file raises IOException in this stub, while SQL Server Compact reports it as
        ' a SqlCeException; opening a SQLite connection to the new path creates the empty file.
        If IO.File.Exists(cFile) Then Throw New IO.IOException("The database file already exists: " & cFile)
        Using oConn As New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = cFile}.ToString)
            oConn.Open()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

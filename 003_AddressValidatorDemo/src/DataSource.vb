' Supplies address records from one of two stores, chosen by the constructor used: a
' pipe-separated text file loaded into an in-memory DataTable, or a SQL table read through a
' forward-only SqlDataReader. Callers first call GetDataAsTable or OpenDataReaderAndConnection,
' which also set the row count. They then fetch rows with GetDataRowAsAddressInfo and write status
' changes back with SetDataRowAsAddressInfo. Table edits stay in memory until SaveDataFromTable
' rewrites the file, while SQL edits go out at once as UPDATE statements on the connection the
' open reader uses. CloseDataReaderAndConnection releases the SQL objects.
Imports System.Data.SqlClient

Friend Class DataSource

	''' <summary>
	''' Selects file mode and leaves the SQL server and database fields unset.
	''' </summary>
	Public Sub New(dataFileName As String)
		_dataFileName = dataFileName
	End Sub

	''' <summary>
	''' Selects SQL mode; the file name stays Nothing.
	''' </summary>
	Public Sub New(sqlDataSource As String, databaseName As String)
		_sqlDataSource = sqlDataSource
		_databaseName = databaseName
	End Sub

	Public ReadOnly Property DataFileName As String
		Get
			Return _dataFileName
		End Get
	End Property

	Public ReadOnly Property SqlDataSource As String
		Get
			Return _sqlDataSource
		End Get
	End Property

	Public ReadOnly Property DatabaseName As String
		Get
			Return _databaseName
		End Get
	End Property

	''' <summary>
	''' The table branch is taken whenever GetDataAsTable has run, and index picks the row. In
	''' reader mode index is ignored. With doRead True the reader advances one row and that row is
	''' read. With doRead False nothing is read: status and date come from the caller's parallel
	''' name/value arrays, and the email comes from the email argument.
	''' </summary>
	Public Function GetDataRowAsAddressInfo(index As Integer, doRead As Boolean, email As String,
		dataReaderColumnNames() As String, dataReaderValues() As Object) As AddressInfo

		' if in-memory data table is used
		If _dataTable IsNot Nothing Then
			Dim table As DataTable = GetDataAsTable()
			Dim row As DataRow = table.Rows(index)
			Dim status As AddressStatus = DirectCast(row(LastStatusColumn), AddressStatus) ' enum
			Dim lastUpdatedAt As DateTime = CType(row(LastUpdatedAtColumn), DateTime)
			Return New AddressInfo(DirectCast(row(EmailColumn), String), status, lastUpdatedAt)

		ElseIf _dataReader IsNot Nothing Then
			If Not doRead Then
				' Try getting values from dataReaderValues()
				Dim lastUpdatedAt As DateTime =
					CType(GetValueByName(LastUpdatedAtColumn, dataReaderColumnNames, dataReaderValues), DateTime)
				Dim status As AddressStatus =
					DirectCast(GetValueByName(LastStatusColumn, dataReaderColumnNames, dataReaderValues), AddressStatus)
				Return New AddressInfo(email, status, lastUpdatedAt)
			End If

			' if SqlDataReader is used
			If doRead AndAlso _dataReader.Read() Then
				Dim status As AddressStatus = DirectCast(_dataReader(LastStatusColumn), AddressStatus) ' enum
				Dim lastUpdatedAt As DateTime = CType(_dataReader(LastUpdatedAtColumn), DateTime) ' datetime
				Return New AddressInfo(DirectCast(_dataReader(EmailColumn), String), status, lastUpdatedAt)
			Else
				Throw New InvalidOperationException("Insufficent data in SqlDataReader.")
			End If

		Else
			Throw New InvalidOperationException("Neither DataTable nor SqlDataReader available.")
		End If
	End Function

	''' <summary>
	''' Only the status and timestamp are written. Table mode finds the row by index under _syncObj,
	''' so parallel callers don't interleave edits. SQL mode ignores index and matches on the email,
	''' which needs _cmdForWriting from OpenDataReaderAndConnection.
	''' </summary>
	Public Sub SetDataRowAsAddressInfo(addrInfo As AddressInfo, index As Integer)

		' if in-memory data table is used
		If _dataTable IsNot Nothing Then
			Dim row As DataRow
			SyncLock _syncObj
				Dim table As DataTable = GetDataAsTable()
				row = table.Rows(index)
				row(LastStatusColumn) = addrInfo.LastStatus
				row(LastUpdatedAtColumn) = addrInfo.LastUpdatedAt
			End SyncLock
		Else
			' In a table made by CreateAndFillSqlTableIfNeeded the email column is unique, so this
			' UPDATE changes at most one row.
			_cmdForWriting.Parameters("@last_status").Value = addrInfo.LastStatus
			_cmdForWriting.Parameters("@last_updated_at").Value = addrInfo.LastUpdatedAt
			_cmdForWriting.Parameters("@email").Value = addrInfo.Email
			_cmdForWriting.ExecuteNonQuery()
		End If
	End Sub

	''' <summary>
	''' Stays 0 until GetDataAsTable or OpenDataReaderAndConnection has set it.
	''' </summary>
	Public Function GetRowsCount() As Integer
		Return _rowsCount
	End Function

	''' <summary>
	''' Loads only once. The first call reads the file, or creates it empty if missing, and falls
	''' back to the default addresses when there are no lines. Later calls return the same table.
	''' </summary>
	Public Function GetDataAsTable() As DataTable
		If _dataTable Is Nothing Then
			_dataTable = GetDataTableFromLines(GetLines(True))
			_rowsCount = _dataTable.Rows.Count
		End If

		Return _dataTable
	End Function

	''' <summary>
	''' Returns the existing reader unchanged when one is open. TableExists and the table creation
	''' reuse _cmdForReading, so that command must exist first. The row count is queried before the
	''' same command is turned into the reader.
	''' </summary>
	Public Function OpenDataReaderAndConnection() As IDataReader
		If _dataReader Is Nothing Then
			' Open the SQL connection.
			_conn = GetSqlConnection(_sqlDataSource, _databaseName)
			_conn.Open()

			' Create SQL command for reading.
			_cmdForReading = _conn.CreateCommand()

			' Create SQL table and insert default or loaded data if needed.
			CreateAndFillSqlTableIfNeeded()

			' Set rows count.
			_cmdForReading.CommandText = "SELECT COUNT(*) FROM " & EmailsSqlTable
			_rowsCount = CType(_cmdForReading.ExecuteScalar(), Integer)

			' Create SqlDataReader.
			_cmdForReading.CommandText = "SELECT * FROM " & EmailsSqlTable
			_dataReader = _cmdForReading.ExecuteReader()

			' Create SQL command for writing.
			_cmdForWriting = _conn.CreateCommand()
			' Produces "UPDATE emails SET last_status=@last_status,
			' last_updated_at=@last_updated_at WHERE email=@email"; the parameter names added
			' below must match these column names.
			_cmdForWriting.CommandText = String.Format("UPDATE " & EmailsSqlTable & " SET " &
				"{0}=@{0}, {1}=@{1} WHERE {2}=@{2}",
				LastStatusColumn, LastUpdatedAtColumn, EmailColumn)
			_cmdForWriting.Parameters.Clear()
			_cmdForWriting.Parameters.Add("@last_status", SqlDbType.Int)
			_cmdForWriting.Parameters.Add("@last_updated_at", SqlDbType.DateTime)
			_cmdForWriting.Parameters.Add("@email", SqlDbType.NVarChar)
		End If
		Return _dataReader
	End Function

	Public Function GetDataReader() As IDataReader
		Return _dataReader
	End Function

	''' <summary>
	''' Does nothing when no reader is open. Otherwise it closes the reader before disposing both
	''' commands and closing the connection, and clears each field so OpenDataReaderAndConnection
	''' can open them again.
	''' </summary>
	Public Sub CloseDataReaderAndConnection()
		If _dataReader IsNot Nothing Then
			_dataReader.Close()

			_cmdForReading.Dispose()
			_cmdForReading = Nothing

			_cmdForWriting.Dispose()
			_cmdForWriting = Nothing

			_dataReader = Nothing

			_conn.Close()
			_conn = Nothing
		End If
	End Sub

	Public Sub SaveDataFromTable()

		If _dataTable Is Nothing Then
			Throw New InvalidOperationException("SaveData called without prior GetData call.")
		End If

		Dim r As DataRow
		Using writer As New System.IO.StreamWriter(_dataFileName)
			For Each r In _dataTable.Rows
				writer.WriteLine(String.Format("{0}|{1}|{2}", DirectCast(r(EmailColumn), String),
					DirectCast(r(LastStatusColumn), AddressStatus).ToString(), CType(r(LastUpdatedAtColumn), DateTime).ToString()))
			Next
		End Using

	End Sub

#Region "Private"

	''' <summary>
	''' Eight seed addresses used whenever no stored lines exist, each starting with status Good.
	''' </summary>
	Private ReadOnly DefaultEmails() As String = New String() {"j.doe@domain.com",
		"bill@company.com", "support@vendor.example", "user@non-existent.domain", "alice@server.com",
		"invalid@address", "address@LAN-domain-without-dot-in-name", "just-an-address@some-domain.com"}

	Private Const EmailsSqlTable As String = "emails"

	Private Const IdColumn As String = "id"
	Public Const EmailColumn As String = "email"
	Private Const LastStatusColumn As String = "last_status"
	Private Const LastUpdatedAtColumn As String = "last_updated_at"

	Private _dataTable As DataTable = Nothing
	Private _dataReader As SqlDataReader = Nothing
	Private _conn As SqlConnection = Nothing

    Private _cmdForReading As SqlCommand = Nothing
    Private _cmdForWriting As SqlCommand = Nothing

	Private _rowsCount As Integer

	Private ReadOnly _dataFileName As String

	Private ReadOnly _sqlDataSource As String
	Private ReadOnly _databaseName As String

	''' <summary>
	''' Guards edits of the in-memory table in SetDataRowAsAddressInfo.
	''' </summary>
	Private ReadOnly _syncObj As New Object()

	''' <summary>
	''' Finds the value at the position of its column name; for a name not in the array IndexOf
	''' gives -1 and the array access throws.
	''' </summary>
	Private Function GetValueByName(columnName As String, dataReaderColumnNames() As String,
		dataReaderValues() As Object) As Object

		Return dataReaderValues(Array.IndexOf(dataReaderColumnNames, columnName))
	End Function

	Private Function GetLines(tryFile As Boolean) As String()
		Dim lines() As String = Nothing

		If tryFile AndAlso IO.File.Exists(_dataFileName) Then
			lines = IO.File.ReadAllLines(_dataFileName)
		ElseIf tryFile Then
			IO.File.WriteAllText(_dataFileName, String.Empty)
		End If

		If lines Is Nothing OrElse lines.Length = 0 Then
			lines = New String(DefaultEmails.Length - 1) {}
			Dim statusGood As String = AddressStatus.Good.ToString()
			For i As Integer = 0 To DefaultEmails.Length - 1
				lines(i) = String.Format("{0}|{1}|{2}", DefaultEmails(i), statusGood, String.Empty)
			Next
		End If

		Return lines
	End Function

	''' <summary>
	''' Adds id, email, status and timestamp in the same column order as the SQL table, so the bulk
	''' copy can match them by position; id values come from auto-increment.
	''' </summary>
	Private Function GetDataTableFromLines(lines() As String) As DataTable
		Dim table As New DataTable()

		Dim c As DataColumn = table.Columns.Add(IdColumn, GetType(Integer))
		c.AllowDBNull = False
		c.AutoIncrement = True
		c.Unique = True

		table.Columns.Add(EmailColumn, GetType(String))
		table.Columns.Add(LastStatusColumn, GetType(AddressStatus))
		table.Columns.Add(LastUpdatedAtColumn, GetType(DateTime))

		For Each line As String In lines
			Dim parts() As String = line.Split("|"c)
			Dim row As DataRow = table.NewRow()
			row(EmailColumn) = parts(0)
			' An empty or absent status becomes Good; a name that is not an AddressStatus member
			' makes Enum.Parse throw.
			If parts.Length > 1 AndAlso parts(1).Length > 0 Then
				row(LastStatusColumn) = [Enum].Parse(GetType(AddressStatus), parts(1))
			Else
				row(LastStatusColumn) = AddressStatus.Good
			End If
			If parts.Length > 2 AndAlso parts(2).Length > 0 Then
				row(LastUpdatedAtColumn) = DateTime.Parse(parts(2))
			Else
				row(LastUpdatedAtColumn) = DateTime.Now
			End If
			table.Rows.Add(row)
		Next
		Return table
	End Function

	''' <summary>
	''' Uses Windows integrated security. Multiple active result sets let UPDATE commands run while
	''' the reader on the same connection is still open.
	''' </summary>
	Private Function GetSqlConnection(dataSource As String, databaseName As String) As SqlConnection
		' http://www.connectionstrings.com/sql-server-2008/
		Dim connString As New SqlConnectionStringBuilder()
		connString.DataSource = dataSource
		connString.InitialCatalog = databaseName
		connString.IntegratedSecurity = True
		connString.MultipleActiveResultSets = True ' needed for simultaneous selecting and updating
		Return New SqlConnection(connString.ConnectionString)
	End Function

	''' <summary>
	''' Copies every row over the open _conn; with no column mappings set, source and destination
	''' columns are matched by ordinal.
	''' </summary>
	Private Sub BulkInsertFromDataTableToSqlTable(sourceTable As DataTable, destSqlTableName As String)
		Using sqlBulkCopy As New SqlBulkCopy(_conn)

			sqlBulkCopy.DestinationTableName = destSqlTableName

			' Write to server.
			sqlBulkCopy.WriteToServer(sourceTable)
		End Using
	End Sub

	''' <summary>
	''' Reuses _cmdForReading, replacing its CommandText, and reports whether information_schema
	''' lists a table of that name.
	''' </summary>
	Private Function TableExists(sqlTableName As String) As Boolean
		Dim sql As String = String.Format("SELECT COUNT(*) FROM information_schema.tables " &
				"WHERE table_name = '{0}'", sqlTableName)
		_cmdForReading.CommandText = sql
		Return CType(_cmdForReading.ExecuteScalar(), Integer) > 0
	End Function

	''' <summary>
	''' Acts only when the table is missing. It seeds the table from GetLines(False), which always
	''' yields the eight default addresses, so an existing data file is never copied into SQL.
	''' </summary>
	Private Sub CreateAndFillSqlTableIfNeeded()
		If (Not TableExists(EmailsSqlTable)) Then
			Dim sql As String = String.Format("CREATE TABLE [dbo].[{0}]" &
				"([id] [int] NOT NULL, [email] [nvarchar](50) NOT NULL," & vbCrLf &
				"[last_status] [int] NULL, [last_updated_at] [datetime] NULL," & vbCrLf & " " &
				"CONSTRAINT [PK_{0}] PRIMARY KEY NONCLUSTERED ([id] ASC)," & vbCrLf & " " &
				"CONSTRAINT [IX_{0}] UNIQUE NONCLUSTERED ([email] ASC))", EmailsSqlTable)
			_cmdForReading.CommandText = sql
			_cmdForReading.ExecuteNonQuery()

			BulkInsertFromDataTableToSqlTable(GetDataTableFromLines(GetLines(False)), EmailsSqlTable)
		End If
	End Sub

#End Region 'Private

End Class

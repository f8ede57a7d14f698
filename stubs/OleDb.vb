' Stand-in for System.Data.OleDb with the Jet provider, which Mono does not implement: the
' classes and members the program calls, on the System.Data.Common base classes, handing the work
' on to SQLite through Mono.Data.Sqlite. Jet SQL that SQLite reads otherwise is translated in
' OleDbConnection.TraducirSql.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Enum OleDbType
        SmallInt = 2
        [Integer] = 3
        [Double] = 5
        [Date] = 7
        [Boolean] = 11
        VarWChar = 202
    End Enum

    ''' <summary>
    ''' Opens the file named by Data Source in a Jet connection string. A missing file is an
    ''' error, as in Jet.
    ''' </summary>
    Public Class OleDbConnection
        Inherits DbConnection

        Private mCadena As String = ""
        Private mArchivo As String = ""
        Friend Sqlite As SqliteConnection
        Friend Transaccion As SqliteTransaction

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return mCadena
            End Get
            Set(ByVal value As String)
                Dim b As New DbConnectionStringBuilder()
                b.ConnectionString = value
                mCadena = value
                ' Only Data Source is read here; Provider and the other Jet keywords are accepted
                ' and ignored, whereas OleDb needs Provider to choose the provider it loads.
                mArchivo = CStr(b("Data Source"))
                Sqlite = New SqliteConnection("Data Source=" & mArchivo & ";Version=3;FailIfMissing=True")
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return mArchivo
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return mArchivo
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return Sqlite.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return Sqlite.State
            End Get
        End Property

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Public Overrides Sub Open()
            ' A missing file raises IO.FileNotFoundException in this stub, before SQLite is
            ' reached. OleDb with Jet reports the same case as an OleDbException, so a Catch
            ' written only for OleDbException does not see it here.
            If Not IO.File.Exists(mArchivo) Then Throw New IO.FileNotFoundException("No se encuentra el archivo " & mArchivo, mArchivo)
            Sqlite.Open()
        End Sub

        Public Overrides Sub Close()
            Transaccion = Nothing
            Sqlite.Close()
        End Sub

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return CType(BeginDbTransaction(IsolationLevel.Unspecified), OleDbTransaction)
        End Function

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Transaccion = Sqlite.BeginTransaction()
            Return New OleDbTransaction(Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function

        ''' <summary>
        ''' Jet SQL in SQLite's words: #MM/dd/yyyy# literals (day first when the first part cannot be
        ''' a month), DELETE * FROM, SELECT TOP n, and plain names for Table.Column in the select
        ''' list (SQLite names columns taken from parenthesized joins "Nombre:1").
        ''' </summary>
        Friend Shared Function TraducirSql(ByVal sql As String) As String
            sql = Regex.Replace(sql, "#(\d{1,2})/(\d{1,2})/(\d{4})#",
                Function(m As Match)
                    Dim p1 As Integer = CInt(m.Groups(1).Value), p2 As Integer = CInt(m.Groups(2).Value)
                    If p1 > 12 Then
                        Dim t As Integer = p1 : p1 = p2 : p2 = t
                    End If
                    Return "'" & New Date(CInt(m.Groups(3).Value), p1, p2).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "'"
                End Function)
            sql = Regex.Replace(sql, "\bDELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            Dim top As Match = Regex.Match(sql, "^\s*SELECT\s+TOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
            If top.Success Then
                sql = "SELECT " & sql.Substring(top.Length).TrimEnd().TrimEnd(";"c) & " LIMIT " & top.Groups(1).Value
            End If
            Dim lista As Match = Regex.Match(sql, "^\s*SELECT\s+(.*?)\s+FROM\s", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If lista.Success AndAlso sql.IndexOf(" JOIN", StringComparison.OrdinalIgnoreCase) >= 0 Then
                Dim columnas() As String = lista.Groups(1).Value.Split(","c)
                Dim nombres As New List(Of String)
                For Each c As String In columnas
                    nombres.Add(c.Trim().Substring(c.Trim().LastIndexOf("."c) + 1).ToLowerInvariant())
                Next
                For i As Integer = 0 To columnas.Length - 1
                    Dim c As String = columnas(i).Trim()
                    If Regex.IsMatch(c, "^\w+\.\w+$") Then
                        Dim nombre As String = c.Substring(c.IndexOf("."c) + 1)
                        If nombres.FindAll(Function(n) n = nombre.ToLowerInvariant()).Count = 1 Then
                            columnas(i) = c & " AS " & nombre
                        Else
                            columnas(i) = c & " AS [" & c & "]"
                        End If
                    End If
                Next
                sql = sql.Substring(0, lista.Groups(1).Index) & String.Join(",", columnas) & sql.Substring(lista.Groups(1).Index + lista.Groups(1).Length)
            End If
            Return sql
        End Function
    End Class

    Public Class OleDbTransaction
        Inherits DbTransaction

        Private mConexion As OleDbConnection

        Friend Sub New(ByVal conexion As OleDbConnection)
            mConexion = conexion
        End Sub

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return mConexion
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                ' The stub always reports Serializable, whatever level BeginDbTransaction was
                ' given. OleDbTransaction reports the level its transaction was started with.
                Return IsolationLevel.Serializable
            End Get
        End Property

        Public Overrides Sub Commit()
            ' This acts on whatever transaction the connection currently holds, then clears it. A
            ' second Commit or Rollback on the same object therefore meets Nothing and ends in
            ' NullReferenceException. OleDb throws InvalidOperationException for a transaction
            ' that has already finished.
            mConexion.Transaccion.Commit()
            mConexion.Transaccion = Nothing
        End Sub

        Public Overrides Sub Rollback()
            mConexion.Transaccion.Rollback()
            mConexion.Transaccion = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Runs its text, translated, on the connection's SQLite connection and inside its open
    ''' transaction; the ? parameters bind by position, their names ignored.
    ''' </summary>
    Public Class OleDbCommand
        Inherits DbCommand

        Private mTexto As String = ""
        Private mConexion As OleDbConnection
        Private mTransaccion As OleDbTransaction
        Private ReadOnly mParametros As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            mTexto = cmdText
            mConexion = connection
        End Sub

        Public Overrides Property CommandText As String
            Get
                Return mTexto
            End Get
            Set(ByVal value As String)
                mTexto = value
            End Set
        End Property

        ''' <summary>
        ''' Here CommandTimeout starts at 0 and is never passed on to SQLite. OleDbCommand starts at
        ''' 30 seconds and applies the value.
        ''' </summary>
        Public Overrides Property CommandTimeout As Integer
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource

        Public Shadows Property Connection As OleDbConnection
            Get
                Return mConexion
            End Get
            Set(ByVal value As OleDbConnection)
                mConexion = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return mConexion
            End Get
            Set(ByVal value As DbConnection)
                mConexion = CType(value, OleDbConnection)
            End Set
        End Property

        Public Shadows Property Transaction As OleDbTransaction
            Get
                Return mTransaccion
            End Get
            Set(ByVal value As OleDbTransaction)
                mTransaccion = value
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return mTransaccion
            End Get
            Set(ByVal value As DbTransaction)
                mTransaccion = CType(value, OleDbTransaction)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return mParametros
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return mParametros
            End Get
        End Property

        Public Overrides Sub Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function

        Private Function ComandoSqlite() As SqliteCommand
            ' The connection's open transaction is always used, and the command's Transaction
            ' property is never read. OleDb instead throws InvalidOperationException when the
            ' connection has a pending transaction and the command's Transaction is not set.
            Dim cmd As New SqliteCommand(OleDbConnection.TraducirSql(mTexto), mConexion.Sqlite, mConexion.Transaccion)
            For Each p As OleDbParameter In mParametros
                Dim sp As New SqliteParameter()
                If p.DbType <> DbType.Object Then sp.DbType = p.DbType
                sp.Value = If(p.Value Is Nothing, DBNull.Value, p.Value)
                cmd.Parameters.Add(sp)
            Next
            Return cmd
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return ComandoSqlite().ExecuteReader(behavior)
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Return ComandoSqlite().ExecuteNonQuery()
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Return ComandoSqlite().ExecuteScalar()
        End Function
    End Class

    Public Class OleDbParameter
        Inherits DbParameter

        Private mTipo As OleDbType
        Private mDbType As DbType = DbType.Object

        Public Property OleDbType As OleDbType
            Get
                Return mTipo
            End Get
            Set(ByVal value As OleDbType)
                mTipo = value
                Select Case value
                    Case OleDbType.SmallInt : mDbType = DbType.Int16
                    Case OleDbType.Integer : mDbType = DbType.Int32
                    Case OleDbType.Double : mDbType = DbType.Double
                    Case OleDbType.Date : mDbType = DbType.DateTime
                    Case OleDbType.Boolean : mDbType = DbType.Boolean
                    Case Else : mDbType = DbType.String
                End Select
            End Set
        End Property

        Public Overrides Property DbType As DbType
            Get
                Return mDbType
            End Get
            Set(ByVal value As DbType)
                ' Setting DbType leaves OleDbType as it was, and a Value given without a type
                ' keeps DbType.Object, which ComandoSqlite hands to SQLite untyped. OleDbParameter
                ' keeps the two types in step and infers them from Value.
                mDbType = value
            End Set
        End Property

        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
            mDbType = DbType.Object
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly mLista As New List(Of OleDbParameter)

        Public Overloads Function Add(ByVal parameterName As String, ByVal oleDbType As OleDbType) As OleDbParameter
            Return Add(parameterName, oleDbType, 0, "")
        End Function

        Public Overloads Function Add(ByVal parameterName As String, ByVal oleDbType As OleDbType, ByVal size As Integer, ByVal sourceColumn As String) As OleDbParameter
            Dim p As New OleDbParameter() With {.ParameterName = parameterName, .OleDbType = oleDbType, .Size = size, .SourceColumn = sourceColumn}
            mLista.Add(p)
            Return p
        End Function

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Dim p As New OleDbParameter() With {.ParameterName = parameterName, .Value = value}
            mLista.Add(p)
            Return p
        End Function

        Default Public Shadows Property Item(ByVal parameterName As String) As OleDbParameter
            Get
                ' For an unknown name, IndexOf gives -1 and List throws
                ' ArgumentOutOfRangeException; the same holds for the other by-name members below.
                ' OleDbParameterCollection throws IndexOutOfRangeException instead.
                Return mLista(IndexOf(parameterName))
            End Get
            Set(ByVal value As OleDbParameter)
                mLista(IndexOf(parameterName)) = value
            End Set
        End Property

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return mLista.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return mLista
            End Get
        End Property

        Public Overloads Overrides Function Add(ByVal value As Object) As Integer
            mLista.Add(CType(value, OleDbParameter))
            Return mLista.Count - 1
        End Function

        Public Overrides Sub AddRange(ByVal values As Array)
            For Each v As Object In values
                Add(v)
            Next
        End Sub

        Public Overrides Sub Clear()
            mLista.Clear()
        End Sub

        Public Overloads Overrides Function Contains(ByVal value As Object) As Boolean
            Return mLista.Contains(TryCast(value, OleDbParameter))
        End Function

        Public Overloads Overrides Function Contains(ByVal value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
            CType(mLista, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return mLista.GetEnumerator()
        End Function

        Public Overloads Overrides Function IndexOf(ByVal value As Object) As Integer
            Return mLista.IndexOf(TryCast(value, OleDbParameter))
        End Function

        Public Overloads Overrides Function IndexOf(ByVal parameterName As String) As Integer
            Return mLista.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            mLista.Insert(index, CType(value, OleDbParameter))
        End Sub

        Public Overrides Sub Remove(ByVal value As Object)
            mLista.Remove(CType(value, OleDbParameter))
        End Sub

        Public Overloads Overrides Sub RemoveAt(ByVal index As Integer)
            mLista.RemoveAt(index)
        End Sub

        Public Overloads Overrides Sub RemoveAt(ByVal parameterName As String)
            mLista.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overloads Overrides Function GetParameter(ByVal index As Integer) As DbParameter
            Return mLista(index)
        End Function

        Protected Overloads Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
            Return mLista(IndexOf(parameterName))
        End Function

        Protected Overloads Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
            mLista(index) = CType(value, OleDbParameter)
        End Sub

        Protected Overloads Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
            mLista(IndexOf(parameterName)) = CType(value, OleDbParameter)
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Inherits DbDataAdapter

        ''' <summary>
        ''' The event is declared with EventHandler(Of RowUpdatingEventArgs).
        ''' OleDbDataAdapter.RowUpdating uses OleDbRowUpdatingEventHandler and
        ''' OleDbRowUpdatingEventArgs.
        ''' </summary>
        Public Event RowUpdating As EventHandler(Of RowUpdatingEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            Me.SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return CType(MyBase.SelectCommand, OleDbCommand)
            End Get
            Set(ByVal value As OleDbCommand)
                MyBase.SelectCommand = value
            End Set
        End Property

        Public Shadows Property InsertCommand As OleDbCommand
            Get
                Return CType(MyBase.InsertCommand, OleDbCommand)
            End Get
            Set(ByVal value As OleDbCommand)
                MyBase.InsertCommand = value
            End Set
        End Property

        Public Shadows Property UpdateCommand As OleDbCommand
            Get
                Return CType(MyBase.UpdateCommand, OleDbCommand)
            End Get
            Set(ByVal value As OleDbCommand)
                MyBase.UpdateCommand = value
            End Set
        End Property

        Public Shadows Property DeleteCommand As OleDbCommand
            Get
                Return CType(MyBase.DeleteCommand, OleDbCommand)
            End Get
            Set(ByVal value As OleDbCommand)
                MyBase.DeleteCommand = value
            End Set
        End Property

        ''' <summary>
        ''' A join keeps all its rows, as in Jet: its table gets no key, since SQLite reports each
        ''' joined table's own key as unique in the result.
        ''' </summary>
        Protected Overrides Function Fill(ByVal dataSet As DataSet, ByVal startRecord As Integer, ByVal maxRecords As Integer, ByVal srcTable As String, ByVal command As IDbCommand, ByVal behavior As CommandBehavior) As Integer
            If command.CommandText.IndexOf(" JOIN", StringComparison.OrdinalIgnoreCase) < 0 Then Return MyBase.Fill(dataSet, startRecord, maxRecords, srcTable, command, behavior)
            Dim accion As MissingSchemaAction = MissingSchemaAction
            MissingSchemaAction = MissingSchemaAction.Add
            Try
                Return MyBase.Fill(dataSet, startRecord, maxRecords, srcTable, command, behavior And Not CommandBehavior.KeyInfo)
            Finally
                MissingSchemaAction = accion
            End Try
        End Function

        Protected Overrides Function FillSchema(ByVal dataSet As DataSet, ByVal schemaType As SchemaType, ByVal command As IDbCommand, ByVal srcTable As String, ByVal behavior As CommandBehavior) As DataTable()
            If command.CommandText.IndexOf(" JOIN", StringComparison.OrdinalIgnoreCase) < 0 Then Return MyBase.FillSchema(dataSet, schemaType, command, srcTable, behavior)
            Fill(dataSet, 0, 0, srcTable, command, CommandBehavior.SchemaOnly)
            Return New DataTable() {dataSet.Tables(srcTable)}
        End Function

        Protected Overrides Sub OnRowUpdating(ByVal value As RowUpdatingEventArgs)
            RaiseEvent RowUpdating(Me, value)
        End Sub
    End Class

    ''' <summary>
    ''' Builds INSERT, UPDATE and DELETE for a one-table SELECT from the key that the schema gives;
    ''' rows are found by their key alone.
    ''' </summary>
    Public Class OleDbCommandBuilder
        Inherits DbCommandBuilder

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            QuotePrefix = "["
            QuoteSuffix = "]"
            ' OleDbCommandBuilder defaults to CompareAllSearchableValues, which puts every
            ' original value in the WHERE clause. With OverwriteChanges a row changed elsewhere
            ' since it was read is overwritten, with no concurrency error.
            ConflictOption = ConflictOption.OverwriteChanges
            DataAdapter = adapter
        End Sub

        Public Shadows Function GetInsertCommand() As OleDbCommand
            Return CType(MyBase.GetInsertCommand(), OleDbCommand)
        End Function

        Public Shadows Function GetUpdateCommand() As OleDbCommand
            Return CType(MyBase.GetUpdateCommand(), OleDbCommand)
        End Function

        Public Shadows Function GetDeleteCommand() As OleDbCommand
            Return CType(MyBase.GetDeleteCommand(), OleDbCommand)
        End Function

        ''' <summary>
        ''' This is left empty, so built parameters keep DbType.Object and SQLite takes each value
        ''' as given. OleDbCommandBuilder sets each parameter's OleDbType from the schema.
        ''' </summary>
        Protected Overrides Sub ApplyParameterInfo(ByVal parameter As DbParameter, ByVal row As DataRow, ByVal statementType As StatementType, ByVal whereClause As Boolean)
        End Sub

        Protected Overloads Overrides Function GetParameterName(ByVal parameterOrdinal As Integer) As String
            Return "p" & parameterOrdinal
        End Function

        Protected Overloads Overrides Function GetParameterName(ByVal parameterName As String) As String
            Return parameterName
        End Function

        Protected Overrides Function GetParameterPlaceholder(ByVal parameterOrdinal As Integer) As String
            Return "?"
        End Function

        Protected Overrides Sub SetRowUpdatingHandler(ByVal adapter As DbDataAdapter)
            If adapter Is DataAdapter Then
                RemoveHandler CType(adapter, OleDbDataAdapter).RowUpdating, AddressOf AlActualizar
            Else
                AddHandler CType(adapter, OleDbDataAdapter).RowUpdating, AddressOf AlActualizar
            End If
        End Sub

        Private Sub AlActualizar(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)
            RowUpdatingHandler(e)
        End Sub
    End Class

End Namespace

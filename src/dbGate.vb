''' <summary>
''' Gives the rest of the program one gateway to a SQL Server database: a single SqlConnection is
''' built lazily from the appSettings connection string and shared by every command except the one
''' in ExecNonQueryDataSet. Stored procedures are called by name, and their parameter lists are
''' fetched from the server with DeriveParameters, then filled either by position from caller values
''' or, for DataAdapter batches, bound to DataSet columns by matching names. Writes run in a local
''' transaction on the shared connection, and several of them can also write two text files just
''' before Commit, so a file error rolls the database work back. Most methods close the shared
''' connection in Finally, while ExecDataReader hands it over to the returned reader. Configuration
''' values, the logon name, user lookups through procCheckUser, date helpers and an ItemDefAttribute
''' lookup complete the class.
''' </summary>
Public Class dbGate
    ''' <summary>
    ''' Overwritten on every read of ConnectionString, so it only holds the last value read from
    ''' configuration and is not used as a cache.
    ''' </summary>
    Private _ConnectionString As String

    ''' <summary>
    ''' Typed as String although the property exposes an Integer; the getter stores the converted
    ''' number here and VB converts it back to Integer on return.
    ''' </summary>
    Private _CommandTimeout As String

    ''' <summary>
    ''' The one connection reused by every command built through dbConnection; methods open it when
    ''' needed and close it when they finish rather than keeping it open between calls.
    ''' </summary>
    Private m_dbConnection As System.Data.SqlClient.SqlConnection

    ''' <summary>
    ''' Stays Nothing until LogonUser first reads the current Windows identity, after which that
    ''' name is kept for the life of the object.
    ''' </summary>
    Private _LogonUser As String


    Public Sub New(ByVal _LogonUser As String, ByVal _kodMes As String)


    End Sub

    Public ReadOnly Property ConnectionString() As String
        Get
            Dim ConfigReader As New System.Configuration.AppSettingsReader
            ' GetValue throws when the ZALVIZOConnectionString key is absent. The value only
            ' matters the first time dbConnection builds the connection, because that connection
            ' object is then reused.
            _ConnectionString = ConfigReader.GetValue("ZALVIZOConnectionString", GetType(String))
            Return _ConnectionString
        End Get
    End Property

    Public ReadOnly Property CommandTimeout() As Integer
        Get
            Dim ConfigReader As New System.Configuration.AppSettingsReader
            ' The value is the command timeout in seconds; GetValue returns the text and CInt
            ' converts it, so "30" becomes 30, while a non-numeric value throws
            ' InvalidCastException each time a command is built with it.
            _CommandTimeout = CInt(ConfigReader.GetValue("CommandTimeout", GetType(String)))
            Return _CommandTimeout
        End Get
    End Property

    Protected ReadOnly Property dbConnection() As System.Data.SqlClient.SqlConnection
        Get


            ' Creates the connection once per object; later calls return the same instance, which
            ' callers open when closed, and a closed instance is simply reopened on its next use.
            If (IsNothing(m_dbConnection)) Then
                m_dbConnection = New System.Data.SqlClient.SqlConnection(ConnectionString)
            End If
            Return m_dbConnection
        End Get
    End Property

    Public ReadOnly Property LogonUser() As String
        Get
            Dim _user As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent
            If IsNothing(_LogonUser) Then
                _LogonUser = _user.Name
            End If
            Return _LogonUser
        End Get
    End Property
    ''' <summary>
    ''' A plain stored value; within this class nothing but this property reads or writes _kodMes.
    ''' </summary>
    Public Property kodMes() As String
        Get
            Return _kodMes
        End Get
        Set(ByVal Value As String)
            _kodMes = Value
        End Set
    End Property
    Private _kodMes As String
    Public ReadOnly Property userMtbr() As String
        Get
            Dim outParams As Data.SqlClient.SqlParameterCollection
            ' Executes procCheckUser on every access, passing the logon name, an empty string and
            ' 0 to its input parameters in derived order, then reads the collection returned by
            ' ExecNonQueryPar after execution.
            outParams = ExecNonQueryPar("procCheckUser", LogonUser, "", 0)
            ' When the collection is empty the previous value of _userMtbr is returned, which is
            ' Nothing before any successful call.
            If outParams.Count > 0 Then
                ' DeriveParameters puts RETURN_VALUE at index 0, so index 2 is the procedure's
                ' second declared parameter; assigning its Value to a String uses implicit
                ' conversion, and a DBNull value cannot convert and throws.
                _userMtbr = outParams(2).Value
            End If
            Return _userMtbr
        End Get
    End Property
    Private _userMtbr As String
    Public ReadOnly Property prior() As String
        Get
            Dim outParams As Data.SqlClient.SqlParameterCollection
            ' Runs procCheckUser again with the same inputs as userMtbr, so reading both
            ' properties executes the procedure twice.
            outParams = ExecNonQueryPar("procCheckUser", LogonUser, "", 0)
            If outParams.Count > 0 Then
                ' Index 3 is the procedure's third declared parameter, counting from 1 after
                ' RETURN_VALUE at index 0.
                _prior = outParams(3).Value
            End If
            Return _prior
        End Get
    End Property
    Private _prior As String
    Private _appPath As String
    Public ReadOnly Property appPath() As String
        Get
            Dim ConfigReader As New System.Configuration.AppSettingsReader
            ' Like the other configuration properties, this rereads appSettings on every access,
            ' and a missing key makes GetValue throw.
            _appPath = ConfigReader.GetValue("appPath", GetType(String))
            Return _appPath
        End Get
    End Property
    Private _SigFileName As String
    Public ReadOnly Property SigFileName() As String
        Get
            Dim fmt As New System.Globalization.DateTimeFormatInfo
            ' With a DateTimeFormatInfo as provider, ToString uses the general pattern, which is
            ' the short date pattern, a space, and the long time pattern; the date pattern here
            ' carries the whole timestamp and the time patterns are emptied.
            fmt.LongDatePattern = "yyyy-MM-dd-HHmmss"
            fmt.ShortDatePattern = "yyyy-MM-dd-HHmmss"
            fmt.LongTimePattern = ""
            fmt.ShortTimePattern = ""

            ' Now is turned into a string and parsed back, which drops fractions of a second, so
            ' two calls within the same second give the same name; Trim removes the trailing space
            ' left by the empty time pattern, e.g. a time of 14:07:09 makes the name end in
            ' -140709.
            _SigFileName = Trim(DateTime.Parse(Now()).ToString(fmt))

            Return _SigFileName
        End Get
    End Property
    Private _serverCert As String
    Public ReadOnly Property serverCert() As String
        Get
            Dim ConfigReader As New System.Configuration.AppSettingsReader
            ' Read fresh from appSettings each time; GetValue throws if serverCert is not
            ' configured.
            _serverCert = ConfigReader.GetValue("serverCert", GetType(String))
            Return _serverCert
        End Get
    End Property
    Private _storeToOpen As String
    Public ReadOnly Property storeToOpen() As String
        Get
            Dim ConfigReader As New System.Configuration.AppSettingsReader
            ' Read fresh from appSettings each time; GetValue throws if storeToOpen is not
            ' configured.
            _storeToOpen = ConfigReader.GetValue("storeToOpen", GetType(String))
            Return _storeToOpen
        End Get
    End Property
    Private _NTFSGroup As String
    Public ReadOnly Property NTFSGroup() As String
        Get
            Dim ConfigReader As New System.Configuration.AppSettingsReader
            ' Read fresh from appSettings each time; GetValue throws if NTFSGroup is not
            ' configured.
            _NTFSGroup = ConfigReader.GetValue("NTFSGroup", GetType(String))
            Return _NTFSGroup
        End Get
    End Property
    Private _shemaPath As String
    Public ReadOnly Property shemaPath() As String
        Get
            Dim ConfigReader As New System.Configuration.AppSettingsReader
            ' Read fresh from appSettings each time; GetValue throws if shemaPath is not
            ' configured.
            _shemaPath = ConfigReader.GetValue("shemaPath", GetType(String))
            Return _shemaPath
        End Get
    End Property
    Private _DefaultCertificate1 As String
    Public ReadOnly Property DefaultCertificate1() As String
        Get
            Dim ConfigReader As New System.Configuration.AppSettingsReader
            ' Read fresh from appSettings each time; GetValue throws if DefaultCertificate1 is not
            ' configured.
            _DefaultCertificate1 = ConfigReader.GetValue("DefaultCertificate1", GetType(String))
            Return _DefaultCertificate1
        End Get
    End Property

#Region "Command Parameters"

    Private Sub AddParameters(ByVal objCommand As System.Data.SqlClient.SqlCommand, ByVal objValues() As Object)
        objCommand.Parameters.Clear()
        ' DeriveParameters makes a round trip to the server and needs an open connection and a
        ' StoredProcedure command, which is why every caller opens the connection before calling
        ' this.
        System.Data.SqlClient.SqlCommandBuilder.DeriveParameters(objCommand)
        Dim intCount As System.Int32 = 0
        For Each objParam As System.Data.SqlClient.SqlParameter In objCommand.Parameters
            If (objParam.Direction = System.Data.ParameterDirection.Input) _
                Or (objParam.Direction = System.Data.ParameterDirection.InputOutput) Then
                objParam.Value = objValues(intCount)
                intCount = intCount + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same positional binding as AddParameters, used per row by ExecNonQueryDataSet, where each
    ''' row's ItemArray supplies the values in column order.
    ''' </summary>
    Private Sub AddParametersTrans(ByVal objCommand As System.Data.SqlClient.SqlCommand, ByVal myTrans As SqlClient.SqlTransaction, ByVal objValues() As Object)
        ' The transaction is set before DeriveParameters because the connection already has a
        ' pending local transaction, and SqlClient rejects commands on such a connection that are
        ' not enlisted in it.
        objCommand.Transaction = myTrans
        objCommand.Parameters.Clear()
        System.Data.SqlClient.SqlCommandBuilder.DeriveParameters(objCommand)
        Dim intCount As System.Int32 = 0
        For Each objParam As System.Data.SqlClient.SqlParameter In objCommand.Parameters
            If (objParam.Direction = System.Data.ParameterDirection.Input) _
                Or (objParam.Direction = System.Data.ParameterDirection.InputOutput) Then
                objParam.Value = objValues(intCount)
                intCount = intCount + 1
            End If
        Next
    End Sub


    Private Sub AddParametersDef(ByVal objCommand As System.Data.SqlClient.SqlCommand)
        objCommand.Parameters.Clear()
        System.Data.SqlClient.SqlCommandBuilder.DeriveParameters(objCommand)
        For Each objParam As System.Data.SqlClient.SqlParameter In objCommand.Parameters
            If Left(objParam.ParameterName, 1) = "@" Then
                objParam.SourceColumn = objParam.ParameterName.Substring(1)
            Else
                objParam.SourceColumn = objParam.ParameterName
            End If
        Next
    End Sub
    ''' <summary>
    ''' Used for the Del and Upd procedures, whose parameters may ask for a row's values as
    ''' originally loaded rather than as edited.
    ''' </summary>
    Private Sub AddParametersDefUpdate(ByVal objCommand As System.Data.SqlClient.SqlCommand)
        objCommand.Parameters.Clear()
        System.Data.SqlClient.SqlCommandBuilder.DeriveParameters(objCommand)
        Dim pos As Integer = 0
        For Each objParam As System.Data.SqlClient.SqlParameter In objCommand.Parameters

            ' InStr returns a 1-based position or 0, so any parameter name containing @Original_
            ' takes the Original branch.
            pos = InStr(objParam.ParameterName, "@Original_")

            If pos > 0 Then
                ' Substring(10) drops the ten characters of "@Original_", so @Original_Id binds
                ' column Id with its Original version, the value the row had before local edits;
                ' other parameters keep the default Current version.
                objParam.SourceColumn = objParam.ParameterName.Substring(10)
                objParam.SourceVersion = DataRowVersion.Original
            Else

                If (Left(objParam.ParameterName, 1) = "@") Then

                    objParam.SourceColumn = objParam.ParameterName.Substring(1)
                Else

                    objParam.SourceColumn = objParam.ParameterName
                End If

            End If

        Next


    End Sub
#End Region

    ''' <summary>
    ''' The source string picks the command type: "sp", "table" or "text". Any other string leaves
    ''' sourceCmdType at 0, which is not a defined CommandType, so assigning it to the command
    ''' throws before anything runs.
    ''' </summary>
    Public Function ExecDataReader(ByVal source As String, ByVal strStoredProc As String, ByVal ParamArray objValues() As Object) As System.Data.SqlClient.SqlDataReader
        Dim objCommand As System.Data.SqlClient.SqlCommand
        objCommand = New System.Data.SqlClient.SqlCommand
        Dim sourceCmdType As System.Int32
        objCommand.CommandText = strStoredProc

        Select Case source
            Case Is = "sp"
                sourceCmdType = CommandType.StoredProcedure
            Case Is = "table"
                sourceCmdType = CommandType.TableDirect
            Case Is = "text"
                sourceCmdType = CommandType.Text

        End Select
        objCommand.CommandType = sourceCmdType
        objCommand.Connection = Me.dbConnection
        objCommand.CommandTimeout = Me.CommandTimeout

        Try
            ' Opens only from Closed, so a connection that is already open, or in another state,
            ' is used as it is.
            If objCommand.Connection.State = ConnectionState.Closed Then
                objCommand.Connection.Open()
            End If
            If source = "sp" Then
                ' Parameters are derived and bound only for "sp"; for "text" and "table" any
                ' values passed are ignored.
                If objValues.Length = 0 Then
                    'any params for SP
                Else
                    AddParameters(objCommand, objValues)
                End If

            End If

            ' CommandBehavior.CloseConnection makes closing the reader close the shared
            ' connection. The caller must close the reader before calling another method of this
            ' object, since those reuse the same connection and close it in their Finally blocks.
            Return objCommand.ExecuteReader(CommandBehavior.CloseConnection)
        Catch ex As System.Exception
            ' No reader exists on this path, so the connection is closed here instead of through
            ' the reader.
            objCommand.Connection.Close()
            Throw ex
        Finally
            ' Disposing the command does not close the returned reader or its connection, so the
            ' reader stays usable after this method returns.
            objCommand.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Same source selection and parameter binding as ExecDataReader, but the rows are buffered
    ''' into a new DataSet, so nothing stays tied to the connection afterwards.
    ''' </summary>
    Public Function ExecDataSet(ByVal source As String, ByVal tableName As String, ByVal strStoredProc As String, ByVal ParamArray objValues() As Object) As DataSet
        Dim objCommand As System.Data.SqlClient.SqlCommand
        Dim objDataAdapter As System.Data.SqlClient.SqlDataAdapter = Nothing
        objCommand = New System.Data.SqlClient.SqlCommand
        Dim sourceCmdType As System.Int32
        objCommand.CommandText = strStoredProc

        Select Case source
            Case Is = "sp"
                sourceCmdType = CommandType.StoredProcedure
            Case Is = "table"
                sourceCmdType = CommandType.TableDirect
            Case Is = "text"
                sourceCmdType = CommandType.Text

        End Select
        objCommand.CommandType = sourceCmdType
        objCommand.Connection = Me.dbConnection
        objCommand.CommandTimeout = Me.CommandTimeout
        Try
            If objCommand.Connection.State = ConnectionState.Closed Then
                objCommand.Connection.Open()
            End If
            If source = "sp" Then
                If objValues.Length = 0 Then
                    ' You got any params for SP?
                Else
                    AddParameters(objCommand, objValues)
                End If
            End If

            objDataAdapter = New System.Data.SqlClient.SqlDataAdapter(objCommand)
            Dim objDataSet As New DataSet
            ' With no table mappings the rows land in a DataTable named tableName; a procedure
            ' returning several result sets fills tableName, tableName1 and so on.
            objDataAdapter.Fill(objDataSet, tableName)

            ' The dataset holds the rows, so the shared connection is closed on success too.
            Return objDataSet
        Catch ex As System.Exception
            ' Close is also called in Finally; calling Close on an already closed connection has
            ' no effect, so the double close is harmless.
            objCommand.Connection.Close()
            Throw ex
        Finally
            objCommand.Connection.Close()
            If Not objDataAdapter Is Nothing Then
                objDataAdapter.Dispose()
            End If
            objCommand.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Derives and binds parameters before BeginTransaction, so DeriveParameters runs before the
    ''' connection has a pending transaction. No CommandTimeout is set, so the SqlCommand default of
    ''' 30 seconds applies.
    ''' </summary>
    Public Sub ExecNonQuery(ByVal strStoredProc As String, ByVal cliCont As String, ByVal cliFile As String, ByVal srvCont As String, ByVal srvFile As String, ByVal ParamArray objValues() As Object)

        Dim myTrans As System.Data.SqlClient.SqlTransaction = Nothing
        Dim objCommand As System.Data.SqlClient.SqlCommand
        objCommand = New System.Data.SqlClient.SqlCommand
        objCommand.CommandText = strStoredProc
        objCommand.CommandType = CommandType.StoredProcedure
        objCommand.Connection = Me.dbConnection

        Try

            If objCommand.Connection.State = ConnectionState.Closed Then
                objCommand.Connection.Open()
            End If
            If objValues.Length = 0 Then
                ' You got any params for SP?
            Else
                AddParameters(objCommand, objValues)
            End If

            myTrans = dbConnection.BeginTransaction
            objCommand.Transaction = myTrans
            objCommand.ExecuteNonQuery()

            ' All four strings must be non-empty for either file to be written; VB treats Nothing
            ' as equal to "", so a Nothing argument also skips both files. The files are written
            ' before Commit, so a file error rolls the procedure's work back, while a failing
            ' Commit leaves the files already written.
            If (cliCont <> "") And (cliFile <> "") And (srvCont <> "") And (srvFile <> "") Then
                WriteSignedFile(cliCont, cliFile)
                WriteSignedFile(srvCont, srvFile)
            End If

            myTrans.Commit()

        Catch ex As System.Exception
            ' myTrans is still Nothing when opening the connection or deriving parameters fails,
            ' and then there is nothing to roll back.
            If Not myTrans Is Nothing Then
                myTrans.Rollback()
            End If
            Throw ex
        Finally

            ' Runs on success and failure alike, so the shared connection is always closed when
            ' this method returns.
            objCommand.Connection.Close()

        End Try
    End Sub

    'This should be used within a transaction (something like in AddParametersTrans()

    Public Sub ExecNonQueryDataSet(ByVal strStoredProc As String, ByVal ds As DataSet)
        ' Uses its own connection rather than the shared one, so it neither depends on nor
        ' disturbs the shared connection's state. Every row of the first table calls the procedure
        ' once inside a single transaction, with the row's values bound in column order, so column
        ' order must match the procedure's input order. A Nothing DataSet or an empty table
        ' commits an empty transaction.
        Dim Conn As System.Data.SqlClient.SqlConnection = New System.Data.SqlClient.SqlConnection(Me.ConnectionString)

        Conn.Open()

        Dim myTrans As System.Data.SqlClient.SqlTransaction = Conn.BeginTransaction
        Dim Command As System.Data.SqlClient.SqlCommand = Conn.CreateCommand
        Command.CommandText = strStoredProc
        Command.CommandType = CommandType.StoredProcedure
        Command.Transaction = myTrans
        Try
            If Not (ds Is Nothing) Then
                ' A DataSet with no tables throws here; the catch then rolls back and rethrows.
                If ds.Tables(0).Rows.Count > 0 Then
                    For Ind1 As Long = 0 To ds.Tables(0).Rows.Count - 1
                        ' Parameters are derived again for every row, costing one extra server
                        ' round trip per row.
                        AddParametersTrans(Command, myTrans, ds.Tables(0).Rows(Ind1).ItemArray)
                        Command.ExecuteNonQuery()

                    Next
                End If
            End If
            myTrans.Commit()

        Catch ex As System.Exception
            Try
                ' Rollback can itself throw a SqlException, for example when the server has
                ' already ended the transaction.
                myTrans.Rollback()
            Catch excpRollback As SqlClient.SqlException
                ' A finished or broken SqlTransaction reports Nothing as its Connection; in that
                ' case the rollback error is dropped and the original exception below is rethrown
                ' instead.
                If Not myTrans.Connection Is Nothing Then
                    Throw excpRollback
                End If
            End Try
            Throw ex
        Finally

            ' Command.Connection is the local Conn, so this closes the connection opened for this
            ' call.
            Command.Connection.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Returns the command's parameter collection after execution so callers can read RETURN_VALUE
    ''' at index 0 and any output values, which are filled in once ExecuteNonQuery completes.
    ''' userMtbr and prior read their results this way.
    ''' </summary>
    Public Function ExecNonQueryPar(ByVal strStoredProc As String, ByVal ParamArray objValues() As Object) As SqlClient.SqlParameterCollection
        Dim objCommand As System.Data.SqlClient.SqlCommand
        objCommand = New System.Data.SqlClient.SqlCommand
        objCommand.CommandText = strStoredProc
        objCommand.CommandType = CommandType.StoredProcedure
        objCommand.CommandTimeout = Me.CommandTimeout
        objCommand.Connection = Me.dbConnection

        Try

            ' Opens whenever the state is anything but Open, unlike ExecDataReader and
            ' ExecDataSet, which open only from Closed.
            If objCommand.Connection.State <> ConnectionState.Open Then
                objCommand.Connection.Open()
            End If
            If objValues.Length = 0 Then
                ' You got any params for SP?
            Else
                AddParameters(objCommand, objValues)
            End If

            objCommand.ExecuteNonQuery()

            ' The parameter objects keep their values after the connection closes in Finally, so
            ' the returned collection is still readable by the caller.
            Return objCommand.Parameters

        Catch ex As System.Exception
            Throw ex
        Finally

            objCommand.Connection.Close()

        End Try
    End Function

    Public Function ExecScalar(ByVal strStoredProc As String, ByVal ParamArray objValues() As Object) As Object
        Dim objCommand As System.Data.SqlClient.SqlCommand
        objCommand = New System.Data.SqlClient.SqlCommand
        objCommand.CommandText = strStoredProc
        objCommand.CommandType = CommandType.StoredProcedure
        objCommand.Connection = Me.dbConnection

        Try
            ' Like the other methods, this opens the shared connection only when it is not open.
            If objCommand.Connection.State <> ConnectionState.Open Then objCommand.Connection.Open()
            If objValues.Length = 0 Then
                ' You got any params for SP?
            Else
                AddParameters(objCommand, objValues)
            End If
            ' ExecuteScalar gives the first column of the first row, Nothing when the procedure
            ' returns no rows, and DBNull.Value when that cell is NULL. No CommandTimeout is set,
            ' so the default applies.
            ExecScalar = objCommand.ExecuteScalar()

        Catch ex As System.Exception
            Throw ex
        Finally

            objCommand.Connection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Saves the changes in ds through four procedures named from strItem: "Client" yields
    ''' procClientSel, procClientIns, procClientUpd and procClientDel. All four commands share the
    ''' dbConnection instance, so opening it through cmdUpdItem opens it for all of them, and their
    ''' parameters are derived before the transaction begins.
    ''' </summary>
    Public Sub UpdateAll(ByVal ds As System.Data.DataSet, ByVal strItem As String, ByVal disconected As Boolean, ByVal cliCont As String, ByVal cliFile As String, ByVal srvCont As String, ByVal srvFile As String)
        Dim myTrans As System.Data.SqlClient.SqlTransaction = Nothing
        Dim daItem As System.Data.SqlClient.SqlDataAdapter = Nothing
        Dim cmdSelItem As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        Dim cmdDelItem As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        Dim cmdInsItem As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        Dim cmdUpdItem As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()

        cmdSelItem.CommandText = "proc" & strItem & "Sel"
        cmdSelItem.CommandType = CommandType.StoredProcedure
        cmdSelItem.Connection = Me.dbConnection

        cmdDelItem.CommandText = "proc" & strItem & "Del"
        cmdDelItem.CommandType = CommandType.StoredProcedure
        cmdDelItem.Connection = Me.dbConnection

        cmdInsItem.CommandText = "proc" & strItem & "Ins"
        cmdInsItem.CommandType = CommandType.StoredProcedure
        cmdInsItem.Connection = Me.dbConnection

        cmdUpdItem.CommandText = "proc" & strItem & "Upd"
        cmdUpdItem.CommandType = CommandType.StoredProcedure
        cmdUpdItem.Connection = Me.dbConnection

        Try
            If cmdUpdItem.Connection.State = ConnectionState.Closed Then
                cmdUpdItem.Connection.Open()
            End If

            AddParametersDef(cmdSelItem)
            AddParametersDef(cmdInsItem)
            ' Delete and update procedures get Original-version binding for their @Original_
            ' parameters, while select and insert bind every parameter to current values.
            AddParametersDefUpdate(cmdDelItem)
            AddParametersDefUpdate(cmdUpdItem)

        Catch ex As System.Exception
            ' A failure here happens before any transaction exists, so closing the connection is
            ' the only cleanup needed.
            cmdUpdItem.Connection.Close()
            Throw ex
        End Try


        Try
            ' Assigned inside the Try so the catch can use Nothing to tell whether a transaction
            ' was ever started.
            myTrans = dbConnection.BeginTransaction

            cmdSelItem.Transaction = myTrans
            cmdInsItem.Transaction = myTrans
            cmdDelItem.Transaction = myTrans
            cmdUpdItem.Transaction = myTrans


            daItem = New System.Data.SqlClient.SqlDataAdapter
            ' Ignore makes the adapter skip any column without a mapping instead of raising an
            ' error, so result columns missing from the mapping list are dropped.
            daItem.MissingMappingAction = MissingMappingAction.Ignore

            daItem.SelectCommand = cmdSelItem
            daItem.DeleteCommand = cmdDelItem
            daItem.InsertCommand = cmdInsItem
            daItem.UpdateCommand = cmdUpdItem
            Dim columnCount As Integer = ds.Tables(0).Columns.Count
            ' VB array bounds are inclusive, so this holds columnCount + 1 entries: index 0 for
            ' RETURN_VALUE and indexes 1 to columnCount for the table's columns, e.g. 4 entries
            ' for a 3-column table.
            Dim Column(columnCount) As Data.Common.DataColumnMapping
            Column(0) = New Data.Common.DataColumnMapping("RETURN_VALUE", "RETURN_VALUE")
            For ind1 = 1 To columnCount
                Dim _columnName As String = ds.Tables(0).Columns(ind1 - 1).ColumnName
                Column(ind1) = New Data.Common.DataColumnMapping(_columnName, _columnName)
            Next

            ' Maps the adapter's default source table "Table" to the DataTable named strItem. The
            ' mapped columns come from ds.Tables(0), while Fill and Update act on the table named
            ' strItem, so the two are expected to be the same table.
            Dim Table() As Data.Common.DataTableMapping = {New Data.Common.DataTableMapping("Table", strItem, Column)}

            daItem.TableMappings.AddRange(Table)

            If disconected = True Then
                ' In disconnected mode the table is first refilled from the Sel procedure inside
                ' the same transaction, and only then are pending changes collected.
                daItem.Fill(ds, "Table")
                Dim changedrows As DataSet
                changedrows = ds.GetChanges

                If Not (changedrows Is Nothing) Then

                    If Not (changedrows.GetChanges(DataRowState.Deleted) Is Nothing) Then
                        ' Deletions are sent first, then modifications, then additions, each in
                        ' its own Update call, so all deletes reach the server before any update
                        ' or insert.
                        daItem.Update(changedrows.GetChanges(DataRowState.Deleted))
                    End If
                    If Not (changedrows.GetChanges(DataRowState.Modified) Is Nothing) Then
                        daItem.Update(changedrows.GetChanges(DataRowState.Modified))
                    End If
                    If Not (changedrows.GetChanges(DataRowState.Added) Is Nothing) Then
                        daItem.Update(changedrows.GetChanges(DataRowState.Added))
                    End If
                    ' GetChanges returns copies, so values the adapter writes back during Update
                    ' land in those copies; AcceptChanges then marks the rows in ds itself as
                    ' unchanged.
                    ds.AcceptChanges()
                End If

            Else
                ' Without the disconnected flag, all changes go in one Update call, which
                ' processes rows in table order rather than grouping them by state.
                If Not (ds.GetChanges Is Nothing) Then daItem.Update(ds.GetChanges)
                ds.AcceptChanges()
            End If
            ' Same file rule as ExecNonQuery: both files are written only when all four strings
            ' are non-empty, and before Commit, so a file error rolls back every change saved
            ' above.
            If (cliCont <> "") And (cliFile <> "") And (srvCont <> "") And (srvFile <> "") Then
                WriteSignedFile(cliCont, cliFile)
                WriteSignedFile(srvCont, srvFile)
            End If
            myTrans.Commit()
        Catch ex As System.Exception
            ' Rolls back only if BeginTransaction succeeded; the disposals below also run again in
            ' Finally, and disposing twice has no further effect.
            If Not myTrans Is Nothing Then myTrans.Rollback()
            cmdUpdItem.Connection.Close()
            If Not daItem Is Nothing Then daItem.Dispose()
            cmdInsItem.Dispose()
            cmdDelItem.Dispose()
            cmdUpdItem.Dispose()
            Throw ex
        Finally
            cmdUpdItem.Connection.Close()
            If Not daItem Is Nothing Then daItem.Dispose()
            cmdInsItem.Dispose()
            cmdDelItem.Dispose()
            cmdUpdItem.Dispose()

        End Try

    End Sub


    ''' <summary>
    ''' Saves four DataSets in one transaction, each through its own adapter and its own four
    ''' procedures named from strItem, strItem1, strItem2 and strItem3 exactly as UpdateAll names
    ''' them. All sixteen commands share the dbConnection instance, and every parameter list is
    ''' derived before the transaction starts. A failure in any set rolls back the database work for
    ''' all four.
    ''' </summary>
    Public Sub UpdateAllNLI(ByVal ds As System.Data.DataSet, ByVal strItem As String, _
                            ByVal ds1 As System.Data.DataSet, ByVal strItem1 As String, _
                            ByVal ds2 As System.Data.DataSet, ByVal strItem2 As String, _
                            ByVal ds3 As System.Data.DataSet, ByVal strItem3 As String, _
                            ByVal disconected As Boolean, ByVal cliCont As String, _
                            ByVal cliFile As String, ByVal srvCont As String, _
                            ByVal srvFile As String)
        '1
        Dim myTrans As System.Data.SqlClient.SqlTransaction = Nothing
        Dim daItem As System.Data.SqlClient.SqlDataAdapter = Nothing
        Dim cmdSelItem As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        Dim cmdDelItem As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        Dim cmdInsItem As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        Dim cmdUpdItem As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        '2
        Dim daItem1 As System.Data.SqlClient.SqlDataAdapter = Nothing
        Dim cmdSelItem1 As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        Dim cmdDelItem1 As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        Dim cmdInsItem1 As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        Dim cmdUpdItem1 As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        '3
        Dim daItem2 As System.Data.SqlClient.SqlDataAdapter = Nothing
        Dim cmdSelItem2 As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        Dim cmdDelItem2 As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        Dim cmdInsItem2 As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        Dim cmdUpdItem2 As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        '4
        Dim daItem3 As System.Data.SqlClient.SqlDataAdapter = Nothing
        Dim cmdSelItem3 As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        Dim cmdDelItem3 As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        Dim cmdInsItem3 As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()
        Dim cmdUpdItem3 As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand()

        '1

        cmdSelItem.CommandText = "proc" & strItem & "Sel"
        cmdSelItem.CommandType = CommandType.StoredProcedure
        cmdSelItem.Connection = Me.dbConnection

        cmdDelItem.CommandText = "proc" & strItem & "Del"
        cmdDelItem.CommandType = CommandType.StoredProcedure
        cmdDelItem.Connection = Me.dbConnection

        cmdInsItem.CommandText = "proc" & strItem & "Ins"
        cmdInsItem.CommandType = CommandType.StoredProcedure
        cmdInsItem.Connection = Me.dbConnection

        cmdUpdItem.CommandText = "proc" & strItem & "Upd"
        cmdUpdItem.CommandType = CommandType.StoredProcedure
        cmdUpdItem.Connection = Me.dbConnection
        '2
        cmdSelItem1.CommandText = "proc" & strItem1 & "Sel"
        cmdSelItem1.CommandType = CommandType.StoredProcedure
        cmdSelItem1.Connection = Me.dbConnection

        cmdDelItem1.CommandText = "proc" & strItem1 & "Del"
        cmdDelItem1.CommandType = CommandType.StoredProcedure
        cmdDelItem1.Connection = Me.dbConnection

        cmdInsItem1.CommandText = "proc" & strItem1 & "Ins"
        cmdInsItem1.CommandType = CommandType.StoredProcedure
        cmdInsItem1.Connection = Me.dbConnection

        cmdUpdItem1.CommandText = "proc" & strItem1 & "Upd"
        cmdUpdItem1.CommandType = CommandType.StoredProcedure
        cmdUpdItem1.Connection = Me.dbConnection
        '3
        cmdSelItem2.CommandText = "proc" & strItem2 & "Sel"
        cmdSelItem2.CommandType = CommandType.StoredProcedure
        cmdSelItem2.Connection = Me.dbConnection

        cmdDelItem2.CommandText = "proc" & strItem2 & "Del"
        cmdDelItem2.CommandType = CommandType.StoredProcedure
        cmdDelItem2.Connection = Me.dbConnection

        cmdInsItem2.CommandText = "proc" & strItem2 & "Ins"
        cmdInsItem2.CommandType = CommandType.StoredProcedure
        cmdInsItem2.Connection = Me.dbConnection

        cmdUpdItem2.CommandText = "proc" & strItem2 & "Upd"
        cmdUpdItem2.CommandType = CommandType.StoredProcedure
        cmdUpdItem2.Connection = Me.dbConnection

        '4
        cmdSelItem3.CommandText = "proc" & strItem3 & "Sel"
        cmdSelItem3.CommandType = CommandType.StoredProcedure
        cmdSelItem3.Connection = Me.dbConnection

        cmdDelItem3.CommandText = "proc" & strItem3 & "Del"
        cmdDelItem3.CommandType = CommandType.StoredProcedure
        cmdDelItem3.Connection = Me.dbConnection

        cmdInsItem3.CommandText = "proc" & strItem3 & "Ins"
        cmdInsItem3.CommandType = CommandType.StoredProcedure
        cmdInsItem3.Connection = Me.dbConnection

        cmdUpdItem3.CommandText = "proc" & strItem3 & "Upd"
        cmdUpdItem3.CommandType = CommandType.StoredProcedure
        cmdUpdItem3.Connection = Me.dbConnection

        '1
        Try
            ' Opening through cmdUpdItem opens the single shared connection for all sixteen
            ' commands.
            If cmdUpdItem.Connection.State = ConnectionState.Closed Then
                cmdUpdItem.Connection.Open()
            End If

            AddParametersDef(cmdSelItem)
            AddParametersDef(cmdInsItem)
            AddParametersDefUpdate(cmdDelItem)
            AddParametersDefUpdate(cmdUpdItem)
            '2
            AddParametersDef(cmdSelItem1)
            AddParametersDef(cmdInsItem1)
            AddParametersDefUpdate(cmdDelItem1)
            AddParametersDefUpdate(cmdUpdItem1)
            '3
            AddParametersDef(cmdSelItem2)
            AddParametersDef(cmdInsItem2)
            AddParametersDefUpdate(cmdDelItem2)
            AddParametersDefUpdate(cmdUpdItem2)
            '4
            AddParametersDef(cmdSelItem3)
            AddParametersDef(cmdInsItem3)
            AddParametersDefUpdate(cmdDelItem3)
            AddParametersDefUpdate(cmdUpdItem3)

        Catch ex As System.Exception
            cmdUpdItem.Connection.Close()
            Throw ex
        End Try


        Try
            ' Every command of all four sets is enlisted, so Fill and Update for every set run
            ' inside this one transaction.
            myTrans = dbConnection.BeginTransaction
            '1
            cmdSelItem.Transaction = myTrans
            cmdInsItem.Transaction = myTrans
            cmdDelItem.Transaction = myTrans
            cmdUpdItem.Transaction = myTrans
            '2
            cmdSelItem1.Transaction = myTrans
            cmdInsItem1.Transaction = myTrans
            cmdDelItem1.Transaction = myTrans
            cmdUpdItem1.Transaction = myTrans
            '3
            cmdSelItem2.Transaction = myTrans
            cmdInsItem2.Transaction = myTrans
            cmdDelItem2.Transaction = myTrans
            cmdUpdItem2.Transaction = myTrans
            '4
            cmdSelItem3.Transaction = myTrans
            cmdInsItem3.Transaction = myTrans
            cmdDelItem3.Transaction = myTrans
            cmdUpdItem3.Transaction = myTrans

            daItem = New System.Data.SqlClient.SqlDataAdapter
            daItem1 = New System.Data.SqlClient.SqlDataAdapter
            daItem2 = New System.Data.SqlClient.SqlDataAdapter
            daItem3 = New System.Data.SqlClient.SqlDataAdapter

            daItem.MissingMappingAction = MissingMappingAction.Ignore
            daItem1.MissingMappingAction = MissingMappingAction.Ignore
            daItem2.MissingMappingAction = MissingMappingAction.Ignore
            daItem3.MissingMappingAction = MissingMappingAction.Ignore

            daItem.SelectCommand = cmdSelItem
            daItem.DeleteCommand = cmdDelItem
            daItem.InsertCommand = cmdInsItem
            daItem.UpdateCommand = cmdUpdItem

            daItem1.SelectCommand = cmdSelItem1
            daItem1.DeleteCommand = cmdDelItem1
            daItem1.InsertCommand = cmdInsItem1
            daItem1.UpdateCommand = cmdUpdItem1

            daItem2.SelectCommand = cmdSelItem2
            daItem2.DeleteCommand = cmdDelItem2
            daItem2.InsertCommand = cmdInsItem2
            daItem2.UpdateCommand = cmdUpdItem2

            daItem3.SelectCommand = cmdSelItem3
            daItem3.DeleteCommand = cmdDelItem3
            daItem3.InsertCommand = cmdInsItem3
            daItem3.UpdateCommand = cmdUpdItem3



            ' Each set builds its own mapping list from its own first table, giving RETURN_VALUE
            ' at index 0 followed by that table's columns, as in UpdateAll.
            Dim columnCount As Integer = ds.Tables(0).Columns.Count
            Dim columnCount1 As Integer = ds1.Tables(0).Columns.Count
            Dim columnCount2 As Integer = ds2.Tables(0).Columns.Count
            Dim columnCount3 As Integer = ds3.Tables(0).Columns.Count

            Dim Column(columnCount) As Data.Common.DataColumnMapping
            Column(0) = New Data.Common.DataColumnMapping("RETURN_VALUE", "RETURN_VALUE")

            Dim Column1(columnCount1) As Data.Common.DataColumnMapping
            Column1(0) = New Data.Common.DataColumnMapping("RETURN_VALUE", "RETURN_VALUE")

            Dim Column2(columnCount2) As Data.Common.DataColumnMapping
            Column2(0) = New Data.Common.DataColumnMapping("RETURN_VALUE", "RETURN_VALUE")

            Dim Column3(columnCount3) As Data.Common.DataColumnMapping
            Column3(0) = New Data.Common.DataColumnMapping("RETURN_VALUE", "RETURN_VALUE")

            For ind1 = 1 To columnCount
                Dim _columnName As String = ds.Tables(0).Columns(ind1 - 1).ColumnName
                Column(ind1) = New Data.Common.DataColumnMapping(_columnName, _columnName)
            Next
            For ind1 = 1 To columnCount1
                Dim _columnName As String = ds1.Tables(0).Columns(ind1 - 1).ColumnName
                Column1(ind1) = New Data.Common.DataColumnMapping(_columnName, _columnName)
            Next
            For ind1 = 1 To columnCount2
                Dim _columnName As String = ds2.Tables(0).Columns(ind1 - 1).ColumnName
                Column2(ind1) = New Data.Common.DataColumnMapping(_columnName, _columnName)
            Next
            For ind1 = 1 To columnCount3
                Dim _columnName As String = ds3.Tables(0).Columns(ind1 - 1).ColumnName
                Column3(ind1) = New Data.Common.DataColumnMapping(_columnName, _columnName)
            Next


            Dim Table() As Data.Common.DataTableMapping = {New Data.Common.DataTableMapping("Table", strItem, Column)}
            Dim Table1() As Data.Common.DataTableMapping = {New Data.Common.DataTableMapping("Table", strItem1, Column1)}
            Dim Table2() As Data.Common.DataTableMapping = {New Data.Common.DataTableMapping("Table", strItem2, Column2)}
            Dim Table3() As Data.Common.DataTableMapping = {New Data.Common.DataTableMapping("Table", strItem3, Column3)}

            daItem.TableMappings.AddRange(Table)
            daItem1.TableMappings.AddRange(Table1)
            daItem2.TableMappings.AddRange(Table2)
            daItem3.TableMappings.AddRange(Table3)

            If disconected = True Then

                ' In disconnected mode all four tables are refilled before any changes are
                ' collected from the first set.
                daItem.Fill(ds, "Table")
                daItem1.Fill(ds1, "Table")
                daItem2.Fill(ds2, "Table")
                daItem3.Fill(ds3, "Table")

                Dim changedrows As DataSet
                changedrows = ds.GetChanges
                If Not (changedrows Is Nothing) Then
                    If Not (changedrows.GetChanges(DataRowState.Deleted) Is Nothing) Then
                        daItem.Update(changedrows.GetChanges(DataRowState.Deleted))
                    End If
                    If Not (changedrows.GetChanges(DataRowState.Modified) Is Nothing) Then
                        daItem.Update(changedrows.GetChanges(DataRowState.Modified))
                    End If
                    If Not (changedrows.GetChanges(DataRowState.Added) Is Nothing) Then
                        daItem.Update(changedrows.GetChanges(DataRowState.Added))
                    End If
                    ' Each set is accepted as soon as its own updates finish; if a later set then
                    ' fails, the transaction rolls back but the earlier DataSets no longer show
                    ' those rows as changed.
                    ds.AcceptChanges()
                End If

                Dim changedrows1 As DataSet
                changedrows1 = ds1.GetChanges
                If Not (changedrows1 Is Nothing) Then
                    If Not (changedrows1.GetChanges(DataRowState.Deleted) Is Nothing) Then
                        daItem1.Update(changedrows1.GetChanges(DataRowState.Deleted))
                    End If
                    If Not (changedrows1.GetChanges(DataRowState.Modified) Is Nothing) Then
                        daItem1.Update(changedrows1.GetChanges(DataRowState.Modified))
                    End If
                    If Not (changedrows1.GetChanges(DataRowState.Added) Is Nothing) Then
                        daItem1.Update(changedrows1.GetChanges(DataRowState.Added))
                    End If
                    ds1.AcceptChanges()
                End If

                Dim changedrows2 As DataSet
                changedrows2 = ds2.GetChanges
                If Not (changedrows2 Is Nothing) Then
                    If Not (changedrows2.GetChanges(DataRowState.Deleted) Is Nothing) Then
                        daItem2.Update(changedrows2.GetChanges(DataRowState.Deleted))
                    End If
                    If Not (changedrows2.GetChanges(DataRowState.Modified) Is Nothing) Then
                        daItem2.Update(changedrows2.GetChanges(DataRowState.Modified))
                    End If
                    If Not (changedrows2.GetChanges(DataRowState.Added) Is Nothing) Then
                        daItem2.Update(changedrows2.GetChanges(DataRowState.Added))
                    End If
                    ds2.AcceptChanges()
                End If


                Dim changedrows3 As DataSet
                changedrows3 = ds3.GetChanges
                If Not (changedrows3 Is Nothing) Then
                    If Not (changedrows3.GetChanges(DataRowState.Deleted) Is Nothing) Then
                        daItem3.Update(changedrows3.GetChanges(DataRowState.Deleted))
                    End If
                    If Not (changedrows3.GetChanges(DataRowState.Modified) Is Nothing) Then
                        daItem3.Update(changedrows3.GetChanges(DataRowState.Modified))
                    End If
                    If Not (changedrows3.GetChanges(DataRowState.Added) Is Nothing) Then
                        daItem3.Update(changedrows3.GetChanges(DataRowState.Added))
                    End If
                    ds3.AcceptChanges()
                End If
            Else
                ' Without the disconnected flag each set is sent in one Update call, and
                ' AcceptChanges runs only after all four have succeeded.
                If Not (ds.GetChanges Is Nothing) Then daItem.Update(ds.GetChanges)
                If Not (ds1.GetChanges Is Nothing) Then daItem1.Update(ds1.GetChanges)
                If Not (ds2.GetChanges Is Nothing) Then daItem2.Update(ds2.GetChanges)
                If Not (ds3.GetChanges Is Nothing) Then daItem3.Update(ds3.GetChanges)

                ds.AcceptChanges()
                ds1.AcceptChanges()
                ds2.AcceptChanges()
                ds3.AcceptChanges()
            End If
            ' Same rule as UpdateAll: both files are written only when all four strings are
            ' non-empty, and before Commit.
            If (cliCont <> "") And (cliFile <> "") And (srvCont <> "") And (srvFile <> "") Then
                WriteSignedFile(cliCont, cliFile)
                WriteSignedFile(srvCont, srvFile)
            End If
            myTrans.Commit()
        Catch ex As System.Exception
            If Not myTrans Is Nothing Then myTrans.Rollback()
            Throw ex
        Finally
            cmdUpdItem.Connection.Close()
            If Not daItem Is Nothing Then daItem.Dispose()
            cmdInsItem.Dispose()
            cmdDelItem.Dispose()
            cmdUpdItem.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' FileMode.Create creates the file or truncates an existing one, so the file ends up holding
    ''' exactly content. StreamWriter writes UTF-8 without a byte order mark, and disposing it at
    ''' End Using also closes the FileStream.
    ''' </summary>
    Public Sub WriteSignedFile(ByVal content As String, ByVal pFileName As String)

        Try
            Dim myFile As New System.IO.FileStream(pFileName, System.IO.FileMode.Create, IO.FileAccess.Write)
            Using myWriter As New System.IO.StreamWriter(myFile)
                myWriter.Write(content)
            End Using
        Catch ex As Exception
            ' The new exception keeps the original message and carries the original exception as
            ' InnerException.
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Requires an exact shape of two-digit month, two-digit day and four-digit year separated by
    ''' literal dots; anything else throws FormatException. Trim only feeds the blank test, so
    ''' surrounding spaces still make ParseExact fail. Blank or Nothing input returns Nothing.
    ''' </summary>
    Public Function GetUSDateTime(ByVal _datum As String)
        If Trim(_datum) <> "" Then
            Return Date.ParseExact(_datum, "MM.dd.yyyy", Nothing)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetMKDDateTime(ByVal _datum As String)
        ' Parsing follows the date order and separators of the mk-MK culture rather than the
        ' machine's current culture.
        Dim culture = New System.Globalization.CultureInfo("mk-MK", True)
        If Trim(_datum) <> "" Then
            ' NoCurrentDateDefault makes a time-only string fall on the minimum date instead of
            ' today; blank or Nothing input returns Nothing.
            Return Date.Parse(_datum, culture, System.Globalization.DateTimeStyles.NoCurrentDateDefault)

        Else
            Return Nothing

        End If

    End Function


    Public Function FormatMKDDateTime(ByVal _datum As String) As String
        Dim MKDDateTime As String
        Dim fmt As System.Globalization.DateTimeFormatInfo
        ' An empty culture name gives the invariant culture, so input is parsed with month before
        ' day, and the result does not depend on the machine settings.
        Dim culture = New System.Globalization.CultureInfo("", False)
        fmt = New System.Globalization.DateTimeFormatInfo
        fmt.LongDatePattern = "dd.MM.yyyy"
        fmt.ShortDatePattern = "dd.MM.yyyy"
        fmt.LongTimePattern = ""
        fmt.ShortTimePattern = ""
        MKDDateTime = ""
        If Trim(_datum) <> "" Then
            ' The general format joins the dd.MM.yyyy date, a space and the empty time pattern,
            ' and Trim removes that space; an input with month 3 and day 15 comes out as 15.03
            ' followed by the four-digit year. Blank input returns an empty string.
            MKDDateTime = Trim(Date.Parse(_datum, culture).ToString(fmt))
        End If
        Return MKDDateTime
    End Function
    '*** Define custom attribute for ItemDef data  ***
    Private _ItemDefData As ItemDefAttribute
    Public Function GetItemDefData() As ItemDefAttribute
        ' Looks up the attribute on the runtime type of Me, so a derived class's ItemDefAttribute
        ' is found. A found attribute is cached; when none exists the result is Nothing and the
        ' lookup is repeated on every call.
        If IsNothing(_ItemDefData) Then
            _ItemDefData = System.Attribute.GetCustomAttribute(Me.GetType, GetType(ItemDefAttribute))
        End If
        Return _ItemDefData
    End Function

End Class

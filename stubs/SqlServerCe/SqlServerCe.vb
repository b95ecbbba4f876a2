' Stand-in for SQL Server Compact (System.Data.SqlServerCe), which cannot be had here: it hands the work on to
' Mono.Data.Sqlite. Only the types and members the program uses. The SQL the program sends is turned into
' SQLite's dialect on the way; the database file is the one the build makes from src/Data/PassPlanMS.sql.
Namespace System.Data.SqlServerCe

    Public Class SqlCeConnection
        Friend ReadOnly mobjConnection As New SqliteConnection()
        Private msPath As String = ""

        ' Only the Data Source counts: its Windows path is made a Unix one (SQLite's own open ignores MONO_IOMAP),
        ' the password and the other SQL Server Compact keywords are left out.
        Public WriteOnly Property ConnectionString() As String
            Set(ByVal Value As String)
                msPath = Regex.Match(Value, "Data Source\s*=\s*([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value.Trim().Replace("\", "/")
                mobjConnection.ConnectionString = "Data Source=" & msPath & ";BinaryGUID=False;FailIfMissing=True"
            End Set
        End Property

        Public Sub Open()
            CheckFile()
            mobjConnection.Open()
        End Sub

        ' Before a closed connection opens: SQL Server Compact's messages for a missing and for an unwritable file
        Friend Sub CheckFile()
            If mobjConnection.State <> ConnectionState.Closed Then Return
            If Not IO.File.Exists(msPath) Then
                Throw New IO.FileNotFoundException("The path is not valid. Check the directory for the database. [ Path = " & msPath & " ]", msPath)
            End If
            Try
                IO.File.Open(msPath, IO.FileMode.Open, IO.FileAccess.ReadWrite).Close()
            Catch ex As UnauthorizedAccessException
                Throw New UnauthorizedAccessException("Access to the database file is not allowed. [ File name = " & msPath & " ]", ex)
            End Try
        End Sub

        Public Function BeginTransaction() As SqlCeTransaction
            Return New SqlCeTransaction(mobjConnection.BeginTransaction())
        End Function

        Public Sub Close()
            mobjConnection.Close()
        End Sub

        Public Sub Dispose()
            mobjConnection.Dispose()
        End Sub
    End Class

    Public Class SqlCeTransaction
        Friend ReadOnly mobjTransaction As SqliteTransaction

        Friend Sub New(ByVal objTransaction As SqliteTransaction)
            mobjTransaction = objTransaction
        End Sub

        Public Sub Commit()
            mobjTransaction.Commit()
        End Sub

        Public Sub Rollback()
            mobjTransaction.Rollback()
        End Sub
    End Class

    Public Class SqlCeCommand
        Friend ReadOnly mobjCommand As SqliteCommand
        Friend mobjConnection As SqlCeConnection

        Public Sub New()
            Me.New(New SqliteCommand())
        End Sub

        Friend Sub New(ByVal objCommand As SqliteCommand)
            mobjCommand = objCommand
        End Sub

        Public WriteOnly Property CommandType() As CommandType
            Set(ByVal Value As CommandType)
                mobjCommand.CommandType = Value
            End Set
        End Property

        ' SQL Server Compact's dialect in SQLite's: a Convert(datetime,'MM/dd/yyyy',101) becomes a date literal,
        ' convert(nVarChar,date,106) gives "dd Mon yyyy", and + outside text literals joins text.
        Public WriteOnly Property CommandText() As String
            Set(ByVal Value As String)
                Value = Regex.Replace(Value, "convert\s*\(\s*datetime\s*,\s*'(\d\d)/(\d\d)/(\d{4})'\s*,\s*101\s*\)", "'$3-$1-$2 00:00:00'", RegexOptions.IgnoreCase)
                Value = Regex.Replace(Value, "convert\s*\(\s*nvarchar\s*,\s*([^,()]+?)\s*,\s*106\s*\)", _
                    "(strftime('%d',$1)||' '||substr('JanFebMarAprMayJunJulAugSepOctNovDec',strftime('%m',$1)*3-2,3)||' '||strftime('%Y',$1))", _
                    RegexOptions.IgnoreCase)
                mobjCommand.CommandText = Regex.Replace(Value, "'(?:[^']|'')*'|\+", Function(m) If(m.Value = "+", "||", m.Value))
            End Set
        End Property

        Public WriteOnly Property Connection() As SqlCeConnection
            Set(ByVal Value As SqlCeConnection)
                mobjConnection = Value
                mobjCommand.Connection = Value.mobjConnection
            End Set
        End Property

        Public WriteOnly Property Transaction() As SqlCeTransaction
            Set(ByVal Value As SqlCeTransaction)
                mobjCommand.Transaction = Value.mobjTransaction
            End Set
        End Property

        Public ReadOnly Property Parameters() As SqlCeParameterCollection
            Get
                Return New SqlCeParameterCollection(mobjCommand.Parameters)
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return mobjCommand.ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return mobjCommand.ExecuteScalar()
        End Function
    End Class

    Public Class SqlCeParameterCollection
        Private ReadOnly mobjParameters As SqliteParameterCollection

        Friend Sub New(ByVal objParameters As SqliteParameterCollection)
            mobjParameters = objParameters
        End Sub

        Public Function AddWithValue(ByVal sName As String, ByVal objValue As Object) As DbParameter
            Return mobjParameters.AddWithValue(sName, objValue)
        End Function

        ' The SQL Server type becomes the DbType SqlClient gives it
        Public Function Add(ByVal sName As String, ByVal eType As SqlDbType) As DbParameter
            Return mobjParameters.Add(sName, New SqlClient.SqlParameter(sName, eType).DbType)
        End Function

        Public Sub Clear()
            mobjParameters.Clear()
        End Sub
    End Class

    ' Fill and Update open and close the connection themselves when it is closed, so the file is checked first.
    Public Class SqlCeDataAdapter
        Friend ReadOnly mobjAdapter As New SqliteDataAdapter()
        Private mobjSelectCommand As SqlCeCommand

        Public WriteOnly Property SelectCommand() As SqlCeCommand
            Set(ByVal Value As SqlCeCommand)
                mobjSelectCommand = Value
                mobjAdapter.SelectCommand = Value.mobjCommand
            End Set
        End Property

        Public WriteOnly Property InsertCommand() As SqlCeCommand
            Set(ByVal Value As SqlCeCommand)
                mobjAdapter.InsertCommand = Value.mobjCommand
            End Set
        End Property

        Public WriteOnly Property AcceptChangesDuringFill() As Boolean
            Set(ByVal Value As Boolean)
                mobjAdapter.AcceptChangesDuringFill = Value
            End Set
        End Property

        Public Function Fill(ByVal dsData As DataSet, ByVal sTable As String) As Integer
            mobjSelectCommand.mobjConnection.CheckFile()
            Return mobjAdapter.Fill(dsData, sTable)
        End Function

        Public Function Update(ByVal dsData As DataSet, ByVal sTable As String) As Integer
            mobjSelectCommand.mobjConnection.CheckFile()
            Return mobjAdapter.Update(dsData, sTable)
        End Function

        Public Function Update(ByVal dtData As DataTable) As Integer
            mobjSelectCommand.mobjConnection.CheckFile()
            Return mobjAdapter.Update(dtData)
        End Function

        Public Sub Dispose()
            mobjAdapter.Dispose()
        End Sub
    End Class

    ' Builds the insert command on request and, when the adapter updates changed rows, the update command.
    Public Class SqlCeCommandBuilder
        Private ReadOnly mobjBuilder As SqliteCommandBuilder

        Public Sub New(ByVal objAdapter As SqlCeDataAdapter)
            mobjBuilder = New SqliteCommandBuilder(objAdapter.mobjAdapter)
        End Sub

        Public Function GetInsertCommand() As SqlCeCommand
            Return New SqlCeCommand(mobjBuilder.GetInsertCommand())
        End Function
    End Class

End Namespace

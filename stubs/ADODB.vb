' Stand-in for ADODB (ActiveX Data Objects), which needs COM and so cannot be had here. Only the
' members that the site calls, with ADO's enum values. The work is handed to SQLite through
' Mono.Data.Sqlite on the file that the connection string's Database value names. A Recordset holds
' its rows client-side; Update writes an added, changed or deleted row back to the table that the
' SELECT names, finding the row again by its SQLite rowid.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.ADODB

    Public Enum CursorTypeEnum
        adOpenUnspecified = -1
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockOptimistic = 3
    End Enum

    Public Enum CursorLocationEnum
        adUseClient = 3
    End Enum

    Public Enum ConnectModeEnum
        adModeUnknown = 0
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum CommandTypeEnum
        adCmdText = 1
    End Enum

    Public Enum DataTypeEnum
        adVarWChar = 202
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Class Connection
        Public ConnectionString As String
        ''' <summary>
        ''' ConnectionTimeout, CursorLocation and Mode are only stored in this stub and nothing
        ''' reads them, unlike ADO, which applies them when the connection opens and to its
        ''' recordsets.
        ''' </summary>
        Public ConnectionTimeout As Integer
        Public CursorLocation As CursorLocationEnum
        Public Mode As ConnectModeEnum
        Friend Sqlite As SqliteConnection

        Public ReadOnly Property State() As ObjectStateEnum
            Get
                Return If(Sqlite Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        Public Sub Open(Optional ByVal ConnectionString As String = "")
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            If Not Sqlite Is Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Sqlite = Global.System.Data.OleDb.OleDbConnection.OpenDatabase(Me.ConnectionString)
        End Sub

        Public Sub Close()
            If Sqlite Is Nothing Then Throw New InvalidOperationException("The connection is closed.")
            Sqlite.Close()
            Sqlite = Nothing
        End Sub

        ''' <summary>Runs a statement; a query's rows come back in an open Recordset.</summary>
        Public Function Execute(ByVal CommandText As String) As Recordset
            Dim cmd As New Command
            cmd.ActiveConnection = Me
            cmd.CommandText = CommandText
            Return cmd.Execute()
        End Function
    End Class

    Public Class Parameter
        Public Value As Object
    End Class

    Public Class Parameters
        Friend ReadOnly List As New List(Of Parameter)

        Public Sub Append(ByVal Item As Parameter)
            List.Add(Item)
        End Sub
    End Class

    Public Class Command
        Public ActiveConnection As Connection
        Public CommandText As String
        Public CommandType As CommandTypeEnum = CommandTypeEnum.adCmdText
        Public ReadOnly Parameters As New Parameters

        Public Function CreateParameter(Optional ByVal Name As String = "", Optional ByVal Type As DataTypeEnum = DataTypeEnum.adVarWChar, Optional ByVal Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional ByVal Size As Integer = 0, Optional ByVal Value As Object = Nothing) As Parameter
            ' Name, Type, Direction and Size are ignored in this stub and only the value is kept,
            ' unlike ADO, which types and sizes the parameter from them.
            Return New Parameter With {.Value = Value}
        End Function

        ''' <summary>Binds the ? marks in order to the appended parameters and runs the text.</summary>
        Public Function Execute() As Recordset
            Dim rs As New Recordset
            If Regex.IsMatch(CommandText, "^\s*SELECT\b", RegexOptions.IgnoreCase) Then
                rs.Open(Me)
            Else
                Using cmd As SqliteCommand = MakeCommand(CommandText)
                    cmd.ExecuteNonQuery()
                End Using
            End If
            Return rs
        End Function

        Friend Function MakeCommand(ByVal sql As String) As SqliteCommand
            If ActiveConnection Is Nothing OrElse ActiveConnection.Sqlite Is Nothing Then Throw New InvalidOperationException("The connection is closed.")
            Dim cmd As New SqliteCommand(sql, ActiveConnection.Sqlite)
            For Each p As Parameter In Parameters.List
                cmd.Parameters.Add(New SqliteParameter With {.Value = If(p.Value, DBNull.Value)})
            Next
            Return cmd
        End Function
    End Class

    Public Class Field
        Private ReadOnly Owner As Recordset
        Private ReadOnly Column As DataColumn

        Friend Sub New(ByVal owner As Recordset, ByVal column As DataColumn)
            Me.Owner = owner
            Me.Column = column
        End Sub

        Public Property Value() As Object
            Get
                Return Owner.CurrentRow()(Column)
            End Get
            Set(ByVal value As Object)
                Owner.CurrentRow()(Column) = If(value, DBNull.Value)
            End Set
        End Property
    End Class

    Public Class Fields
        Private ReadOnly Owner As Recordset

        Friend Sub New(ByVal owner As Recordset)
            Me.Owner = owner
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                Dim columns As DataColumnCollection = Owner.Table.Columns
                ' Index is always looked up as a column name in this stub, so an ordinal such as 0
                ' finds no field, unlike ADO, which also accepts a field's position.
                Dim column As DataColumn = columns(Trim(Index))
                If column Is Nothing OrElse column.ColumnName = RowIdColumn Then Throw New IndexOutOfRangeException("No field " & Index)
                Return New Field(Owner, column)
            End Get
        End Property
    End Class

    Public Class Recordset
        Friend Table As DataTable
        Private Position As Integer
        Private TableName As String
        Private Connection As Connection
        Private Added As DataRow

        ''' <summary>
        ''' Runs a SELECT (a text or a Command) and keeps all its rows. A SELECT on one table also
        ''' fetches each row's rowid, so that Update and Delete can find the row again.
        ''' </summary>
        Public Sub Open(Optional ByVal Source As Object = Nothing, Optional ByVal ActiveConnection As Object = Nothing, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional ByVal Options As Integer = -1)
            ' CursorType, LockType and Options are ignored in this stub, so a one-table SELECT can
            ' be updated whatever lock type is passed, unlike ADO, whose default read-only lock
            ' refuses Update.
            Dim cmd As Command = TryCast(Source, Command)
            If cmd Is Nothing Then
                cmd = New Command
                cmd.ActiveConnection = ActiveConnection
                cmd.CommandText = Source
            End If
            Dim sql As String = cmd.CommandText
            Dim simple As Match = Regex.Match(sql, "^\s*SELECT\s+(?!DISTINCT\b|TOP\b)(?:(?!\bFROM\b).)*\bFROM\s+(\[[^\]]+\]|[^\s,\[\]()]+)\s*(?:$|\bWHERE\b|\bORDER\b)(?!.*\b(?:GROUP|UNION|JOIN)\b)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            TableName = Nothing
            If simple.Success Then
                TableName = simple.Groups(1).Value
                sql = Regex.Replace(sql, "^\s*SELECT\s", "SELECT " & TableName & ".rowid AS " & RowIdColumn & ", ", RegexOptions.IgnoreCase)
            End If
            ' As in ADO, a failed Open leaves the recordset closed.
            Table = Nothing
            Dim loaded As New DataTable
            Using sqliteCmd As SqliteCommand = cmd.MakeCommand(sql), reader As SqliteDataReader = sqliteCmd.ExecuteReader()
                loaded.Load(reader)
            End Using
            Table = loaded
            For Each column As DataColumn In Table.Columns
                column.ReadOnly = False
                column.AllowDBNull = True
                column.MaxLength = -1
            Next
            Connection = cmd.ActiveConnection
            Position = 0
            Added = Nothing
        End Sub

        Public ReadOnly Property State() As ObjectStateEnum
            Get
                Return If(Table Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        Public ReadOnly Property EOF() As Boolean
            Get
                Return Added Is Nothing AndAlso Position >= Table.Rows.Count
            End Get
        End Property

        Public ReadOnly Property Fields() As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        Friend Function CurrentRow() As DataRow
            If Not Added Is Nothing Then Return Added
            If EOF OrElse Table.Rows(Position).RowState = DataRowState.Deleted Then Throw New InvalidOperationException("No current record.")
            Return Table.Rows(Position)
        End Function

        Public Sub MoveNext()
            If EOF Then Throw New InvalidOperationException("No current record.")
            Position += 1
        End Sub

        Public Sub AddNew()
            Added = Table.NewRow()
        End Sub

        ''' <summary>Removes the current row from its table at once (1 is adAffectCurrent).</summary>
        Public Sub Delete(Optional ByVal AffectRecords As Integer = 1)
            Dim row As DataRow = CurrentRow()
            Write("DELETE FROM " & BaseTable() & " WHERE rowid = ?", New Object() {row(RowIdColumn)})
            row.Delete()
        End Sub

        ''' <summary>Writes the added row, or the changed fields of the current row, to the table.</summary>
        Public Sub Update()
            If Not Added Is Nothing Then
                Dim names As New List(Of String), values As New List(Of Object)
                For Each column As DataColumn In Table.Columns
                    If column.ColumnName <> RowIdColumn AndAlso Not IsDBNull(Added(column)) Then
                        names.Add("[" & column.ColumnName & "]")
                        values.Add(Added(column))
                    End If
                Next
                If names.Count = 0 Then
                    Write("INSERT INTO " & BaseTable() & " DEFAULT VALUES", New Object() {})
                Else
                    Write("INSERT INTO " & BaseTable() & " (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", names.ConvertAll(Function(n) "?")) & ")", values.ToArray())
                End If
                ' The new row keeps its rowid, so that the next added row does not clash with it.
                Using lastId As New SqliteCommand("SELECT last_insert_rowid()", Connection.Sqlite)
                    Added(RowIdColumn) = lastId.ExecuteScalar()
                End Using
                Table.Rows.Add(Added)
                Position = Table.Rows.Count - 1
                Added = Nothing
            ElseIf Not EOF AndAlso Table.Rows(Position).RowState = DataRowState.Modified Then
                Dim row As DataRow = Table.Rows(Position)
                Dim sets As New List(Of String), values As New List(Of Object)
                For Each column As DataColumn In Table.Columns
                    If Not row(column, DataRowVersion.Original).Equals(row(column)) Then
                        sets.Add("[" & column.ColumnName & "] = ?")
                        values.Add(row(column))
                    End If
                Next
                values.Add(row(RowIdColumn))
                If sets.Count > 0 Then Write("UPDATE " & BaseTable() & " SET " & String.Join(", ", sets) & " WHERE rowid = ?", values.ToArray())
            End If
            Table.AcceptChanges()
        End Sub

        Public Sub Close()
            If Table Is Nothing Then Throw New InvalidOperationException("The recordset is closed.")
            Table = Nothing
            Connection = Nothing
            Added = Nothing
        End Sub

        Private Function BaseTable() As String
            If TableName Is Nothing Then Throw New InvalidOperationException("The recordset cannot be updated.")
            Return TableName
        End Function

        Private Sub Write(ByVal sql As String, ByVal values() As Object)
            Dim cmd As New Command
            cmd.ActiveConnection = Connection
            For Each value As Object In values
                cmd.Parameters.Append(cmd.CreateParameter(, , , , value))
            Next
            Using sqliteCmd As SqliteCommand = cmd.MakeCommand(sql)
                sqliteCmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class

    Friend Module RowId
        ''' <summary>The hidden column that carries each row's SQLite rowid.</summary>
        Friend Const RowIdColumn As String = "__rowid__"
    End Module

End Namespace

' Stand-in for ADODB (Microsoft ActiveX Data Objects), a COM library that can't be had here.
' It holds only the members this program calls and hands the real work to MariaDB through
' MySqlConnector: a Recordset reads its rows at Open and writes a new, changed or deleted row
' back with parameterized SQL on its base table, keyed by the table's primary key.
Imports System.Collections.Generic
Imports System.Data
Imports MySqlConnector

Namespace Global.ADODB

    Public Enum CursorTypeEnum
        adOpenKeyset = 1
        adOpenDynamic = 2
    End Enum

    Public Enum LockTypeEnum
        adLockPessimistic = 2
        adLockOptimistic = 3
    End Enum

    Public Enum DataTypeEnum
        adVarWChar = 202
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Enum AffectEnum
        adAffectCurrent = 1
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum EditModeEnum
        adEditNone = 0
        adEditInProgress = 1
        adEditAdd = 2
    End Enum

    Public Class Connection
        Friend Db As MySqlConnection

        Public Sub Open(ByVal ConnectionString As String)
            ' The string goes straight to MySqlConnection, so it must use MySqlConnector's
            ' keywords, while ADO's Open takes a provider connection string and optional user and
            ' password.
            Db = New MySqlConnection(ConnectionString)
            Db.Open()
        End Sub

        Public Sub Close()
            Db.Close()
            Db = Nothing
        End Sub

        ''' <summary>
        ''' This runs the SQL and returns nothing, while ADO's Connection.Execute returns a
        ''' Recordset and can report the rows affected.
        ''' </summary>
        Public Sub Execute(ByVal CommandText As String)
            Using cmd As New MySqlCommand(CommandText, Db)
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class

    Public Class Parameter
        Public Value As Object
    End Class

    Public Class Parameters
        Inherits List(Of Parameter)

        Public Sub Append(ByVal Param As Parameter)
            Add(Param)
        End Sub
    End Class

    ''' <summary>A command whose '?' parameters are filled by position.</summary>
    Public Class Command
        Public ActiveConnection As Connection
        Public CommandText As String
        Public ReadOnly Parameters As New Parameters

        Public Function CreateParameter(ByVal Name As String, ByVal Type As DataTypeEnum, ByVal Direction As ParameterDirectionEnum, ByVal Size As Integer, ByVal Value As Object) As Parameter
            ' Only Value is kept here, while ADO keeps the name, type, direction and size on the
            ' Parameter it returns.
            Return New Parameter With {.Value = Value}
        End Function
    End Class

    Public Class Field
        Private ReadOnly Owner As Recordset
        Private ReadOnly Name As String

        Friend Sub New(ByVal Owner As Recordset, ByVal Name As String)
            Me.Owner = Owner
            Me.Name = Name
        End Sub

        Public Property Value() As Object
            Get
                Return Owner.CurrentRow()(Name)
            End Get
            Set(ByVal Value As Object)
                Owner.CurrentRow()(Name) = If(Value Is Nothing, DBNull.Value, Value)
            End Set
        End Property
    End Class

    Public Class Recordset
        Private Db As MySqlConnection
        Private Table As DataTable
        Private BaseTable As String
        Private ReadOnly Keys As New List(Of String)
        Private Position As Integer

        ''' <summary>Source is a SQL string or a Command; the cursor and lock types are accepted as ADO takes them.</summary>
        Public Sub Open(ByVal Source As Object, Optional ByVal ActiveConnection As Connection = Nothing, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenKeyset, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockOptimistic, Optional ByVal Options As Integer = -1)
            ' CursorType, LockType and Options are ignored: the rows are copied once here and
            ' nothing is locked, while ADO with adLockPessimistic locks a record at the source as
            ' soon as it is edited.
            Dim sql As String
            Dim values As New List(Of Object)
            If TypeOf Source Is Command Then
                Dim src As Command = DirectCast(Source, Command)
                ActiveConnection = src.ActiveConnection
                sql = src.CommandText
                values = src.Parameters.ConvertAll(Function(p) p.Value)
            Else
                sql = CStr(Source)
            End If
            Db = ActiveConnection.Db
            Table = New DataTable
            Keys.Clear()
            BaseTable = Nothing
            Using cmd As MySqlCommand = NewCommand(sql, values), reader As MySqlDataReader = cmd.ExecuteReader()
                For Each col As DataRow In reader.GetSchemaTable().Rows
                    If Not IsDBNull(col("BaseTableName")) AndAlso CStr(col("BaseTableName")) <> "" Then BaseTable = CStr(col("BaseTableName"))
                    If Not IsDBNull(col("IsKey")) AndAlso CBool(col("IsKey")) Then Keys.Add(CStr(col("BaseColumnName")))
                Next
                For i As Integer = 0 To reader.FieldCount - 1
                    Table.Columns.Add(reader.GetName(i), reader.GetFieldType(i))
                Next
                Dim row(reader.FieldCount - 1) As Object
                While reader.Read()
                    reader.GetValues(row)
                    Table.Rows.Add(row)
                End While
            End Using
            Table.AcceptChanges()
            Position = 0
        End Sub

        Public Sub Close()
            Table = Nothing
        End Sub

        Public ReadOnly Property State() As Integer
            Get
                Return If(Table Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        ''' <summary>Whether the current row holds a new row or changes that Update has not written yet.</summary>
        Public ReadOnly Property EditMode() As EditModeEnum
            Get
                If EOF Then Return EditModeEnum.adEditNone
                Select Case CurrentRow().RowState
                    Case DataRowState.Added : Return EditModeEnum.adEditAdd
                    Case DataRowState.Modified : Return EditModeEnum.adEditInProgress
                    Case Else : Return EditModeEnum.adEditNone
                End Select
            End Get
        End Property

        ''' <summary>Drops the changes not yet written: a new row goes, a changed one gets back its read values.</summary>
        Public Sub CancelUpdate()
            Table.RejectChanges()
            Position = Math.Min(Position, Table.Rows.Count)
        End Sub

        Public ReadOnly Property EOF() As Boolean
            Get
                Return Position >= Table.Rows.Count
            End Get
        End Property

        Public ReadOnly Property RecordCount() As Integer
            Get
                Return Table.Rows.Count
            End Get
        End Property

        Public ReadOnly Property Fields(ByVal Name As String) As Field
            Get
                Return New Field(Me, Name)
            End Get
        End Property

        Friend Function CurrentRow() As DataRow
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            Return Table.Rows(Position)
        End Function

        Public Sub MoveFirst()
            Position = 0
        End Sub

        Public Sub MoveLast()
            ' On an empty recordset, this and MoveFirst just set Position to 0 and leave EOF true,
            ' while ADO raises an error when MoveFirst or MoveLast is called with no records.
            Position = Math.Max(0, Table.Rows.Count - 1)
        End Sub

        Public Sub MoveNext()
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            Position += 1
        End Sub

        Public Sub AddNew()
            Table.Rows.Add(Table.NewRow())
            Position = Table.Rows.Count - 1
        End Sub

        ''' <summary>Deletes the current row from the table at once; the cursor then stands on the row after it.</summary>
        Public Sub Delete(Optional ByVal AffectRecords As AffectEnum = AffectEnum.adAffectCurrent)
            Dim row As DataRow = CurrentRow()
            Run("DELETE FROM `" & BaseTable & "`" & KeyWhere(), KeyValues(row))
            Table.Rows.Remove(row)
        End Sub

        ''' <summary>Writes every new or changed row back: an INSERT of the fields that were set, or an UPDATE of the changed ones.</summary>
        Public Sub Update()
            For Each row As DataRow In Table.Rows
                If row.RowState = DataRowState.Unchanged Then Continue For
                Dim cols As New List(Of String)
                Dim values As New List(Of Object)
                For Each col As DataColumn In Table.Columns
                    If row.RowState = DataRowState.Added Then
                        If IsDBNull(row(col)) Then Continue For
                    ElseIf Object.Equals(row(col, DataRowVersion.Original), row(col)) Then
                        Continue For
                    End If
                    cols.Add("`" & col.ColumnName & "`")
                    values.Add(row(col))
                Next
                If row.RowState = DataRowState.Added Then
                    Run("INSERT INTO `" & BaseTable & "` (" & String.Join(",", cols) & ") VALUES (" & String.Join(",", cols.ConvertAll(Function(c) "?")) & ")", values)
                ElseIf cols.Count > 0 Then
                    values.AddRange(KeyValues(row))
                    Run("UPDATE `" & BaseTable & "` SET " & String.Join(",", cols.ConvertAll(Function(c) c & "=?")) & KeyWhere(), values)
                End If
                row.AcceptChanges()
            Next
        End Sub

        Private Function KeyWhere() As String
            If Keys.Count = 0 Then Throw New InvalidOperationException("The table " & BaseTable & " has no primary key to write a row back by.")
            Return " WHERE " & String.Join(" AND ", Keys.ConvertAll(Function(k) "`" & k & "`=?"))
        End Function

        Private Function KeyValues(ByVal row As DataRow) As List(Of Object)
            Dim version As DataRowVersion = If(row.RowState = DataRowState.Modified, DataRowVersion.Original, DataRowVersion.Current)
            Return Keys.ConvertAll(Function(k) row(k, version))
        End Function

        Private Function NewCommand(ByVal Sql As String, ByVal Values As List(Of Object)) As MySqlCommand
            Dim cmd As New MySqlCommand(Sql, Db)
            For Each v As Object In Values
                cmd.Parameters.Add(New MySqlParameter With {.Value = v})
            Next
            Return cmd
        End Function

        Private Sub Run(ByVal Sql As String, ByVal Values As List(Of Object))
            Using cmd As MySqlCommand = NewCommand(Sql, Values)
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class

End Namespace

' Stand-in for the Oracle client (Oracle.DataAccess.Client), handing on to PostgreSQL through Npgsql.
' Only the members that H2543LP and the other stand-ins call are here. The connection string is an
' Npgsql one. Before a statement is sent, the two pieces of Oracle's dialect PostgreSQL lacks are
' taken as the Oracle server would take them: NVL( becomes COALESCE(, and the outer-join mark (+)
' becomes LEFT JOIN. Column names come back in upper case, as Oracle gives them.

Imports System.Collections
Imports System.Data.Common
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql

Namespace Oracle.DataAccess.Client

    Public Class OracleConnection

        Friend ReadOnly Inner As New NpgsqlConnection

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Inner.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String
            Get
                Return Inner.ConnectionString
            End Get
            Set(value As String)
                Inner.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

    End Class

    Public Class OracleParameterCollection

        Friend ReadOnly Items As New List(Of NpgsqlParameter)

        ' The name is given without the colon that marks it in the SQL (:name).
        Public Sub Add(name As String, value As Object)
            ' Only Nothing becomes DBNull; Oracle stores an empty string as NULL, while PostgreSQL
            ' keeps '' as a value, so empty strings bound here are stored and compared
            ' differently.
            If value Is Nothing Then value = DBNull.Value
            Items.Add(New NpgsqlParameter(name, value))
        End Sub

    End Class

    Public Class OracleCommand

        Public Property CommandType As CommandType = CommandType.Text
        Public Property CommandText As String
        Public Property Connection As OracleConnection
        Public ReadOnly Property Parameters As New OracleParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(sql As String, conn As OracleConnection)
            CommandText = sql
            Connection = conn
        End Sub

        Public Function ExecuteReader() As OracleDataReader
            Return New OracleDataReader(MakeCommand().ExecuteReader())
        End Function

        ' Holds nothing to release: each call makes its own Npgsql command, done with once its reader is closed.
        Public Sub Dispose()
        End Sub

        Private Function MakeCommand() As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(OracleSql.ToPostgres(CommandText), Connection.Inner)
            cmd.CommandType = CommandType
            ' ODP.NET binds parameters by position unless BindByName is set, whereas Npgsql
            ' matches them by name, so the order of the Add calls matters there but not here.
            For Each p In Parameters.Items
                cmd.Parameters.Add(p.Clone())
            Next
            Return cmd
        End Function

    End Class

    ' The Npgsql reader, with the column names in upper case.
    Public Class OracleDataReader
        Inherits DbDataReader

        Private ReadOnly Inner As NpgsqlDataReader

        Friend Sub New(reader As NpgsqlDataReader)
            Inner = reader
        End Sub

        Public Overrides Function GetName(ordinal As Integer) As String
            Return Inner.GetName(ordinal).ToUpperInvariant()
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            For i = 0 To Inner.FieldCount - 1
                If String.Equals(Inner.GetName(i), name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Throw New IndexOutOfRangeException("No column named " & name)
        End Function

        Public Overrides Function GetSchemaTable() As DataTable
            Dim table = Inner.GetSchemaTable()
            If table IsNot Nothing Then
                For Each row As DataRow In table.Rows
                    row("ColumnName") = row("ColumnName").ToString().ToUpperInvariant()
                Next
            End If
            Return table
        End Function

        Public Overrides Sub Close()
            Inner.Close()
        End Sub

        Public Overrides Function Read() As Boolean
            Return Inner.Read()
        End Function

        Public Overrides Function NextResult() As Boolean
            Return Inner.NextResult()
        End Function

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return Inner.GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return Inner.GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return Inner.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return Inner.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return Inner.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return Inner.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return Inner.RecordsAffected
            End Get
        End Property

        Public Overrides Function GetValue(ordinal As Integer) As Object
            Return Inner.GetValue(ordinal)
        End Function

        Public Overrides Function GetValues(values() As Object) As Integer
            Return Inner.GetValues(values)
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return Inner.IsDBNull(ordinal)
        End Function

        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return Inner.GetFieldType(ordinal)
        End Function

        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return Inner.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return Inner.GetBoolean(ordinal)
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return Inner.GetByte(ordinal)
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Return Inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return Inner.GetChar(ordinal)
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Return Inner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return Inner.GetDateTime(ordinal)
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return Inner.GetDecimal(ordinal)
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return Inner.GetDouble(ordinal)
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return Inner.GetFloat(ordinal)
        End Function

        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return Inner.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return Inner.GetInt16(ordinal)
        End Function

        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return Inner.GetInt32(ordinal)
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return Inner.GetInt64(ordinal)
        End Function

        Public Overrides Function GetString(ordinal As Integer) As String
            Return Inner.GetString(ordinal)
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

    End Class

    ' Turns the Oracle SQL of the program into SQL that PostgreSQL takes.
    Friend Module OracleSql

        ' The outer-join mark (+) while the text is worked on; braces do not occur in the SQL.
        Private Const Mark As String = "{+}"

        Friend Function ToPostgres(sql As String) As String
            If sql Is Nothing Then Return sql
            ' Comments go, and every string literal is held aside as '<number>', so that the
            ' commas, parentheses and words inside them are not taken for SQL.
            Dim literals As New List(Of String)
            Dim text = StripComments(sql, literals)
            ' Oracle's NVL converts its second argument to the type of the first, while
            ' PostgreSQL's COALESCE needs both arguments of one compatible type, so mixing, say, a
            ' numeric and a text column can fail here where Oracle accepts it.
            text = Regex.Replace(text, "\bNVL(?=\s*\()", "COALESCE", RegexOptions.IgnoreCase)
            text = Regex.Replace(text, "\(\s*\+\s*\)", Mark)
            If text.Contains(Mark) Then text = RewriteLevel(text)
            Return Regex.Replace(text, "'(\d+)'", Function(m) literals(CInt(m.Groups(1).Value)))
        End Function

        ' Drops -- and /* */ comments outside string literals and puts each literal into the list.
        Private Function StripComments(sql As String, literals As List(Of String)) As String
            Dim result As New StringBuilder
            Dim i = 0
            Do While i < sql.Length
                If sql(i) = "'"c Then
                    Dim j = i + 1
                    Do While j < sql.Length
                        If sql(j) = "'"c Then
                            If j + 1 < sql.Length AndAlso sql(j + 1) = "'"c Then
                                j += 1
                            Else
                                Exit Do
                            End If
                        End If
                        j += 1
                    Loop
                    literals.Add(sql.Substring(i, Math.Min(j + 1, sql.Length) - i))
                    result.Append("'" & (literals.Count - 1) & "'")
                    i = j + 1
                ElseIf sql(i) = "-"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c Then
                    Dim j = sql.IndexOf(vbLf, i)
                    i = If(j < 0, sql.Length, j)
                ElseIf sql(i) = "/"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "*"c Then
                    Dim j = sql.IndexOf("*/", i + 2)
                    i = If(j < 0, sql.Length, j + 2)
                    result.Append(" ")
                Else
                    result.Append(sql(i))
                    i += 1
                End If
            Loop
            Return result.ToString()
        End Function

        ' Each parenthesised group is rewritten on its own first and stands as {number} meanwhile,
        ' so this level's own FROM and WHERE can be read without minding subqueries.
        Private Function RewriteLevel(sql As String) As String
            Dim groups As New List(Of String)
            Dim flat As New StringBuilder
            Dim depth = 0
            Dim start = 0
            For i = 0 To sql.Length - 1
                Dim c = sql(i)
                If c = "("c Then
                    If depth = 0 Then start = i + 1
                    depth += 1
                ElseIf c = ")"c Then
                    depth -= 1
                    If depth < 0 Then Return sql
                    If depth = 0 Then
                        groups.Add(RewriteLevel(sql.Substring(start, i - start)))
                        flat.Append("{" & (groups.Count - 1) & "}")
                    End If
                ElseIf depth = 0 Then
                    flat.Append(c)
                End If
            Next
            If depth <> 0 Then Return sql
            Dim text = RewriteOuterJoin(flat.ToString())
            Return Regex.Replace(text, "\{(\d+)\}", Function(m) "(" & groups(CInt(m.Groups(1).Value)) & ")")
        End Function

        ' In one SELECT with no parentheses left: every table whose columns carry the mark in WHERE
        ' leaves the comma list and is joined back with LEFT JOIN on those conditions.
        Private Function RewriteOuterJoin(sql As String) As String
            If Not sql.Contains(Mark) Then Return sql
            ' Oracle accepts (+) in any WHERE; here it is rewritten only when this level has a
            ' FROM followed by a WHERE, and otherwise the level's text is returned as it stands.
            Dim parts = Regex.Match(sql,
                "^(?<head>.*?\bFROM\b)(?<from>.*?)\bWHERE\b(?<where>.*?)(?<tail>\b(GROUP\s+BY|ORDER\s+BY|HAVING|UNION|INTERSECT|MINUS)\b.*)?$",
                RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            If Not parts.Success Then Return sql

            ' The conditions of WHERE, and those with the mark by the alias they mark.
            Dim kept As New List(Of String)
            Dim joins As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
            For Each condition In Regex.Split(parts.Groups("where").Value, "\bAND\b", RegexOptions.IgnoreCase)
                ' Oracle accepts an unqualified column(+) when the column is unambiguous; this
                ' pattern needs alias.column before the mark, so an unqualified one is not matched
                ' and its condition stays in WHERE with the mark still in it.
                Dim marked = Regex.Match(condition, "(\w+)\s*\.\s*\w+\s*" & Regex.Escape(Mark))
                If marked.Success Then
                    Dim name = marked.Groups(1).Value
                    If Not joins.ContainsKey(name) Then joins(name) = New List(Of String)
                    joins(name).Add(condition.Replace(Mark, "").Trim())
                Else
                    kept.Add(condition.Trim())
                End If
            Next

            ' The FROM items; an item's alias is its last word.
            Dim inner As New List(Of String)
            Dim outer As New StringBuilder
            For Each item In parts.Groups("from").Value.Split(","c)
                Dim words = item.Trim().Split({" ", vbTab, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim name = words(words.Length - 1)
                If joins.ContainsKey(name) Then
                    outer.Append(vbCrLf & " LEFT JOIN " & item.Trim() & " ON (" & String.Join(" AND ", joins(name)) & ")")
                Else
                    inner.Add(item.Trim())
                End If
            Next

            Dim result = parts.Groups("head").Value & " " & String.Join(" CROSS JOIN ", inner) & outer.ToString() & vbCrLf
            If kept.Count > 0 Then result &= " WHERE " & String.Join(vbCrLf & " AND ", kept) & vbCrLf
            Return result & parts.Groups("tail").Value
        End Function

    End Module

End Namespace

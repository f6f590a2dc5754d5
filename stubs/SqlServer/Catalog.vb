' Part of the SQL Server stand-in (not SQL Server): the tables of a schema script, held as the rows of
' INFORMATION_SCHEMA.COLUMNS and of the primary keys, and the one query over them that SPCCMD sends.
Imports System.Text.RegularExpressions

''' <summary>An error that the stand-in answers with an ERROR token, as SQL Server would.</summary>
Public Class TdsError
    Inherits Exception

    Public ReadOnly Number As Integer
    Public ReadOnly Severity As Byte

    Public Sub New(ByVal intNumber As Integer, ByVal bytSeverity As Byte, ByVal strMessage As String)
        MyBase.New(strMessage)
        Number = intNumber
        Severity = bytSeverity
    End Sub
End Class

''' <summary>The columns and rows of a query's answer.</summary>
Public Class ResultSet
    Public ReadOnly Names As New List(Of String)
    Public ReadOnly Types As New List(Of String)
    Public ReadOnly Rows As New List(Of Object())
End Class

Public Class Catalog

    ' The columns of INFORMATION_SCHEMA.COLUMNS that the stand-in holds, with their SQL Server types.
    Private Shared ReadOnly ColumnTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"TABLE_SCHEMA", "nvarchar"}, {"TABLE_NAME", "nvarchar"}, {"COLUMN_NAME", "nvarchar"},
        {"ORDINAL_POSITION", "int"}, {"IS_NULLABLE", "nvarchar"}, {"DATA_TYPE", "nvarchar"},
        {"CHARACTER_MAXIMUM_LENGTH", "int"}, {"NUMERIC_PRECISION", "tinyint"}, {"NUMERIC_SCALE", "int"},
        {"DATETIME_PRECISION", "smallint"}, {"DOMAIN_NAME", "nvarchar"}}

    Private Shared ReadOnly QueryShape As New Regex(
        "^SELECT (?<list>.+?) FROM INFORMATION_SCHEMA\.COLUMNS as col LEFT OUTER JOIN " &
        "\(SELECT COLUMN_NAME FROM INFORMATION_SCHEMA\.KEY_COLUMN_USAGE WHERE CONSTRAINT_NAME = " &
        "\(SELECT MIN\(CONSTRAINT_NAME\) FROM INFORMATION_SCHEMA\.TABLE_CONSTRAINTS " &
        "WHERE (?<keywhere>.+?) and CONSTRAINT_TYPE = 'PRIMARY KEY'\)\) as idx ON col\.COLUMN_NAME = idx\.COLUMN_NAME " &
        "WHERE (?<where>.+?) ORDER BY col\.(?<order>\w+)$", RegexOptions.IgnoreCase)

    Private Shared ReadOnly KeyFlag As New Regex(
        "^CASE WHEN idx\.COLUMN_NAME is NULL THEN cast\((?<no>\d+) as tinyint\) " &
        "WHEN idx\.COLUMN_NAME is NOT NULL THEN cast\((?<yes>\d+) as tinyint\) END as (?<name>\w+)$", RegexOptions.IgnoreCase)

    ' Alias types: name -> {base type, its size}.
    Private ReadOnly AliasTypes As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Columns As New List(Of Dictionary(Of String, Object))
    Private ReadOnly KeyColumns As New List(Of Dictionary(Of String, Object))

    ''' <summary>Reads CREATE TYPE schema.name FROM basetype and CREATE TABLE schema.name (...).</summary>
    Public Sub New(ByVal strScript As String)
        ' Alias types are keyed by name alone, so the schema in CREATE TYPE is ignored, unlike SQL
        ' Server, where two schemas may each hold a type of that name.
        For Each m As Match In Regex.Matches(strScript, "CREATE\s+TYPE\s+\w+\.(\w+)\s+FROM\s+(\w+)\s*(?:\(([^)]*)\))?", RegexOptions.IgnoreCase)
            AliasTypes(m.Groups(1).Value) = New String() {m.Groups(1).Value, m.Groups(2).Value.ToLowerInvariant(), m.Groups(3).Value.Trim()}
        Next
        For Each m As Match In Regex.Matches(strScript, "CREATE\s+TABLE\s+(\w+)\.(\w+)\s*\(", RegexOptions.IgnoreCase)
            AddTable(m.Groups(1).Value, m.Groups(2).Value, TableParts(strScript, m.Index + m.Length))
        Next
    End Sub

    ' The comma-separated parts between the table's parentheses.
    Private Shared Function TableParts(ByVal strScript As String, ByVal intStart As Integer) As List(Of String)
        Dim intDepth As Integer = 1
        For i As Integer = intStart To strScript.Length - 1
            If strScript(i) = "("c Then intDepth += 1
            If strScript(i) = ")"c Then intDepth -= 1
            If intDepth = 0 Then Return SplitList(strScript.Substring(intStart, i - intStart))
        Next
        Throw New FormatException("CREATE TABLE has no closing parenthesis.")
    End Function

    Private Sub AddTable(ByVal strSchema As String, ByVal strTable As String, ByVal parts As List(Of String))
        Dim tableColumns As New List(Of Dictionary(Of String, Object))
        Dim keys As New List(Of String)

        For Each strPart As String In parts
            Dim pk As Match = Regex.Match(strPart, "^(?:CONSTRAINT\s+\w+\s+)?PRIMARY\s+KEY\s*\(([^)]*)\)$", RegexOptions.IgnoreCase)
            If pk.Success Then
                For Each strKey As String In pk.Groups(1).Value.Split(","c)
                    keys.Add(strKey.Trim())
                Next
                Continue For
            End If

            Dim col As Match = Regex.Match(strPart, "^(\w+)\s+(?:\w+\.)?(\w+)\s*(?:\(([^)]*)\))?\s*(NOT\s+NULL|NULL)?\s*(PRIMARY\s+KEY)?$", RegexOptions.IgnoreCase)
            ' Only a name, a type with an optional size, NULL or NOT NULL and PRIMARY KEY are
            ' read; a column with anything else, such as DEFAULT, IDENTITY or COLLATE, stops the
            ' parse with FormatException, where SQL Server accepts the table.
            If Not col.Success Then
                Throw New FormatException("Cannot read """ & strPart & """ in CREATE TABLE " & strSchema & "." & strTable & ".")
            End If

            Dim strType As String = col.Groups(2).Value.ToLowerInvariant()
            Dim strSize As String = col.Groups(3).Value.Trim()
            Dim objDomain As Object = Nothing
            If AliasTypes.ContainsKey(strType) Then
                Dim aliasType() As String = AliasTypes(strType)
                objDomain = aliasType(0)
                strType = aliasType(1)
                strSize = aliasType(2)
            End If
            If col.Groups(5).Success Then keys.Add(col.Groups(1).Value)

            Dim row As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
                {"TABLE_SCHEMA", strSchema}, {"TABLE_NAME", strTable}, {"COLUMN_NAME", col.Groups(1).Value},
                {"ORDINAL_POSITION", tableColumns.Count + 1},
                {"IS_NULLABLE", If(col.Groups(4).Value.ToUpperInvariant().StartsWith("NOT"), "NO", "YES")},
                {"DATA_TYPE", strType}, {"CHARACTER_MAXIMUM_LENGTH", Nothing}, {"NUMERIC_PRECISION", Nothing},
                {"NUMERIC_SCALE", Nothing}, {"DATETIME_PRECISION", Nothing}, {"DOMAIN_NAME", objDomain}}
            SetSize(row, strType, strSize)
            tableColumns.Add(row)
        Next

        ' A primary key's columns are NOT NULL.
        For Each row As Dictionary(Of String, Object) In tableColumns
            If keys.Contains(CStr(row("COLUMN_NAME")), StringComparer.OrdinalIgnoreCase) Then row("IS_NULLABLE") = "NO"
        Next
        For Each strKey As String In keys
            KeyColumns.Add(New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
                {"TABLE_SCHEMA", strSchema}, {"TABLE_NAME", strTable}, {"COLUMN_NAME", strKey}})
        Next
        Columns.AddRange(tableColumns)
    End Sub

    ' The length, precision and scale that SQL Server's INFORMATION_SCHEMA.COLUMNS gives for a type.
    Private Shared Sub SetSize(ByVal row As Dictionary(Of String, Object), ByVal strType As String, ByVal strSize As String)
        Dim sizes() As String = strSize.Split(","c)
        ' Types not listed, such as float, real, text or ntext, keep null length and precision
        ' here, whereas SQL Server reports for example a NUMERIC_PRECISION of 53 for float and 24
        ' for real.
        Select Case strType
            Case "char", "varchar", "nchar", "nvarchar", "binary", "varbinary"
                If strSize.Length = 0 Then
                    row("CHARACTER_MAXIMUM_LENGTH") = 1
                ElseIf strSize.Equals("MAX", StringComparison.OrdinalIgnoreCase) Then
                    row("CHARACTER_MAXIMUM_LENGTH") = -1
                Else
                    row("CHARACTER_MAXIMUM_LENGTH") = CInt(strSize)
                End If
            Case "tinyint"
                SetNumeric(row, 3, 0)
            Case "smallint"
                SetNumeric(row, 5, 0)
            Case "int"
                SetNumeric(row, 10, 0)
            Case "bigint"
                SetNumeric(row, 19, 0)
            Case "decimal", "numeric"
                If strSize.Length = 0 Then
                    SetNumeric(row, 18, 0)
                Else
                    SetNumeric(row, CInt(sizes(0)), If(sizes.Length > 1, CInt(sizes(1)), 0))
                End If
            Case "money"
                SetNumeric(row, 19, 4)
            Case "smallmoney"
                SetNumeric(row, 10, 4)
            Case "datetime"
                row("DATETIME_PRECISION") = CShort(3)
            Case "smalldatetime", "date"
                row("DATETIME_PRECISION") = CShort(0)
            Case "time", "datetime2", "datetimeoffset"
                row("DATETIME_PRECISION") = CShort(If(strSize.Length = 0, 7, CInt(strSize)))
        End Select
    End Sub

    Private Shared Sub SetNumeric(ByVal row As Dictionary(Of String, Object), ByVal intPrecision As Integer, ByVal intScale As Integer)
        row("NUMERIC_PRECISION") = CByte(intPrecision)
        row("NUMERIC_SCALE") = intScale
    End Sub

    ''' <summary>
    ''' Evaluates SPCCMD's query: INFORMATION_SCHEMA.COLUMNS left-joined to the primary key's columns,
    ''' filtered by its parameters. Any other statement is an error.
    ''' </summary>
    Public Function Query(ByVal strStatement As String, ByVal params As Dictionary(Of String, String)) As ResultSet
        Dim m As Match = QueryShape.Match(Regex.Replace(strStatement, "\s+", " ").Trim())
        ' Any statement other than this one query shape is refused with error 102, whereas SQL
        ' Server runs any valid statement.
        If Not m.Success Then
            Throw New TdsError(102, 15, "Incorrect syntax: the SQL Server stand-in answers only the INFORMATION_SCHEMA.COLUMNS query of SPCCMD.")
        End If

        Dim keys As List(Of String) = Filter(KeyColumns, m.Groups("keywhere").Value, params).ConvertAll(Function(r) CStr(r("COLUMN_NAME")))
        Dim rows As List(Of Dictionary(Of String, Object)) = Filter(Columns, m.Groups("where").Value, params)
        Dim strOrder As String = m.Groups("order").Value
        rows = rows.OrderBy(Function(r) Field(r, strOrder)).ToList()

        Dim result As New ResultSet
        Dim values As New List(Of Func(Of Dictionary(Of String, Object), Object))
        For Each strItem As String In SplitList(m.Groups("list").Value)
            Dim col As Match = Regex.Match(strItem, "^col\.(\w+)$", RegexOptions.IgnoreCase)
            Dim flag As Match = KeyFlag.Match(strItem)
            If col.Success Then
                Dim strName As String = col.Groups(1).Value
                If Not ColumnTypes.ContainsKey(strName) Then Throw New TdsError(207, 16, "Invalid column name '" & strName & "'.")
                result.Names.Add(strName)
                result.Types.Add(ColumnTypes(strName))
                values.Add(Function(r) r(strName))
            ElseIf flag.Success Then
                Dim bytNo As Byte = CByte(flag.Groups("no").Value)
                Dim bytYes As Byte = CByte(flag.Groups("yes").Value)
                result.Names.Add(flag.Groups("name").Value)
                result.Types.Add("tinyint")
                values.Add(Function(r) If(keys.Contains(CStr(r("COLUMN_NAME")), StringComparer.OrdinalIgnoreCase), bytYes, bytNo))
            Else
                Throw New TdsError(102, 15, "Incorrect syntax near '" & strItem & "'.")
            End If
        Next

        For Each row As Dictionary(Of String, Object) In rows
            result.Rows.Add(values.ConvertAll(Function(v) v(row)).ToArray())
        Next
        Return result
    End Function

    ' A list's items, split at the commas outside parentheses.
    Private Shared Function SplitList(ByVal strList As String) As List(Of String)
        Dim items As New List(Of String)
        Dim intDepth As Integer = 0
        Dim intFrom As Integer = 0
        For i As Integer = 0 To strList.Length
            If i = strList.Length OrElse (strList(i) = ","c AndAlso intDepth = 0) Then
                items.Add(strList.Substring(intFrom, i - intFrom).Trim())
                intFrom = i + 1
            ElseIf strList(i) = "("c Then
                intDepth += 1
            ElseIf strList(i) = ")"c Then
                intDepth -= 1
            End If
        Next
        Return items
    End Function

    ' The rows that meet every "[col.]COLUMN = @parameter" of an "and" list.
    Private Shared Function Filter(ByVal rows As List(Of Dictionary(Of String, Object)), ByVal strWhere As String,
                                   ByVal params As Dictionary(Of String, String)) As List(Of Dictionary(Of String, Object))
        Dim result As List(Of Dictionary(Of String, Object)) = rows
        ' Conditions are read only as column = @parameter joined by and, and compared as text
        ' ignoring case; SQL Server accepts any predicate and compares by the column's type and
        ' collation.
        For Each strCondition As String In Regex.Split(strWhere, " and ", RegexOptions.IgnoreCase)
            Dim c As Match = Regex.Match(strCondition, "^(?:col\.)?(\w+) = @(\w+)$", RegexOptions.IgnoreCase)
            If Not c.Success Then Throw New TdsError(102, 15, "Incorrect syntax near '" & strCondition & "'.")
            If Not params.ContainsKey(c.Groups(2).Value) Then
                Throw New TdsError(137, 15, "Must declare the scalar variable ""@" & c.Groups(2).Value & """.")
            End If
            Dim strName As String = c.Groups(1).Value
            Dim strValue As String = params(c.Groups(2).Value)
            result = result.FindAll(Function(r) String.Equals(CStr(Field(r, strName)), strValue, StringComparison.OrdinalIgnoreCase))
        Next
        Return result
    End Function

    Private Shared Function Field(ByVal row As Dictionary(Of String, Object), ByVal strName As String) As Object
        If Not row.ContainsKey(strName) Then Throw New TdsError(207, 16, "Invalid column name '" & strName & "'.")
        Return row(strName)
    End Function

End Class

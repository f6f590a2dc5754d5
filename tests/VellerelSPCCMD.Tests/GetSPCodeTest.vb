Imports System.Text.RegularExpressions
Imports Xunit

Public Class GetSPCodeTest

    ' A DataSet shaped like CodeCreate's query result.
    Friend Shared Function Columns(ByVal ParamArray rows()() As Object) As DataSet
        ' Builds one table whose eleven columns follow this order, so each row array from Col must
        ' list its values in the same order; DataRowCollection.Add converts each value to the
        ' column's type.
        Dim ds As New DataSet
        Dim table As DataTable = ds.Tables.Add()
        For Each strName As String In {"TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME", "IS_NULLABLE", "DATA_TYPE"}
            table.Columns.Add(strName, GetType(String))
        Next
        table.Columns.Add("CHARACTER_MAXIMUM_LENGTH", GetType(Integer))
        table.Columns.Add("NUMERIC_PRECISION", GetType(Byte))
        table.Columns.Add("NUMERIC_SCALE", GetType(Integer))
        table.Columns.Add("PRIMARY_KEY", GetType(Byte))
        table.Columns.Add("DOMAIN_NAME", GetType(String))
        table.Columns.Add("DATETIME_PRECISION", GetType(Short))
        For Each row() As Object In rows
            table.Rows.Add(row)
        Next
        Return ds
    End Function

    ' COLUMN_NAME, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE, PRIMARY_KEY, DOMAIN_NAME, DATETIME_PRECISION
    Private Shared Function Col(ByVal strName As String, ByVal strType As String, ByVal objLength As Object, ByVal objPrecision As Object,
                                ByVal objScale As Object, ByVal bytKey As Byte, Optional ByVal objDomain As Object = Nothing,
                                Optional ByVal objDatePrecision As Object = Nothing) As Object()
        ' Schema and table are always dbo and Sample, and a key column is NOT NULL, because
        ' IS_NULLABLE is NO when bytKey is 1. Arguments left as Nothing become DBNull, so
        ' Col("Id", "int", Nothing, 10, 0, 1) gives dbo, Sample, Id, NO, int, DBNull, 10, 0, 1,
        ' DBNull, DBNull.
        Return New Object() {"dbo", "Sample", strName, If(bytKey = 1, "NO", "YES"), strType, If(objLength, DBNull.Value),
                             If(objPrecision, DBNull.Value), If(objScale, DBNull.Value), bytKey, If(objDomain, DBNull.Value),
                             If(objDatePrecision, DBNull.Value)}
    End Function

    ''' <summary>
    ''' Id is the only key column, so the tests below expect it alone in WHERE and ON clauses and
    ''' expect Code and Name in SET lists.
    ''' </summary>
    Private Shared ReadOnly Sample As DataSet = Columns(Col("Id", "int", Nothing, 10, 0, 1),
                                                        Col("Code", "char", 4, Nothing, Nothing, 0),
                                                        Col("Name", "nvarchar", 40, Nothing, Nothing, 0))

    ' GetSPCode as CodeCreate calls it with the default settings (DROP on, ALTER off, prefixes on, alias types on).
    Private Shared Function Generate(ByVal strKind As String, Optional ByVal strVer As String = "2008", Optional ByVal strAlias As String = "",
                                     Optional ByVal strUdt As String = "", Optional ByVal ds As DataSet = Nothing,
                                     Optional ByVal blnDrop As Boolean = True, Optional ByVal blnAlter As Boolean = False,
                                     Optional ByVal blnPrefix As Boolean = True, Optional ByVal blnType As Boolean = True) As String
        ' Turns the short arguments into GetSPCode's flags: one kind flag is True for S, SO, I, U,
        ' D or M, and one version flag is True for 2008, 2005 or 2000. For Generate("U", "2005")
        ' the version flags are False, True, False and only the U flag is True; the alias and
        ' table-type flags are True only when their names are not empty.
        Return basCreate.GetSPCode(If(ds, Sample), strVer = "2008", strVer = "2005", strVer = "2000", "dbo.Sample", strAlias.Length <> 0, strAlias,
                                   "dbo.up_Sample", blnDrop, blnAlter, blnPrefix, blnType,
                                   strKind = "S", strKind = "SO", strKind = "I", strKind = "U", strKind = "D", strKind = "M",
                                   strUdt.Length <> 0, strUdt)
    End Function

    ' Asserts that the script holds these lines in a row, each with its runs of blanks and tabs read as one space.
    Friend Shared Sub AssertLines(ByVal strCode As String, ByVal ParamArray lines() As String)
        ' Splits only on CRLF, then collapses each line's runs of blanks and tabs to one space and
        ' trims the line, so "    AND Code   = @chrCode" becomes "AND Code = @chrCode" and
        ' indentation never matters.
        Dim normalized As String = String.Join(vbLf, strCode.Split(New String() {vbCrLf}, StringSplitOptions.None).
                                               Select(Function(l) Regex.Replace(l, "[ \t]+", " ").Trim()))
        ' The vbLf on both sides makes each expected string match a whole line, not part of one,
        ' so "Id" does not match "Id = @intId"; it also means the block cannot start at the
        ' script's first line.
        Assert.Contains(vbLf & String.Join(vbLf, lines) & vbLf, normalized)
    End Sub

    <Fact>
    Public Sub SelectTakesEveryColumnAsParameterAndCondition()
        Dim strCode As String = Generate("S")

        AssertLines(strCode, "CREATE PROCEDURE dbo.up_Sample", "@intId int", ",@chrCode char(4)", ",@nvchrName nvarchar(40)", "AS")
        AssertLines(strCode, "SELECT", "Id", ",Code", ",Name", "FROM dbo.Sample", "WHERE", "Id = @intId", "AND Code = @chrCode", "AND Name = @nvchrName", "END TRY")
        Assert.Contains("dbo.Sampleテーブル(SELECT用)", strCode)
    End Sub

    <Fact>
    Public Sub SelectOutputReturnsOtherColumnsAsOutput()
        Dim strCode As String = Generate("SO")

        ' With SO, the key Id stays an input parameter and every other column becomes OUTPUT,
        ' filled by the SELECT below and matched on the key alone.
        AssertLines(strCode, "@intId int", ",@chrCode char(4) OUTPUT", ",@nvchrName nvarchar(40) OUTPUT", "AS")
        AssertLines(strCode, "SELECT", "@chrCode = Code", ",@nvchrName = Name", "FROM dbo.Sample", "WHERE", "Id = @intId", "END TRY")

        ' A type longer than the 20 characters that the OUTPUT column is padded to.
        Dim ds As DataSet = Columns(Col("Id", "int", Nothing, 10, 0, 1),
                                    Col("Mail", "nvarchar", 256, Nothing, Nothing, 0, "CustomerMailAddressType"))
        ' The domain name replaces both the base type and the prefix, so the parameter is @Mail;
        ' AssertLines collapses the padding, so this checks only that the long type keeps its
        ' OUTPUT.
        AssertLines(Generate("SO", ds:=ds), "@intId int", ",@Mail CustomerMailAddressType OUTPUT", "AS")
    End Sub

    <Fact>
    Public Sub InsertListsColumnsAndValues()
        Dim strCode As String = Generate("I")

        AssertLines(strCode, "@intId int", ",@chrCode char(4)", ",@nvchrName nvarchar(40)", "AS")
        AssertLines(strCode, "INSERT INTO dbo.Sample", "(", "Id", ",Code", ",Name)", "VALUES", "(", "@intId", ",@chrCode", ",@nvchrName)", "END TRY")
    End Sub

    <Fact>
    Public Sub UpdateSetsOtherColumnsWhereKey()
        Dim strCode As String = Generate("U")

        AssertLines(strCode, "@intId int", ",@chrCode char(4)", ",@nvchrName nvarchar(40)", "AS")
        AssertLines(strCode, "UPDATE dbo.Sample", "SET", "Code = @chrCode", ",Name = @nvchrName", "WHERE", "Id = @intId", "END TRY")
    End Sub

    <Fact>
    Public Sub DeleteTakesOnlyTheKey()
        Dim strCode As String = Generate("D")

        AssertLines(strCode, "CREATE PROCEDURE dbo.up_Sample", "@intId int", "AS")
        AssertLines(strCode, "DELETE FROM dbo.Sample", "WHERE", "Id = @intId", "END TRY")
    End Sub

    <Fact>
    Public Sub MergeMatchesOnKey()
        Dim strCode As String = Generate("M")

        AssertLines(strCode, "@intId int", ",@chrCode char(4)", ",@nvchrName nvarchar(40)", "AS")
        AssertLines(strCode, "MERGE INTO dbo.Sample", "USING", "(", "SELECT", "@intId AS Id", ",@chrCode AS Code", ",@nvchrName AS Name", ") AS var",
                    "ON Sample.Id = var.Id", "WHEN MATCHED THEN", "UPDATE SET", "Sample.Code = var.Code", ",Sample.Name = var.Name",
                    "WHEN NOT MATCHED THEN", "INSERT", "(", "Id", ",Code", ",Name)", "VALUES", "(", "var.Id", ",var.Code", ",var.Name);", "END TRY")
    End Sub

    <Fact>
    Public Sub AliasQualifiesColumns()
        ' An alias equal to the table name only qualifies the columns; a different alias also adds
        ' AS s to the FROM clause.
        AssertLines(Generate("S", strAlias:="Sample"), "SELECT", "Sample.Id", ",Sample.Code", ",Sample.Name", "FROM dbo.Sample", "WHERE", "Sample.Id = @intId")
        AssertLines(Generate("S", strAlias:="s"), "SELECT", "s.Id", ",s.Code", ",s.Name", "FROM dbo.Sample AS s", "WHERE", "s.Id = @intId")
        AssertLines(Generate("D", strAlias:="Sample"), "DELETE FROM dbo.Sample", "WHERE", "Sample.Id = @intId")
        ' With a different alias, DELETE names the table and takes a FROM clause that carries the
        ' alias.
        AssertLines(Generate("D", strAlias:="s"), "DELETE dbo.Sample", "FROM dbo.Sample AS s", "WHERE", "s.Id = @intId")
    End Sub

    <Fact>
    Public Sub UserDefinedTableTypeIsTheParameter()
        Dim strUpdate As String = Generate("U", strUdt:="SampleList")
        Dim strInsert As String = Generate("I", strUdt:="SampleList")

        AssertLines(strUpdate, "CREATE TYPE SampleList", "AS TABLE", "(", "Id int", ",Code char(4)", ",Name nvarchar(40)", ")", "GO")
        ' The table type replaces every column parameter with one READONLY parameter named after
        ' the type.
        AssertLines(strUpdate, "CREATE PROCEDURE dbo.up_Sample", "@SampleList SampleList READONLY", "AS")
        AssertLines(strUpdate, "UPDATE dbo.Sample", "SET", "Code = var.Code", ",Name = var.Name", "FROM dbo.Sample INNER JOIN @SampleList AS var", "ON Sample.Id = var.Id", "END TRY")
        AssertLines(strInsert, "INSERT INTO dbo.Sample", "(", "Id", ",Code", ",Name)", "SELECT", "Id", ",Code", ",Name", "FROM @SampleList", "END TRY")
        ' No text starting with {REPLACE_ may remain in the generated script.
        Assert.DoesNotContain("{REPLACE_", strInsert)
    End Sub

    <Fact>
    Public Sub OlderVersionsUseTheirTemplates()
        Dim str2005 As String = Generate("U", "2005")
        Dim str2000 As String = Generate("U", "2000")

        AssertLines(str2005, "IF EXISTS (SELECT * FROM sys.objects", "WHERE object_id = OBJECT_ID(N'dbo.up_Sample')", "AND type = N'P')", "DROP PROCEDURE dbo.up_Sample", "GO")
        AssertLines(str2005, "BEGIN TRY", "UPDATE dbo.Sample")
        AssertLines(str2000, "IF EXISTS (select * from sysobjects", "where id = object_id(N'dbo.up_Sample')", "and OBJECTPROPERTY(id, N'IsProcedure') = 1)", "DROP PROCEDURE dbo.up_Sample", "GO")
        ' The empty string stands for a blank line; after trimming, a line of only blanks matches
        ' it too.
        AssertLines(str2000, "DECLARE @err int --@@ERRORの保持", ",@row int --@@ROWCOUNTの保持", "", "UPDATE dbo.Sample")
        AssertLines(str2000, "select @err = @@ERROR,@row = @@ROWCOUNT")
    End Sub

    <Fact>
    Public Sub PrefixesComeFromThePrefixSetting()
        Dim ds As DataSet = Columns(Col("A", "char", 1, Nothing, Nothing, 1),
                                    Col("B", "varchar", -1, Nothing, Nothing, 0),
                                    Col("C", "decimal", Nothing, 12, 2, 0),
                                    Col("D", "datetimeoffset", Nothing, Nothing, Nothing, 0, objDatePrecision:=CShort(7)),
                                    Col("E", "hierarchyid", Nothing, Nothing, Nothing, 0))

        ' A length of -1 is written as MAX, datetimeoffset takes its precision from
        ' DATETIME_PRECISION, and hierarchyid gets no prefix.
        AssertLines(Generate("I", ds:=ds), "@chrA char(1)", ",@vchrB varchar(MAX)", ",@decC decimal(12,2)", ",@dtoD datetimeoffset(7)", ",@E hierarchyid", "AS")
    End Sub

    <Fact>
    Public Sub SettingsSwitchDropAlterAndPrefix()
        Dim strDefault As String = Generate("D")
        Dim strSwitched As String = Generate("D", blnDrop:=False, blnAlter:=True, blnPrefix:=False)

        ' This is checked against the raw text, not with AssertLines, so the CRLF line ends and
        ' the four-space indent of DROP must match exactly.
        Assert.Contains(vbCrLf & "    DROP PROCEDURE dbo.up_Sample" & vbCrLf & "GO" & vbCrLf & "CREATE PROCEDURE dbo.up_Sample" & vbCrLf, strDefault)
        Assert.DoesNotContain("DROP PROCEDURE", strSwitched)
        ' With prefixes off, the parameter is @Id both in the parameter list and in the WHERE
        ' clause.
        AssertLines(strSwitched, "ALTER PROCEDURE dbo.up_Sample", "@Id int", "AS")
        AssertLines(strSwitched, "WHERE", "Id = @Id")
    End Sub

    <Fact>
    Public Sub AliasTypeReplacesBaseTypeWhenIsType()
        Dim ds As DataSet = Columns(Col("Id", "int", Nothing, 10, 0, 1),
                                    Col("Name", "nvarchar", 40, Nothing, Nothing, 0, "PersonName"))

        AssertLines(Generate("I", ds:=ds), "@intId int", ",@Name PersonName", "AS")
        ' With blnType False, the PersonName domain is ignored, and the base type nvarchar(40)
        ' comes back with its prefix.
        AssertLines(Generate("I", ds:=ds, blnType:=False), "@intId int", ",@nvchrName nvarchar(40)", "AS")
    End Sub

End Class

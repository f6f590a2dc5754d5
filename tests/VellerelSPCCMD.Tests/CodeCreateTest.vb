Imports System.IO
Imports System.Reflection
Imports System.Text
Imports SqlServerStub
Imports Xunit

' CodeCreate (behind the licence check) against the SQL Server stand-in in stubs/SqlServer.
Public Class CodeCreateTest

    ''' <summary>
    ''' The composite primary key (OrderId, LineNo) is what the update test depends on: both key
    ''' columns go to the WHERE clause, and only ItemCode and Quantity go to SET.
    ''' </summary>
    Private Const Script As String =
        "CREATE TABLE dbo.OrderLine (" & vbCrLf &
        "    OrderId int NOT NULL," & vbCrLf &
        "    LineNo smallint NOT NULL," & vbCrLf &
        "    ItemCode varchar(20) NOT NULL," & vbCrLf &
        "    Quantity numeric(9,2) NULL," & vbCrLf &
        "    CONSTRAINT PK_OrderLine PRIMARY KEY (OrderId, LineNo)" & vbCrLf &
        ")" & vbCrLf & "GO"

    Private Shared ReadOnly Port As Integer = StartServer()

    Private Shared Function StartServer() As Integer
        ' The database, user and password here must match what Connection builds for a login to
        ' pass; RefusedLoginIsReported changes one of them at a time.
        Dim server As New TdsServer(New Catalog(Script), "SPC", "spcuser", "Secret#1")
        server.Start(0)
        Return server.Port
    End Function

    ' The connection string that Main builds for -S 127.0.0.1,<port> -d <database> -U spcuser -P <password>.
    Private Shared Function Connection(ByVal strDatabase As String, ByVal strPassword As String) As String
        Return "Initial Catalog=" & strDatabase & ";Data Source=127.0.0.1," & Port & ";User ID=spcuser;password=" & strPassword & ";"
    End Function

    ' CodeCreate for -T dbo.OrderLine -p dbo.up_OrderLine -K U (2008): True on failure, and what it printed.
    Private Shared Function CodeCreate(ByVal strCN As String, ByVal strFile As String) As Tuple(Of Boolean, String)
        ' CodeCreate is not public, so it is found by reflection; Invoke passes the seventeen
        ' values by position, so a change to its parameter list fails only at run time.
        Dim method As MethodInfo = GetType(basMain).GetMethod("CodeCreate", BindingFlags.NonPublic Or BindingFlags.Static)
        Return MainTest.Captured(Function() CBool(method.Invoke(Nothing, New Object() {strCN, strFile, True, False, False, "dbo.OrderLine", False, "",
                                                                                       "dbo.up_OrderLine", False, False, False, True, False, False, False, ""})))
    End Function

    Private Shared Function TempFile() As String
        ' A new GUID in each name keeps tests from sharing or overwriting a file.
        Return Path.Combine(Path.GetTempPath(), "spccmd_" & Guid.NewGuid().ToString("N") & ".sql")
    End Function

    <Fact>
    Public Sub WritesUpdateProcedureInShiftJis()
        Dim strFile As String = TempFile()

        Dim result As Tuple(Of Boolean, String) = CodeCreate(Connection("SPC", "Secret#1"), strFile)

        Assert.False(result.Item1, result.Item2)
        Assert.Contains("SPCCMD: ファイル出力が完了しました。", result.Item2)
        ' Read as Shift_JIS because the test expects the file in that encoding; another encoding
        ' would garble the Japanese heading checked below.
        Dim strCode As String = File.ReadAllText(strFile, Encoding.GetEncoding("Shift_JIS"))
        File.Delete(strFile)
        Assert.Contains("dbo.OrderLineテーブル(UPDATE用)", strCode)
        GetSPCodeTest.AssertLines(strCode, "CREATE PROCEDURE dbo.up_OrderLine", "@intOrderId int", ",@sintLineNo smallint",
                                  ",@vchrItemCode varchar(20)", ",@decQuantity numeric(9,2)", "AS")
        GetSPCodeTest.AssertLines(strCode, "UPDATE dbo.OrderLine", "SET", "ItemCode = @vchrItemCode", ",Quantity = @decQuantity",
                                  "WHERE", "OrderId = @intOrderId", "AND LineNo = @sintLineNo", "END TRY")
    End Sub

    <Fact>
    Public Sub RefusedLoginIsReported()
        Dim wrongPassword As Tuple(Of Boolean, String) = CodeCreate(Connection("SPC", "wrong"), TempFile())
        Dim otherDatabase As Tuple(Of Boolean, String) = CodeCreate(Connection("Other", "Secret#1"), TempFile())

        Assert.True(wrongPassword.Item1)
        Assert.Contains("Login failed for user 'spcuser'.", wrongPassword.Item2)
        Assert.True(otherDatabase.Item1)
        Assert.Contains("Cannot open database ""Other"" requested by the login. The login failed.", otherDatabase.Item2)
    End Sub

    <Fact>
    Public Sub UnwritableFileIsReported()
        ' The GUID folder does not exist, so login and query succeed and the failure can come only
        ' from writing the file.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "out.sql")

        Dim result As Tuple(Of Boolean, String) = CodeCreate(Connection("SPC", "Secret#1"), strFile)

        Assert.True(result.Item1)
        Assert.DoesNotContain("ファイル出力が完了しました", result.Item2)
    End Sub

End Class

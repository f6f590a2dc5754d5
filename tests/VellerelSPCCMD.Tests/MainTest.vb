Imports System.IO
Imports Xunit

' Main writes to Console, which the tests capture: run them one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class MainTest

    ' What a call returns, and what it printed.
    Friend Shared Function Captured(Of T)(ByVal action As Func(Of T)) As Tuple(Of T, String)
        ' The writer in use is saved before redirecting, and the Finally block puts it back even
        ' when the action throws, so later tests and the runner never write into this
        ' StringWriter.
        Dim output As New StringWriter
        Dim console As TextWriter = System.Console.Out
        System.Console.SetOut(output)
        Try
            Dim result As T = action()
            ' The output is read only after the action returns, so it holds everything the action
            ' printed.
            Return Tuple.Create(result, output.ToString())
        Finally
            System.Console.SetOut(console)
        End Try
    End Function

    ' Main's exit code and what it printed.
    Private Shared Function Run(ByVal ParamArray args() As String) As Tuple(Of Integer, String)
        ' The ParamArray lets each test pass flags as separate strings, which reach Main as its
        ' argument array.
        Return Captured(Function() basMain.Main(args))
    End Function

    <Fact>
    Public Sub UsagePrintsBannerAndOptions()
        Dim result As Tuple(Of Integer, String) = Run("-?")

        Assert.Equal(0, result.Item1)
        Assert.Contains("Stored Procedure Create Command Line Tool", result.Item2)
        Assert.Contains("使用法: SPCCMD", result.Item2)
        Assert.Contains("  [-K ＳＱＬ種類(S:SELECT,SO:SELECT OUTPUT,I:INSERT,U:UPDATE,D:DELETE,M:MERGE)]", result.Item2)
    End Sub

    <Fact>
    Public Sub UnknownArgumentsAreRefused()
        Dim unknown As Tuple(Of Integer, String) = Run("-S", "127.0.0.1", "-x", "value")
        Dim noFlag As Tuple(Of Integer, String) = Run("SPC", "-S", "127.0.0.1")

        Assert.Equal(1, unknown.Item1)
        Assert.Contains("SPCCMD: 引数 value はありません。", unknown.Item2)
        ' A refused argument gets its error line and exit code 1, without the usage text.
        Assert.DoesNotContain("使用法", unknown.Item2)
        Assert.Equal(1, noFlag.Item1)
        Assert.Contains("SPCCMD: 引数 SPC はありません。", noFlag.Item2)
    End Sub

    <Fact>
    Public Sub FullCommandLineStopsAtLicenceCheck()
        ' A GUID in "N" format gives 32 hex digits with no hyphens, so the path cannot match a
        ' file left by another run.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "spccmd_licence_" & Guid.NewGuid().ToString("N") & ".sql")

        Dim result As Tuple(Of Integer, String) = Run("-S", "127.0.0.1", "-d", "SPC", "-U", "sa", "-P", "secret", "-o", strFile,
                                                      "-T", "dbo.Sample", "-p", "dbo.up_Sample", "-K", "S")

        Assert.Equal(1, result.Item1)
        Assert.Contains("SPCCMD: ライセンスがありません。実行を中止します。", result.Item2)
        ' The file must not exist afterwards, which shows Main stopped before writing any output.
        Assert.False(File.Exists(strFile))
    End Sub

    <Fact>
    Public Sub LicenceKeyIsRefused()
        ' The default key, a key at the 32-character limit, and a longer key whose characters do not add up.
        Assert.False(basCreate.IsLicenseKey(1, "YOUR_LICENSE_KEY"))
        Assert.False(basCreate.IsLicenseKey(1, New String("A"c, 32)))
        Assert.False(basCreate.IsLicenseKey(1, New String("A"c, 32) & "49"))
    End Sub

End Class

' Generates the source of a SQL Server stored procedure for one table from command-line options
' and writes it to a file. Main parses the arguments into flag and value variables, then either
' prints help or checks the license and the options, builds a connection string and, only if no
' error was recorded, calls CodeCreate. CodeCreate opens the connection and reads the table's
' column metadata into a DataSet. It passes that data, the chosen version and SQL kind, and
' several application settings to GetSPCode, then hands the resulting text to FileSave. Failure
' travels back as a Boolean True, which Main turns into exit code 1.
Imports System.Data.SqlClient
Imports System.Text

Module basMain

'エントリーポイント
'コマンドライン引数を取得
Public Function Main(ByVal CmdArgs() As String) As Integer

    ' blnError collects every validation failure instead of stopping at the first one, so one run
    ' prints every message.
    Dim blnError As Boolean = False

    'コマンドライン引数
    '-U ユーザーID (省略可。指定された場合はユーザーID変数を上書きする。)
    '-P パスワード (省略可。指定された場合はパスワード変数を上書きする。)
    '-E 信頼関係接続フラグ
    '-S DB接続先
    '-d データベース名
    '-o 出力ファイル
    '-V 生成するSQL SERVERのバージョン（"2008"など文字列で指定する）
    '-T Select発行テーブル名
    '-a Select発行テーブル別名
    '-p 生成するストアドプロシージャ名
    '-Y ユーザー定義テーブル型名（MERGEにてパラメータ使用の場合）
    '-K ＳＱＬ種類（S:SELECT,SO:SELECT OUTPUT,I:INSERT,U:UPDATE,D:DELETE,M:MERGE）
    '-? 使用法

    Dim blnHelpFlag As Boolean = False

    ' Each blnXxxFlag only records that the option token appeared; the matching strXxx variable
    ' holds the token that followed it.
    Dim blnUserIDFlag As Boolean = False
    Dim blnPassFlag As Boolean = False
    Dim blnCreFlag As Boolean = False
    Dim blnServerFlag As Boolean = False
    Dim blnDatabaseFlag As Boolean = False
    Dim blnOutFileFlag As Boolean = False
    Dim blnVerFlag As Boolean = False
    Dim blnTableFlag As Boolean = False
    Dim blnAliasFlag As Boolean = False
    Dim blnSPFlag As Boolean = False
    Dim blnUdtTableFlag As Boolean = False
    Dim blnSKFlag As Boolean = False

    Dim strUserID As String = ""
    Dim strPass As String = ""
    Dim strServer As String = ""
    Dim strDatabase As String = ""
    Dim strFilename As String = ""
    Dim strVer As String = ""
    Dim strTable As String = ""
    Dim strAlias As String = ""
    Dim strSP As String = ""
    Dim strUdtTable As String = ""
    Dim strSK As String = ""
    Dim strCN As String = ""

    ' In the validation branch exactly one version flag becomes True, because an unrecognised or
    ' omitted -V falls back to 2008.
    Dim bln2008 As Boolean = False
    Dim bln2005 As Boolean = False
    Dim bln2000 As Boolean = False
    ' blnTable only means an alias was given with -a, and blnUdtTable only means a type name was
    ' given with -Y.
    Dim blnTable As Boolean = False
    Dim blnSelect As Boolean = False
    Dim blnSelectO As Boolean = False
    Dim blnInsert As Boolean = False
    Dim blnUpdate As Boolean = False
    Dim blnDelete As Boolean = False
    Dim blnMerge As Boolean = False
    Dim blnUdtTable As Boolean = False

    Dim IntI As Integer

    Console.WriteLine("Stored Procedure Create Command Line Tool")
    Console.WriteLine(String.Format("Version {0}.{1}.{2}.{3}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision))
    Console.WriteLine(My.Application.Info.Copyright)
    Console.WriteLine("")

    ' Arguments are read in pairs: an option token sets its flag, and any other token becomes the
    ' value of the token just before it. For example, -S srv -d db gives strServer = srv and
    ' strDatabase = db. A value that is itself an option name, as in -d -o, is treated as an
    ' option, so strDatabase stays empty.
    For IntI = LBound(CmdArgs) To UBound(CmdArgs)
        Select Case CmdArgs(IntI)
            'パラメータチェック
            Case "-?"
                blnHelpFlag = True
                ' Exit For stops parsing, so anything after -? is ignored, but messages for bad
                ' tokens before it have already been printed and set blnError.
                Exit For
            Case "-U"
                blnUserIDFlag = True
            Case "-P"
                blnPassFlag = True
            ' -E takes no value, so a token placed after it reaches the inner Case Else and is
            ' reported as unknown.
            Case "-E"
                blnCreFlag = True
            Case "-S"
                blnServerFlag = True
            Case "-d"
                blnDatabaseFlag = True
            Case "-o"
                blnOutFileFlag = True
            Case "-V"
                blnVerFlag = True
            Case "-T"
                blnTableFlag = True
            Case "-a"
                blnAliasFlag = True
            Case "-p"
                blnSPFlag = True
            Case "-Y"
                blnUdtTableFlag = True
            Case "-K"
                blnSKFlag = True
            Case Else
                ' A non-option token in first position has no preceding option to belong to, so it
                ' is reported as unknown.
                If IntI <> LBound(CmdArgs) Then

                    Select Case CmdArgs(IntI - 1)
                        Case "-U"
                            strUserID = CmdArgs(IntI)
                        Case "-P"
                            strPass = CmdArgs(IntI)
                        Case "-S"
                            strServer = CmdArgs(IntI)
                        Case "-d"
                            strDatabase = CmdArgs(IntI)
                        Case "-o"
                            strFilename = CmdArgs(IntI)
                        Case "-V"
                            strVer = CmdArgs(IntI)
                        Case "-T"
                            strTable = CmdArgs(IntI)
                        Case "-a"
                            strAlias = CmdArgs(IntI)
                        Case "-p"
                            strSP = CmdArgs(IntI)
                        Case "-Y"
                            strUdtTable = CmdArgs(IntI)
                        Case "-K"
                            strSK = CmdArgs(IntI)
                        Case Else
                            Console.WriteLine("SPCCMD: 引数 " & CmdArgs(IntI) & " はありません。ヘルプを表示するには「-?」と入力してください。")
                            blnError = True
                    End Select
                Else
                    Console.WriteLine("SPCCMD: 引数 " & CmdArgs(IntI) & " はありません。ヘルプを表示するには「-?」と入力してください。")
                    blnError = True
                End If
        End Select
    Next

    'ヘルプ
    If blnHelpFlag Then
        Console.WriteLine("使用法: SPCCMD")
        Console.WriteLine("  [-U ユーザーID]")
        Console.WriteLine("  [-P パスワード]")
        Console.WriteLine("  [-E 信頼関係接続]")
        Console.WriteLine("  [-S サーバー名]")
        Console.WriteLine("  [-d データベース名]")
        Console.WriteLine("  [-o 出力ファイル]")
        Console.WriteLine("  [-V バージョン(2008,2005,2000)]")
        Console.WriteLine("  [-T テーブル名]")
        Console.WriteLine("  [-a テーブル名別名]")
        Console.WriteLine("  [-p ストアドプロシージャ名]")
        Console.WriteLine("  [-Y ユーザー定義テーブル型名]")
        Console.WriteLine("  [-K ＳＱＬ種類(S:SELECT,SO:SELECT OUTPUT,I:INSERT,U:UPDATE,D:DELETE,M:MERGE)]")
        Console.WriteLine("  [-? コマンドラインオプション表示]")
    ElseIf Not (blnError) Then

        'ライセンスチェック
        If Not (IsLicenseKey(My.Settings.LicenseCount, My.Settings.LicenseKey)) Then
            Console.WriteLine("SPCCMD: ライセンスがありません。実行を中止します。")
            blnError = True
        Else

            ' -U with no value is an error, but omitting -U is allowed because the connection then
            ' uses Windows authentication. -P is not checked, so an empty password is accepted.
            If blnUserIDFlag AndAlso strUserID.Length = 0 Then
                Console.WriteLine("SPCCMD: ユーザーIDを指定してください。")
                blnError = True
            End If
            If strServer.Length = 0 Then
                Console.WriteLine("SPCCMD: サーバー名を指定してください。")
                blnError = True
            End If
            If strDatabase.Length = 0 Then
                Console.WriteLine("SPCCMD: データベース名を指定してください。")
                blnError = True
            End If
            If strFilename.Length = 0 Then
                Console.WriteLine("SPCCMD: 出力ファイルを指定してください。")
                blnError = True
            End If
            ' The comparison is exact, so -V 2012 and an omitted -V both select 2008.
            If strVer = "2008" Then
                bln2008 = True
            ElseIf strVer = "2005" Then
                bln2005 = True
            ElseIf strVer = "2000" Then
                bln2000 = True
            Else
                'デフォルトは2008
                bln2008 = True
            End If
            If strAlias.Length = 0 Then
                blnTable = False
            Else
                blnTable = True
            End If
            ' Only the presence of a dot is checked. CodeCreate later splits on dots and uses the
            ' first two parts, so a.b.c is read as schema a and table b.
            If InStr(1, strTable, ".") = 0 Then
                Console.WriteLine("SPCCMD: テーブル名はschema_name.table_nameの形式で指定してください。")
                blnError = True
            End If
            If InStr(1, strSP, ".") = 0 Then
                Console.WriteLine("SPCCMD: ストアドプロシージャ名はschema_name.procedure_nameの形式で指定してください。")
                blnError = True
            End If
            ' Matching is case-sensitive, so -K s is rejected. An omitted -K leaves strSK empty
            ' and also lands in Case Else.
            Select Case strSK
                Case "S"
                    blnSelect = True
                Case "SO"
                    blnSelectO = True
                Case "I"
                    blnInsert = True
                Case "U"
                    blnUpdate = True
                Case "D"
                    blnDelete = True
                Case "M"
                    blnMerge = True
                Case Else
                    Console.WriteLine("SPCCMD: ＳＱＬ種類はS,SO,I,U,D,Mの何れかを指定してください。")
                    blnError = True
            End Select
            If strUdtTable.Length = 0 Then
                blnUdtTable = False
            Else
                blnUdtTable = True
            End If

            ' MERGE and the -Y table type are accepted only when the target version is 2008.
            If Not (bln2008) Then
                If blnMerge Then
                    Console.WriteLine("SPCCMD: バージョンが2008以外の場合にＳＱＬ種類にM:MERGEは使用できません。")
                    blnError = True
                End If
            End If
            If Not (bln2008) Then
                If blnUdtTable Then
                    Console.WriteLine("SPCCMD: バージョンが2008以外の場合に-Y オプションは使用できません。")
                    blnError = True
                End If
            End If

            ' The connection string below is still built when this check fails, but it is not used
            ' because blnError is set.
            If blnCreFlag AndAlso (blnUserIDFlag OrElse blnPassFlag) Then
                Console.WriteLine("SPCCMD: -E オプションと -U/-P オプションを併用することはできません。")
                blnError = True
            End If

            '接続文字列の構築
            If blnCreFlag OrElse Not (blnUserIDFlag) AndAlso Not (blnPassFlag) Then

                'Windows Authentication
                strCN = "Initial Catalog=" & strDatabase & ";Data Source=" & strServer & ";Integrated Security=SSPI;"

            Else

                'SQL Server Authentication
                strCN = "Initial Catalog=" & strDatabase & ";Data Source=" & strServer & ";User ID=" & _
                strUserID & ";password=" & strPass & ";"

            End If

            'パラメータは正しいか？
            If Not (blnError) Then
                'コード生成＆保存処理
                blnError = CodeCreate(strCN, strFilename, _
                bln2008, bln2005, bln2000, strTable, blnTable, _
                strAlias, strSP, blnSelect, blnSelectO, blnInsert, blnUpdate, blnDelete, blnMerge, _
                blnUdtTable, strUdtTable)
            End If

        End If
    End If

    ' Exit code is 0 on success and 1 on any error. Showing help with -? also returns 0, because
    ' it does not set blnError.
    If Not (blnError) Then
        Return 0
    End If
    Return 1

End Function
    ''' <summary>
    ''' Returns True on failure and False on success, the same sense as blnError in Main. The
    ''' connection is opened first, so a bad server, database or credential fails before any query
    ''' is built. Objects created after that point are released in the Finally block, including on
    ''' the early Return in the Catch.
    ''' </summary>
    Private Function CodeCreate(ByVal strCN As String, ByVal strFilename As String, _
    ByVal bln2008 As Boolean, ByVal bln2005 As Boolean, ByVal bln2000 As Boolean, _
    ByVal strTableText As String, ByVal blnTable As Boolean, _
    ByVal strAlias As String, ByVal strSPText As String, _
    ByVal blnSelect As Boolean, ByVal blnSelectO As Boolean, _
    ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, _
    ByVal blnDelete As Boolean, ByVal blnMerge As Boolean, _
    ByVal blnUdtTable As Boolean, ByVal strUdtTable As String) As Boolean
        'コード生成

        Dim blnError As Boolean = False

        'データベースに接続
        Dim SQLcon As New SqlConnection

        Try
            With SQLcon
                .ConnectionString = strCN
                .Open()
            End With
        Catch ex As Exception
            ' The connection is disposed here because this failure happens before the Try whose
            ' Finally would otherwise release it.
            If SQLcon IsNot Nothing Then
                SQLcon.Dispose()
            End If
            Console.WriteLine(ex.Message)
            Return True
        End Try

        Dim cmd As New SqlCommand
        Dim ds As New DataSet
        Dim da As New SqlDataAdapter

        Dim strInNames() As String
        Dim strInput As String

        ' Main has already required a dot, so strInNames has at least two elements; dbo.Orders
        ' gives schema dbo and table Orders.
        strInNames = Split(strTableText, ".")

        Try
            ' The query returns one row per column in ORDINAL_POSITION order, with type, length,
            ' precision, scale, nullability and domain name. It also returns a PRIMARY_KEY tinyint
            ' that is 1 when the column belongs to the primary key constraint, picked by MIN over
            ' the constraint names. Through the LEFT OUTER JOIN, every column of a table without a
            ' primary key gets 0.
            With cmd
                .Connection = SQLcon
                'サーバーインスタンスからカラム情報を取得
                .CommandText = "SELECT col.TABLE_SCHEMA,col.TABLE_NAME,col.COLUMN_NAME,col.IS_NULLABLE,col.DATA_TYPE " & _
                ",col.CHARACTER_MAXIMUM_LENGTH,col.NUMERIC_PRECISION,col.NUMERIC_SCALE " & _
                ",CASE WHEN idx.COLUMN_NAME is NULL THEN cast(0 as tinyint) " & _
                "WHEN idx.COLUMN_NAME is NOT NULL THEN cast(1 as tinyint) END as PRIMARY_KEY " & _
                ",col.DOMAIN_NAME ,col.DATETIME_PRECISION " & _
                "FROM INFORMATION_SCHEMA.COLUMNS as col LEFT OUTER JOIN " & _
                "(SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE WHERE CONSTRAINT_NAME = " & _
                "(SELECT MIN(CONSTRAINT_NAME) FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS " & _
                "WHERE TABLE_SCHEMA = @TableSchema and TABLE_NAME = @TableName and CONSTRAINT_TYPE = 'PRIMARY KEY')) as idx ON col.COLUMN_NAME = idx.COLUMN_NAME " & _
                "WHERE col.TABLE_SCHEMA = @TableSchema and col.TABLE_NAME = @TableName ORDER BY col.ORDINAL_POSITION"
                .Parameters.AddWithValue("@TableSchema", strInNames(0))
                .Parameters.AddWithValue("@TableName", strInNames(1))
                ' The timeout comes from application settings and is in seconds.
                .CommandTimeout = My.Settings.CommandTimeout
                .CommandType = CommandType.Text
            End With

            With da
                .SelectCommand = cmd
                ' Fill puts the rows into the DataSet's first table. A table that does not exist
                ' yields zero rows rather than an exception.
                .Fill(ds)
            End With

            'ストアドプロシージャソース生成
            strInput = GetSPCode(ds, bln2008, bln2005, bln2000, strTableText, blnTable, _
                strAlias, strSPText, My.Settings.IsDropProc, My.Settings.IsAlterProc, My.Settings.IsPrefix, My.Settings.IsType, _
                blnSelect, blnSelectO, blnInsert, blnUpdate, blnDelete, blnMerge, _
                blnUdtTable, strUdtTable)

            'ファイルに書き込む
            blnError = FileSave(strFilename, strInput)

        Catch ex As Exception
            ' Any failure in the query, the generation or the save is printed and reported as
            ' True, and the Finally block still runs.
            Console.WriteLine(ex.Message)
            Return True
        Finally
            'オブジェクトの破棄
            If da IsNot Nothing Then
                da.Dispose()
            End If
            If cmd IsNot Nothing Then
                cmd.Dispose()
            End If
            If SQLcon IsNot Nothing Then
                With SQLcon
                    ' Close is called only on an open connection; Dispose follows in every case.
                    If .State = ConnectionState.Open Then
                        .Close()
                    End If
                    .Dispose()
                End With
            End If
        End Try

        ' At this point blnError holds FileSave's result.
        If blnError Then
            Return True
        Else
            Return False

        End If

    End Function
    ''' <summary>
    ''' Writes the generated text to strFileName in Shift_JIS encoding and replaces any existing
    ''' file, since append is False. Returns False on success and True after printing the exception
    ''' message, matching the error sense used by CodeCreate and Main.
    ''' </summary>
    Private Function FileSave(ByVal strFileName As String, ByVal strSPCode As String) As Boolean
        'ファイル書き込み
        '新規作成（上書き）したいならば、append = False
        Try

            Dim sjisEnc As Encoding = Encoding.GetEncoding("Shift_JIS")
            ' Using closes the writer even when Write throws, so the file handle is released
            ' before the Catch prints the message.
            Using sw As New System.IO.StreamWriter(strFileName, False, sjisEnc)
                sw.Write(strSPCode)
            End Using
            Console.WriteLine("SPCCMD: ファイル出力が完了しました。")
            Return False
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return True
        End Try

    End Function

End Module

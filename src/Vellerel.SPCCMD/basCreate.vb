Option Strict On

Imports System.Text

''' <summary>
''' GetSPCode builds one stored procedure's text from a column table and a template held in
''' My.Settings, calling GetPrefix for each column's parameter prefix; IsLicenseKey shares no state
''' with either and only checks a key string against a count.
''' </summary>
Module basCreate

    ''' <summary>
    ''' ストアド作成
    ''' </summary>
    ''' <param name="ds">データセット</param>
    ''' <param name="bln2008">SQLServr 2008以降</param>
    ''' <param name="bln2005">SQLServr 2005以降</param>
    ''' <param name="bln2000">SQLServr 2000以降</param>
    ''' <param name="strTableText">テーブル名</param>
    ''' <param name="blnTable">テーブル指定</param>
    ''' <param name="strAlias">エイリアス</param>
    ''' <param name="strSPText">ストアド名</param>
    ''' <param name="blnDrop">DROP文</param>
    ''' <param name="blnAlter">ALTER文</param>
    ''' <param name="blnPrifix">変数プレフィックス</param>
    ''' <param name="blnType">型の付与</param>
    ''' <param name="blnSelect">SELECT</param>
    ''' <param name="blnSelectO">SELECT + OUTPUT</param>
    ''' <param name="blnInsert">INSERT</param>
    ''' <param name="blnUpdate">UPDATE</param>
    ''' <param name="blnDelete">DELETE</param>
    ''' <param name="blnMerge">MERGE</param>
    ''' <param name="blnUdtTable">ユーザー定義データ型</param>
    ''' <param name="strUdtTable">ユーザー定義データ型名</param>
    ''' <returns>ストアドテキスト</returns>
    Public Function GetSPCode(ByVal ds As DataSet, _
                              ByVal bln2008 As Boolean, _
                              ByVal bln2005 As Boolean, _
                              ByVal bln2000 As Boolean, _
                              ByVal strTableText As String, _
                              ByVal blnTable As Boolean, _
                              ByVal strAlias As String, _
                              ByVal strSPText As String, _
                              ByVal blnDrop As Boolean, _
                              ByVal blnAlter As Boolean, _
                              ByVal blnPrifix As Boolean, _
                              ByVal blnType As Boolean, _
                              ByVal blnSelect As Boolean, _
                              ByVal blnSelectO As Boolean, _
                              ByVal blnInsert As Boolean, _
                              ByVal blnUpdate As Boolean, _
                              ByVal blnDelete As Boolean, _
                              ByVal blnMerge As Boolean, _
                              ByVal blnUdtTable As Boolean, _
                              ByVal strUdtTable As String) As String

        ' Column names are measured in Shift_JIS bytes rather than characters, so a full-width
        ' name counts two per character; every padding below subtracts these byte counts, which
        ' keeps the generated columns aligned in a fixed-width font where such characters take two
        ' cells.
        Dim enc As Encoding = Encoding.GetEncoding("Shift_JIS")

        Dim strSPCode As String = ""        'テンプレートファイル(select.sql, insert.sql, update.sql, delete.sql)のコード
        Dim strWkLine As String = ""        '一時使用用
        Dim strColumnText As String = ""    'カラム名
        Dim strTypeText As String = ""      '型
        Dim strPrefix As String = ""        'プレフィックス
        Dim strParam As String = ""         'プレフィックス付カラム名
        Dim strDeliveryText As String = ""  '引数定義
        Dim strValues As String = ""        'INSERT VALUES文カラム定義
        Dim WkDatetimePrecisionText As String = ""
        Dim strSelect As String = ""          'SELECT文
        Dim strOutputValues As String = ""          'OutPut文 VALUES
        Dim strOutputValues2 As String = ""          'OutPut文 VALUES
        Dim strUdtValues As String = ""          'ユーザー定義型 VALUES文
        Dim strUdtMerge As String = ""          'MERGE VALUES
        Dim strWhere As String = ""           'WHERE句
        Dim strOn As String = ""              'ON句
        Dim strUpdate As String = ""          'UPDATE句
        Dim lngByteDG As Long = 0           '最左端寄せ用(データグリッド上)
        Dim lngByteCd As Long = 0           '最左端寄せ用(カラムコード上)
        Dim intWkPrimaryKey As Int16      '一時使用用
        Dim strWkParamDefinition As String = "" '一時使用用
        Dim i As Integer                    'カウンタ
        Dim WkColumnName As String = ""
        Dim WkDataType As String
        Dim strIndent As String = ""
        Dim strUpdateTableText As String = ""
        Dim WkMaxLengthText As String
        Dim WkPrecisionText As String = ""
        Dim WkScaleText As String
        Dim WkTableText() As String
        Dim strAliasColumnText As String = ""
        Dim strSet As String = ""
        ' strTableText is expected as schema.table: index 1 is read whenever blnTable, blnUdtTable
        ' or blnMerge is set, so a name without a dot throws IndexOutOfRangeException there, and
        ' for a three-part name index 1 is the middle part.
        WkTableText = Split(strTableText, ".")

        ' Example: for dbo.Orders, the alias Orders gives strUpdateTableText dbo.Orders, while the
        ' alias o gives dbo.Orders AS o; in both cases column references are qualified with the
        ' alias and a dot.
        If blnTable Then

            If WkTableText(1) = strAlias Then
                strUpdateTableText = strTableText
            Else
                strUpdateTableText = strTableText & " AS " & strAlias
            End If
            strAliasColumnText = strAlias & "."
        Else

            ' Without an alias, table-type and MERGE statements qualify columns with the bare
            ' table name, because they also read a source aliased var whose columns have the same
            ' names; SELECT with OUTPUT against a table type, and every other statement, leave
            ' columns unqualified.
            If blnUdtTable Then
                If blnSelectO Then
                    strAliasColumnText = ""
                Else
                    strAliasColumnText = WkTableText(1) & "."
                End If
            ElseIf blnMerge Then
                strAliasColumnText = WkTableText(1) & "."
            Else
                strAliasColumnText = ""

            End If
            strUpdateTableText = strTableText

        End If

        '最左端寄せ用(データグリッド上)
        For i = 0 To ds.Tables(0).Rows.Count - 1
            With ds.Tables(0).Rows(i)
                lngByteDG = enc.GetByteCount(CStr(.Item("COLUMN_NAME")))
                ' lngByteCd ends as the largest byte length of any column name, the width later
                ' padding aims at; for names ID and CustomerName it is 12, so ID is followed by 10
                ' spaces wherever Space(lngByteCd - lngByteDG) is used.
                If lngByteCd < lngByteDG Then lngByteCd = lngByteDG
            End With
        Next i


        ' The first set flag in the order SELECT, SELECT with OUTPUT, INSERT, UPDATE, DELETE,
        ' MERGE names the statement; every later If chain tests the flags in this same order, so
        ' the earliest set flag wins, and with none set strSet stays empty. strSet is only used in
        ' the header comment text and is reused as a value inside the UPDATE branch of the loop.
        If blnSelect Then
            strSet = "SELECT"
        ElseIf blnSelectO Then
            strSet = "SELECT"
        ElseIf blnInsert Then
            strSet = "INSERT"
        ElseIf blnUpdate Then
            strSet = "UPDATE"
        ElseIf blnDelete Then
            strSet = "DELETE"
        ElseIf blnMerge Then
            strSet = "MERGE"
        End If

        ' Templates are picked by version: 2008 is tested before 2005, so both flags set means
        ' 2008, and neither means the 2000 templates. Only the 2008 chain has a MERGE template, so
        ' MERGE with an older version loads no template and strSPCode stays empty.
        If bln2008 Then
            If blnSelect Then
                strSPCode = My.Settings.TemplateSelect2008
            ElseIf blnSelectO Then
                strSPCode = My.Settings.TemplateSelectOutput2008
            ElseIf blnInsert Then
                strSPCode = My.Settings.TemplateInsert2008
            ElseIf blnUpdate Then
                strSPCode = My.Settings.TemplateUpdate2008
            ElseIf blnDelete Then
                strSPCode = My.Settings.TemplateDelete2008
            ElseIf blnMerge Then
                strSPCode = My.Settings.TemplateMerge2008
            End If
            ' strIndent prefixes the first line of the generated statement; it is a tab for 2005
            ' and 2008 templates and empty for 2000 ones.
            strIndent = vbTab
        ElseIf bln2005 Then
            If blnSelect Then
                strSPCode = My.Settings.TemplateSelect2005
            ElseIf blnSelectO Then
                strSPCode = My.Settings.TemplateSelectOutput2005
            ElseIf blnInsert Then
                strSPCode = My.Settings.TemplateInsert2005
            ElseIf blnUpdate Then
                strSPCode = My.Settings.TemplateUpdate2005
            ElseIf blnDelete Then
                strSPCode = My.Settings.TemplateDelete2005
            End If
            strIndent = vbTab
        Else
            If blnSelect Then
                strSPCode = My.Settings.TemplateSelect2000
            ElseIf blnSelectO Then
                strSPCode = My.Settings.TemplateSelectOutput2000
            ElseIf blnInsert Then
                strSPCode = My.Settings.TemplateInsert2000
            ElseIf blnUpdate Then
                strSPCode = My.Settings.TemplateUpdate2000
            ElseIf blnDelete Then
                strSPCode = My.Settings.TemplateDelete2000
            End If
        End If

        strSPCode = Replace(strSPCode, "{REPLACE_StoredProcedureName}", strSPText)
        strSPCode = Replace(strSPCode, "{REPLACE_Comment}", strTableText & "テーブル" & "(" & strSet & "用)")
        ' The creation date comes from the local clock at the time of the call and is written with
        ' Japanese year, month and day unit characters after each number.
        strSPCode = Replace(strSPCode, "{REPLACE_SystemDate}", Format(System.DateTime.Now, "yyyy年MM月dd日"))

        ' strWkLine is still empty here unless a DROP template is chosen, so without blnDrop the
        ' {REPLACE_DropProc} placeholder is simply removed; that replacement has to happen before
        ' the loop, which reuses strWkLine for the domain name.
        If blnDrop Then
            If bln2008 Then
                strWkLine = Replace(My.Settings.DropProc2008, "{REPLACE_StoredProcedureName}", strSPText)
            ElseIf bln2005 Then
                strWkLine = Replace(My.Settings.DropProc2005, "{REPLACE_StoredProcedureName}", strSPText)
            Else
                strWkLine = Replace(My.Settings.DropProc2000, "{REPLACE_StoredProcedureName}", strSPText)
            End If
        End If

        strSPCode = Replace(strSPCode, "{REPLACE_DropProc}", strWkLine)

        If blnAlter Then
            strSPCode = Replace(strSPCode, "{REPLACE_Create}", "ALTER")
        Else
            strSPCode = Replace(strSPCode, "{REPLACE_Create}", "CREATE")
        End If
        ' Second pass, one row per column in row order: each row needs non-null COLUMN_NAME,
        ' DATA_TYPE and PRIMARY_KEY, because CStr and CShort of DBNull throw, while the size
        ' columns may be DBNull and then give empty text. Each column is appended to the lists the
        ' chosen statement needs, and the statement itself is assembled after the loop.
        For i = 0 To ds.Tables(0).Rows.Count - 1
            With ds.Tables(0).Rows(i)
                WkColumnName = CStr(.Item("COLUMN_NAME"))
                lngByteDG = enc.GetByteCount(WkColumnName)
                WkDataType = CStr(.Item("DATA_TYPE"))
                If IsDBNull(.Item("CHARACTER_MAXIMUM_LENGTH")) Then
                    WkMaxLengthText = ""
                Else
                    WkMaxLengthText = CInt(.Item("CHARACTER_MAXIMUM_LENGTH")).ToString
                End If
                If IsDBNull(.Item("NUMERIC_PRECISION")) Then
                    WkPrecisionText = ""
                Else
                    WkPrecisionText = CShort(.Item("NUMERIC_PRECISION")).ToString
                End If
                If IsDBNull(.Item("NUMERIC_SCALE")) Then
                    WkScaleText = ""
                Else
                    WkScaleText = CShort(.Item("NUMERIC_SCALE")).ToString
                End If
                ' Only a PRIMARY_KEY value of 1 marks a key column; key columns become parameters
                ' and WHERE, ON or join conditions, while the others go to the action-specific
                ' branch further down.
                intWkPrimaryKey = CShort(.Item("PRIMARY_KEY"))
                If IsDBNull(.Item("DOMAIN_NAME")) Then
                    strWkLine = ""
                Else
                    strWkLine = CStr(.Item("DOMAIN_NAME"))
                End If

                If IsDBNull(.Item("DATETIME_PRECISION")) Then
                    WkDatetimePrecisionText = ""
                Else
                    WkDatetimePrecisionText = CShort(.Item("DATETIME_PRECISION")).ToString
                End If

                ' With blnType, a column declared with an alias type is written with the alias
                ' name alone; clearing the size texts keeps the Select Case below from adding a
                ' length, unless the alias is named like one of the listed types.
                If blnType AndAlso strWkLine.Length <> 0 Then
                    WkDataType = strWkLine
                    WkMaxLengthText = ""
                    WkPrecisionText = ""
                    WkDatetimePrecisionText = ""
                    WkScaleText = ""
                End If
                If blnPrifix Then
                    strPrefix = GetPrefix(WkDataType)
                Else
                    strPrefix = ""
                End If
                ' Examples: varchar with length 50 gives varchar(50), and length -1 gives
                ' varchar(MAX); decimal with precision 10 and scale 2 gives decimal(10,2);
                ' datetime2 with precision 7 gives datetime2(7). Only varchar, nvarchar and
                ' varbinary turn -1 into MAX. Types not listed, such as int, keep their bare name.
                Select Case WkDataType
                    Case "char"
                        strTypeText = WkDataType & "(" & WkMaxLengthText & ")"
                    Case "varchar"
                        If WkMaxLengthText = "-1" Then
                            strTypeText = WkDataType & "(MAX)"
                        Else
                            strTypeText = WkDataType & "(" & WkMaxLengthText & ")"
                        End If
                    Case "nchar"
                        strTypeText = WkDataType & "(" & WkMaxLengthText & ")"
                    Case "nvarchar"
                        If WkMaxLengthText = "-1" Then
                            strTypeText = WkDataType & "(MAX)"
                        Else
                            strTypeText = WkDataType & "(" & WkMaxLengthText & ")"
                        End If
                    Case "numeric"
                        strTypeText = WkDataType & "(" & WkPrecisionText & "," & WkScaleText & ")"
                    Case "decimal"
                        strTypeText = WkDataType & "(" & WkPrecisionText & "," & WkScaleText & ")"
                    Case "binary"
                        strTypeText = WkDataType & "(" & WkMaxLengthText & ")"
                    Case "varbinary"
                        If WkMaxLengthText = "-1" Then
                            strTypeText = WkDataType & "(MAX)"
                        Else
                            strTypeText = WkDataType & "(" & WkMaxLengthText & ")"
                        End If
                    Case "time"
                        strTypeText = WkDataType & "(" & WkDatetimePrecisionText & ")"
                    Case "datetime2"
                        strTypeText = WkDataType & "(" & WkDatetimePrecisionText & ")"
                    Case "datetimeoffset"
                        strTypeText = WkDataType & "(" & WkDatetimePrecisionText & ")"
                    Case Else
                        strTypeText = WkDataType
                End Select

                strParam = "@" & strPrefix & WkColumnName
                ' The padding puts the type at the same position on every line: with lngByteCd 12,
                ' @intID (prefix int, name ID of 2 bytes) gets 12 + 5 - 2 - 3 = 12 spaces and
                ' @strCustomerName gets 12 + 5 - 12 - 3 = 2, both reaching 18 characters. If a
                ' prefix is longer than 5 plus the name's shortfall from lngByteCd, the count is
                ' negative and Space throws ArgumentException.
                strWkParamDefinition = strParam & Space(CInt(lngByteCd + 5L - lngByteDG - strPrefix.Length)) & vbTab & strTypeText

                ' The column list for INSERT and MERGE uses leading commas: the first column opens
                ' the parenthesis and every later one starts a new line with a comma; the closing
                ' parenthesis is added when the statement is assembled after the loop.
                If strColumnText.Length = 0 Then
                    strColumnText = vbTab & vbTab & vbTab & "(" & vbCrLf & vbTab & vbTab & vbTab & " " & WkColumnName
                Else
                    strColumnText = strColumnText & vbCrLf & vbTab & vbTab & vbTab & "," & WkColumnName
                End If

                If strValues.Length = 0 Then
                    strValues = vbTab & vbTab & "VALUES" & vbCrLf & vbTab & vbTab & vbTab & "(" & vbCrLf & vbTab & vbTab & vbTab & " " & strParam
                Else
                    strValues = strValues & vbCrLf & vbTab & vbTab & vbTab & "," & strParam
                End If

                ' strOutputValues reads every column from the source aliased var and feeds the
                ' WHEN NOT MATCHED INSERT of MERGE.
                If strOutputValues.Length = 0 Then
                    strOutputValues = vbTab & vbTab & vbTab & "VALUES" & vbCrLf & vbTab & vbTab & vbTab & "(" & vbCrLf & vbTab & vbTab & vbTab & " " & "var." & WkColumnName
                Else
                    strOutputValues = strOutputValues & vbCrLf & vbTab & vbTab & vbTab & "," & "var." & WkColumnName
                End If

                ' strOutputValues2 is the row source: with a table type it selects the bare
                ' columns, and FROM @type is appended after the loop; without one it selects each
                ' parameter AS its column, padded like the parameter definitions. INSERT from a
                ' table type and the USING part of MERGE read it.
                If blnUdtTable Then
                    If strOutputValues2.Length = 0 Then
                        strOutputValues2 = vbTab & vbTab & "SELECT" & vbCrLf & vbTab & vbTab & vbTab & " " & WkColumnName
                    Else
                        strOutputValues2 = strOutputValues2 & vbCrLf & vbTab & vbTab & vbTab & "," & WkColumnName
                    End If
                Else
                    If strOutputValues2.Length = 0 Then
                        strOutputValues2 = vbTab & vbTab & "SELECT" & vbCrLf & vbTab & vbTab & vbTab & " " & strParam & Space(CInt(lngByteCd + 5L - lngByteDG - strPrefix.Length)) & vbTab & "AS " & WkColumnName
                    Else
                        strOutputValues2 = strOutputValues2 & vbCrLf & vbTab & vbTab & vbTab & "," & strParam & Space(CInt(lngByteCd + 5L - lngByteDG - strPrefix.Length)) & vbTab & "AS " & WkColumnName
                    End If
                End If

                ' The table type's column list takes every column, or only key columns for DELETE,
                ' and nothing for SELECT with OUTPUT; names are padded to lngByteCd so the types
                ' line up.
                If Not blnSelectO Then
                    If blnUdtTable Then
                        If Not blnDelete OrElse (blnDelete AndAlso intWkPrimaryKey = 1) Then
                            If strUdtValues.Length = 0 Then
                                strUdtValues = "	 " & WkColumnName & Space(CInt(lngByteCd - lngByteDG)) & vbTab & strTypeText
                            Else
                                strUdtValues = strUdtValues & vbCrLf & vbTab & "," & WkColumnName & Space(CInt(lngByteCd - lngByteDG)) & vbTab & strTypeText
                            End If

                        End If
                    End If
                End If


                ' For SELECT, every column, key or not, is selected with strAliasColumnText in
                ' front, and through the key branch or the blnSelect branch below it also becomes
                ' a parameter and a WHERE condition.
                If blnSelect Then
                    If strSelect.Length = 0 Then
                        strSelect = strIndent & vbTab & "SELECT" & vbCrLf & vbTab & vbTab & vbTab & " " & strAliasColumnText & WkColumnName
                    Else
                        strSelect = strSelect & vbCrLf & vbTab & vbTab & vbTab & "," & strAliasColumnText & WkColumnName
                    End If
                End If

                ' Key columns are treated the same for every action: a parameter, a WHERE
                ' condition against it, an ON condition against var for MERGE and a join condition
                ' against the table type; which of these lists is used is decided after the loop.
                If intWkPrimaryKey = 1 Then
                    If strDeliveryText.Length = 0 Then
                        strDeliveryText = vbTab & " " & strWkParamDefinition
                    Else
                        strDeliveryText = strDeliveryText & vbCrLf & vbTab & "," & strWkParamDefinition
                    End If

                    If strWhere.Length = 0 Then
                        strWhere = vbTab & vbTab & "WHERE" & vbCrLf & vbTab & vbTab & "    " & strAliasColumnText & WkColumnName & Space(CInt(lngByteCd - lngByteDG)) & vbTab & "= " & strParam
                    Else
                        strWhere = strWhere & vbCrLf & vbTab & vbTab & "AND " & strAliasColumnText & WkColumnName & Space(CInt(lngByteCd - lngByteDG)) & vbTab & "= " & strParam
                    End If

                    If strOn.Length = 0 Then
                        strOn = vbTab & vbTab & "ON  " & strAliasColumnText & WkColumnName & Space(CInt(lngByteCd - lngByteDG)) & vbTab & "= var." & WkColumnName
                    Else
                        strOn = strOn & vbCrLf & vbTab & vbTab & "AND " & strAliasColumnText & WkColumnName & Space(CInt(lngByteCd - lngByteDG)) & vbTab & "= var." & WkColumnName
                    End If


                    If strUdtMerge.Length = 0 Then
                        ' The first key column also writes the FROM with the INNER JOIN to the
                        ' table variable @strUdtTable aliased var; later columns add AND
                        ' conditions to that join.
                        strUdtMerge = vbTab & vbTab & "FROM " & strUpdateTableText & " INNER JOIN @" & strUdtTable & " AS var" & vbCrLf & vbTab & vbTab & "ON  " & strAliasColumnText & WkColumnName & Space(CInt(lngByteCd - lngByteDG)) & vbTab & "= var." & WkColumnName
                    Else
                        strUdtMerge = strUdtMerge & vbCrLf & vbTab & vbTab & "AND " & strAliasColumnText & WkColumnName & Space(CInt(lngByteCd - lngByteDG)) & vbTab & "= var." & WkColumnName
                    End If

                ElseIf blnSelect Then
                    If strDeliveryText.Length = 0 Then
                        strDeliveryText = vbTab & " " & strWkParamDefinition
                    Else
                        strDeliveryText = strDeliveryText & vbCrLf & vbTab & "," & strWkParamDefinition
                    End If

                    If strWhere.Length = 0 Then
                        strWhere = vbTab & vbTab & "WHERE" & vbCrLf & vbTab & vbTab & "    " & strAliasColumnText & WkColumnName & Space(CInt(lngByteCd - lngByteDG)) & vbTab & "= " & strParam
                    Else
                        strWhere = strWhere & vbCrLf & vbTab & vbTab & "AND " & strAliasColumnText & WkColumnName & Space(CInt(lngByteCd - lngByteDG)) & vbTab & "= " & strParam
                    End If

                    If strUdtMerge.Length = 0 Then
                        strUdtMerge = vbTab & vbTab & "FROM " & strUpdateTableText & " INNER JOIN @" & strUdtTable & " AS var" & vbCrLf & vbTab & vbTab & "ON  " & strAliasColumnText & WkColumnName & Space(CInt(lngByteCd - lngByteDG)) & vbTab & "= var." & WkColumnName
                    Else
                        strUdtMerge = strUdtMerge & vbCrLf & vbTab & vbTab & "AND " & strAliasColumnText & WkColumnName & Space(CInt(lngByteCd - lngByteDG)) & vbTab & "= var." & WkColumnName
                    End If

                ElseIf blnSelectO Then
                    If strDeliveryText.Length = 0 Then
                        ' For SELECT with OUTPUT, non-key columns become OUTPUT parameters filled
                        ' by the SELECT assignment, while key columns stay input parameters used
                        ' in WHERE. OUTPUT is padded by 20 minus the type's length, so int gets 17
                        ' spaces and nvarchar(100) gets 7; types of 20 characters or more get
                        ' none.
                        strDeliveryText = vbTab & " " & strWkParamDefinition & Space(Math.Max(0, 20 - strTypeText.Length)) & vbTab & "OUTPUT"
                    Else
                        strDeliveryText = strDeliveryText & vbCrLf & vbTab & "," & strWkParamDefinition & Space(Math.Max(0, 20 - strTypeText.Length)) & vbTab & "OUTPUT"
                    End If

                    If strSelect.Length = 0 Then
                        strSelect = strIndent & vbTab & "SELECT" & vbCrLf & vbTab & vbTab & vbTab & " " & strParam & Space(CInt(lngByteCd + 5L - lngByteDG - strPrefix.Length)) & vbTab & " = " & strAliasColumnText & WkColumnName

                    Else
                        strSelect = strSelect & vbCrLf & vbTab & vbTab & vbTab & "," & strParam & Space(CInt(lngByteCd + 5L - lngByteDG - strPrefix.Length)) & vbTab & " = " & strAliasColumnText & WkColumnName
                    End If

                ElseIf blnInsert Then
                    ' For INSERT the non-key columns are added as parameters too, so every column
                    ' is a parameter; the WHERE built from the keys is not used.
                    If strDeliveryText.Length = 0 Then
                        strDeliveryText = vbTab & " " & strWkParamDefinition
                    Else
                        strDeliveryText = strDeliveryText & vbCrLf & vbTab & "," & strWkParamDefinition
                    End If
                ElseIf blnUpdate Then
                    If strDeliveryText.Length = 0 Then
                        strDeliveryText = vbTab & " " & strWkParamDefinition
                    Else
                        strDeliveryText = strDeliveryText & vbCrLf & vbTab & "," & strWkParamDefinition
                    End If
                    ' strSet now holds the value assigned to the column: the column of var with a
                    ' table type, otherwise the parameter. The SET list covers only non-key
                    ' columns, since key columns went to the key branch and appear only in the
                    ' WHERE or the join.
                    If blnUdtTable Then
                        strSet = "var." & WkColumnName
                    Else
                        strSet = strParam
                    End If

                    If strSelect.Length = 0 Then
                        ' UPDATE names the table itself, not the alias; the FROM with the alias is
                        ' added after the loop when the alias differs from the table part.
                        strSelect = strIndent & vbTab & "UPDATE " & strTableText & vbCrLf & _
                                    vbTab & vbTab & "SET" & vbCrLf & _
                                    vbTab & vbTab & vbTab & " " & _
                                    WkColumnName & _
                                    Space(CInt(lngByteCd - lngByteDG)) & vbTab & " = " & strSet
                    Else
                        strSelect = strSelect & vbCrLf & vbTab & vbTab & vbTab & "," & _
                        WkColumnName & _
                        Space(CInt(lngByteCd - lngByteDG)) & vbTab & " = " & strSet
                    End If
                ElseIf blnDelete Then
                ElseIf blnMerge Then

                    ' DELETE takes nothing from non-key columns, so its parameters and WHERE come
                    ' only from key columns. For MERGE, non-key columns become parameters and the
                    ' WHEN MATCHED UPDATE SET list, each value read from var.
                    If strDeliveryText.Length = 0 Then
                        strDeliveryText = vbTab & " " & strWkParamDefinition
                    Else
                        strDeliveryText = strDeliveryText & vbCrLf & vbTab & "," & strWkParamDefinition
                    End If

                    If strUpdate.Length = 0 Then
                        strUpdate = vbTab & vbTab & vbTab & "UPDATE SET " & vbCrLf & _
                                    vbTab & vbTab & vbTab & " " & strAliasColumnText & WkColumnName & Space(CInt(lngByteCd - lngByteDG)) & vbTab & " = var." & WkColumnName
                    Else
                        strUpdate = strUpdate & vbCrLf & _
                                    vbTab & vbTab & vbTab & "," & strAliasColumnText & WkColumnName & Space(CInt(lngByteCd - lngByteDG)) & vbTab & " = var." & WkColumnName
                    End If

                End If
            End With
        Next i


        If blnUdtTable Then
            ' Completes the table-type SELECT list begun in the loop, so INSERT and MERGE read
            ' their rows from the table variable.
            strOutputValues2 = strOutputValues2 & vbCrLf & vbTab & vbTab & "FROM @" & strUdtTable
        End If

        ' Each action combines the lists built in the loop. SELECT against a table type joins it
        ' on every column; otherwise it reads the table filtered by WHERE.
        If blnSelect Then
            If blnUdtTable Then
                strSelect = strSelect & vbCrLf & strUdtMerge
            Else

                strSelect = strSelect & vbCrLf & vbTab & vbTab & "FROM " & strUpdateTableText & vbCrLf & strWhere
            End If

        ElseIf blnSelectO Then
            strSelect = strSelect & vbCrLf & vbTab & vbTab & "FROM " & strUpdateTableText & vbCrLf & strWhere
        ElseIf blnInsert Then
            If blnUdtTable Then
                strSelect = strIndent & vbTab & "INSERT INTO " & strTableText & vbCrLf & _
                strColumnText & ")" & vbCrLf & _
                strOutputValues2
            Else
                strSelect = strIndent & vbTab & "INSERT INTO " & strTableText & vbCrLf & _
                                     strColumnText & ")" & vbCrLf & _
                                     strValues & ")"
            End If
        ElseIf blnUpdate Then
            If blnUdtTable Then
                strSelect = strSelect & vbCrLf & strUdtMerge
            Else
                ' When the alias equals the table part, strUpdateTableText has no AS clause and
                ' the UPDATE needs no FROM; a different alias adds FROM table AS alias so the
                ' WHERE can refer to the alias.
                If blnTable Then
                    If WkTableText(1) = strAlias Then
                        strSelect = strSelect & vbCrLf & strWhere
                    Else
                        strSelect = strSelect & vbCrLf & vbTab & vbTab & "FROM " & strUpdateTableText & vbCrLf & strWhere
                    End If
                Else
                    strSelect = strSelect & vbCrLf & strWhere
                End If
            End If
        ElseIf blnDelete Then
            If blnUdtTable Then
                strSelect = strIndent & vbTab & "DELETE " & strTableText & vbCrLf & _
                            strUdtMerge
            Else
                If blnTable Then

                    ' Same alias rule as UPDATE: DELETE FROM table when no alias is needed,
                    ' otherwise DELETE table FROM table AS alias so the WHERE can use the alias.
                    If WkTableText(1) = strAlias Then
                        strSelect = strIndent & vbTab & "DELETE FROM " & strTableText & vbCrLf & _
                        strWhere
                    Else
                        strSelect = strIndent & vbTab & "DELETE " & strTableText & vbCrLf & _
                        vbTab & vbTab & "FROM " & strUpdateTableText & vbCrLf & _
                        strWhere
                    End If
                Else
                        strSelect = strIndent & vbTab & "DELETE FROM " & strUpdateTableText & vbCrLf & _
                                    strWhere
                End If
            End If
        Else
            If blnMerge Then
                ' MERGE gets no strIndent: the USING source is strOutputValues2 aliased var,
                ' matched on the key columns in strOn; matches get the UPDATE SET list, other rows
                ' an INSERT of all columns from var, and the statement ends with the semicolon
                ' that SQL Server requires after MERGE.
                strSelect = "		MERGE INTO " & strUpdateTableText & vbCrLf & _
                            "		USING" & vbCrLf & _
                            "		(" & vbCrLf & _
                            strOutputValues2 & vbCrLf & _
                            "		) AS var" & vbCrLf & _
                            strOn & vbCrLf & _
                            "		WHEN MATCHED THEN" & vbCrLf & _
                            strUpdate & vbCrLf & _
                            "		WHEN NOT MATCHED THEN" & vbCrLf & _
                            "			INSERT " & vbCrLf & _
                            strColumnText & ")" & vbCrLf & _
                            strOutputValues & _
                            ")" & _
                            ";"
            End If
        End If


        ' With a table type, the per-column parameters built in the loop are replaced by the
        ' single table-valued parameter, which SQL Server requires to be READONLY; SELECT with
        ' OUTPUT keeps its own parameters.
        If Not blnSelectO Then
            If blnUdtTable Then
                strDeliveryText = vbTab & "@" & strUdtTable & vbTab & strUdtTable & vbTab & "READONLY"
            End If
        End If

        ' The parameter list and the statement appear only where the template has the
        ' {REPLACE_Delivery} and {REPLACE_SQL} placeholders; a placeholder the template lacks
        ' leaves that part out.
        strWkLine = Replace(strSPCode, "{REPLACE_Delivery}", strDeliveryText)
        strWkLine = Replace(strWkLine, "{REPLACE_SQL}", strSelect)

        ' The CREATE TYPE script ends with GO, the batch separator that client tools such as
        ' sqlcmd use, so the type is created in a batch of its own; without a table type
        ' strUdtValues is still empty and the placeholder is removed.
        If blnUdtTable Then
            strUdtValues = "CREATE TYPE " & strUdtTable & vbCrLf & _
                            "AS TABLE" & vbCrLf & _
                            "(" & vbCrLf & _
                            strUdtValues & vbCrLf & _
                            ")" & vbCrLf & _
                            "GO"

        End If

        strWkLine = Replace(strWkLine, "{REPLACE_CreateType}", strUdtValues)

        Return strWkLine

    End Function

    ''' <summary>
    ''' プレフィックスの取得
    ''' </summary>
    ''' <param name="strType">データ型</param>
    ''' <returns>プレフィックス</returns>
    Private Function GetPrefix( _
                        ByVal strType As String) As String

        Dim WkPrefix() As String
        Dim WkTypeArray() As String
        Dim strWk As String = ""

        ' My.Settings.Prefix holds one type=prefix pair per CRLF-separated line; for example a
        ' line varchar=str makes GetPrefix("varchar") return str. The type is compared
        ' case-sensitively, the first line whose type matches ends the search, text after a second
        ' = is ignored, and a matching line without = gives an empty prefix, as does a type no
        ' line names.
        WkPrefix = Split(My.Settings.Prefix, vbCrLf)
        If UBound(WkPrefix) = -1 Then Return strWk

        For i As Integer = LBound(WkPrefix) To UBound(WkPrefix)
            WkTypeArray = Split(WkPrefix(i), "=")
            If UBound(WkTypeArray) < 0 Then Continue For
            If strType = WkTypeArray(0) Then
                If UBound(WkTypeArray) < 1 Then
                    Exit For
                Else
                    strWk = WkTypeArray(1)
                    Exit For
                End If
            End If
        Next

        Return strWk

    End Function
    Public Function IsLicenseKey(intCount As Integer, strKey As String) As Boolean

        Dim intLen As Integer
        Dim lngTotal As Long = 0
        Dim lngInt As Long
        Dim strRtn As String = ""
        Dim strKeyParam As String = ""
        Dim strSysPram As String = ""
        Dim strChar As String
        Dim i As Integer 'カウンタ

        strSysPram = CStr(intCount)

        ' A key must be longer than 32 characters: the first 32 are checked by the sum of their
        ' character codes, which has to equal a fixed total, and the rest must equal the suffix
        ' built below; 32 characters or fewer always fails.
        intLen = strKey.Length
        If intLen > 32 Then
            strKeyParam = Mid(strKey, 33) 'ライセンスキー文字数
            intLen = 32
        Else
            Return False
        End If

        For i = 1 To intLen
            lngTotal = lngTotal + Asc(Mid(strKey, i, 1))
        Next

        ' The expected suffix is the character codes of intCount's decimal digits written one
        ' after another: intCount 12 gives 49 and 50, so the text 4950.
        For i = 1 To strSysPram.Length
            strRtn = strRtn & CStr(Asc(Mid(strSysPram, i, 1)))
        Next

        If lngTotal = 1859 AndAlso strKeyParam = strRtn Then
            Return True
        Else
            Return False
        End If

    End Function

End Module

' Wraps Oracle access through System.Data.OracleClient, building one connection string at
' construction from either a "uid/pwd@dbn" string or three separate parts. Reads go through
' gfnc_getDataTable, which opens a fresh connection per call, and the table-name, column-name and
' connection-check helpers all route their SQL through it. Writes either run one statement in its
' own transaction (gfnc_blnTransaction) or span calls: gfnc_blnBeginTransaction must run first to
' fill the shared connection, transaction and command fields, then gfnc_blnExecute any number of
' times, then gfnc_blnEndTransaction to commit or roll back and close. Most failures are caught
' and passed to msub_ShowMessage, so callers learn of them only as Nothing or False.
Imports System.Data.OracleClient

Public Class conOracle

    '   エラーメッセージモジュール定数化
    Private Const mcst_strMessageTitle As String = "Oracle System Error Message"

    '   メンバー変数定義
    Private m_strConnectString As String = "Data Source=[DBN]; User ID=[UID]; Password=[PWD]; Pooling=False;"    '   接続文字列
    ''' <summary>
    ''' Read only by msub_ShowMessage; when False, caught errors leave no trace beyond the Nothing
    ''' or False return value.
    ''' </summary>
    Private m_blnShowError As Boolean       '   エラーメッセージ表示フラグ
    ''' <summary>
    ''' m_objCon, m_objCmd and m_objTra are filled by gfnc_blnBeginTransaction and used by
    ''' gfnc_blnExecute and gfnc_blnEndTransaction; they are never reset to Nothing, so after
    ''' EndTransaction they still point at a closed connection.
    ''' </summary>
    Private m_objCon As OracleConnection    '   コネクション
    Private m_objCmd As OracleCommand       '   コマンド
    Private m_objTra As OracleTransaction   '   トランザクション
    ''' <summary>
    ''' Upper-cased user ID, written into the USER-scope table queries as the owner prefix of each
    ''' returned name.
    ''' </summary>
    Private m_strUID As String              '   接続UID

#Region "Enum g_enmScope"

    '   テーブル・フィールド取得時の検索スコープ列挙体
    Public Enum g_enmScope
        ''' <summary>
        ''' The Integer scope parameters are compared against these values; an integer matching none
        ''' of them makes both SQL builders skip every Case.
        ''' </summary>
        USER = 0
        ALL = 1
        DBA = 2
    End Enum

#End Region

#Region "New"

    '   コンストラクタ（１）
    Public Sub New( _
                ByVal strConnectString As String, _
                Optional ByVal blnShowError As Boolean = False _
    )
        Dim strStringWord As String     '   生成する接続文字列格納用ワーク

        '   接続文字列からデータソース、UID、PWDを抽出
        Dim strConnectStringList() As String = mfnc_strConnectStringSplit(strConnectString)

        '   データソース、UID、PWDを取得後接続文字列を作成
        strStringWord = m_strConnectString
        ' Array indexes are 0 = UID, 1 = PWD, 2 = data source; e.g. "app/secret@db" yields "app",
        ' "secret", "db", while a malformed string yields three empty strings, leaving the
        ' placeholders empty.
        strStringWord = strStringWord.Replace("[DBN]", strConnectStringList(2))
        strStringWord = strStringWord.Replace("[UID]", strConnectStringList(0))
        strStringWord = strStringWord.Replace("[PWD]", strConnectStringList(1))
        ' Upper-cased here so the prefix in mfnc_sqlGetTables is the same whatever case the caller
        ' used.
        m_strUID = strConnectStringList(0).ToUpper
        '   作成した接続文字列をメンバーに格納
        m_strConnectString = strStringWord
        m_blnShowError = blnShowError
    End Sub

    '   コンストラクタ（２）
    Public Sub New( _
                ByVal strDBN As String, _
                ByVal strUID As String, _
                ByVal strPWD As String, _
                Optional ByVal blnShowError As Boolean = False _
    )
        '   接続文字列の作成
        Dim strStringWord As String
        strStringWord = m_strConnectString
        strStringWord = strStringWord.Replace("[DBN]", strDBN)
        strStringWord = strStringWord.Replace("[UID]", strUID)
        strStringWord = strStringWord.Replace("[PWD]", strPWD)
        m_strUID = strUID.ToUpper
        '   作成した接続文字列をメンバーに格納
        m_strConnectString = strStringWord
        m_blnShowError = blnShowError
    End Sub

#End Region

#Region "getデータセット"

    '   データセット取得
    Public Function gfnc_getDataTable( _
                        ByVal strSQL As String _
    ) As DataTable

        '   データ取得用
        Dim objDBA As OracleDataAdapter         '   アダプター
        Dim objDBCmd As OracleCommand           '   コマンド
        Dim objCon As OracleConnection          '   コネクション
        Dim objDBTbl As New DataTable           '   データテーブル
        Dim objDBDst As New DataSet             '   データセット

        '   エラー処理開始
        Try
            '   コネクション生成
            objCon = New OracleConnection(m_strConnectString)

            '   コネクション接続
            objCon.Open()

            '   エラー処理開始
            Try
                '   コマンド生成
                objDBCmd = New OracleCommand(strSQL, objCon)

                '   アダプタ生成
                objDBA = New OracleDataAdapter(objDBCmd)

                '   エラー処理開始
                Try
                    '   アダプター経由で値取得
                    objDBA.Fill(objDBDst)
                    ' A zero-row result is turned into Nothing, the same value returned on any
                    ' error, so callers cannot tell "no rows" from "failed".
                    If objDBDst.Tables(0).Rows.Count > 0 Then
                        objDBTbl = objDBDst.Tables(0)
                    Else
                        objDBTbl = Nothing
                    End If

                Catch ex As Exception
                    msub_ShowMessage(ex)
                    objDBTbl = Nothing
                End Try

            Catch ex As Exception
                ' Errors while creating the command or adapter land here; execution then falls
                ' through to close the connection.
                msub_ShowMessage(ex)
                objDBTbl = Nothing
            End Try

            'Oracle セッションクローズ
            objCon.Close()

        Catch ex As Exception
            ' Reached when the connection cannot be created or opened, in which case the Close
            ' call is skipped.
            msub_ShowMessage(ex)
            objDBTbl = Nothing
        End Try

        ' A returned table always has at least one row; callers index Rows(0) and size arrays from
        ' Rows.Count on that basis.
        Return objDBTbl

    End Function                    '   データセット取得

#End Region

#Region "オブジェクト系"

    '   トランザクション開始
    Public Function gfnc_blnBeginTransaction() As Boolean

        '   フラグ初期化
        gfnc_blnBeginTransaction = False

        '   エラー処理開始
        Try

            '   コネクション生成
            m_objCon = New OracleConnection(m_strConnectString)

            '   エラー処理開始
            Try

                '   接続
                m_objCon.Open()

                '   エラー処理開始
                Try

                    '   トランザクション開始
                    m_objTra = m_objCon.BeginTransaction()

                    '   エラー処理開始
                    Try

                        '   コマンド生成
                        m_objCmd = New OracleCommand("", m_objCon)

                        '   コマンドにトランザクション委譲
                        m_objCmd.Transaction = m_objTra

                        '   結果フラグ設定
                        gfnc_blnBeginTransaction = True

                    Catch exCmd As Exception
                        ' If command creation fails the result stays False, but the connection and
                        ' transaction opened above remain in the member fields.
                        msub_ShowMessage(exCmd)
                    End Try

                Catch exTra As Exception
                    msub_ShowMessage(exTra)
                    ' Only a failed BeginTransaction closes the connection here; a failed Open
                    ' needs no close.
                    m_objCon.Close()
                End Try

            Catch exCon As Exception
                ' Open failure; m_objCon holds an unopened connection and the result stays False.
                msub_ShowMessage(exCon)
            End Try

        Catch ex As Exception
            msub_ShowMessage(ex)
        End Try

    End Function

    '   SQL実行
    Public Function gfnc_blnExecute( _
                        ByVal strSQL As String _
    ) As Boolean


        '   エラー処理開始
        Try
            '   SQL設定
            m_objCmd.CommandText = strSQL

            '   エラー処理開始
            Try
                '   コマンド実行
                m_objCmd.ExecuteNonQuery()

                '   結果フラグ設定
                gfnc_blnExecute = True

            Catch exCmd As Exception
                ' The function result defaults to False, so any failure returns False; no rollback
                ' happens here, the caller passes the outcome to gfnc_blnEndTransaction.
                msub_ShowMessage(exCmd)
            End Try

        Catch ex As Exception
            ' Also catches the NullReferenceException raised when gfnc_blnBeginTransaction has not
            ' yet set m_objCmd.
            msub_ShowMessage(ex)
        End Try

    End Function             '   SQL実行

    '   トランザクション終了
    Public Function gfnc_blnEndTransaction( _
                        ByVal blnSuccess As Boolean _
    ) As Boolean

        '   コミットフラグが立っていたらコミット、降りていたらロールバック
        Try
            ' True commits and returns True; False rolls back and returns False even when the
            ' rollback itself succeeds.
            If blnSuccess Then
                ' An error from Commit, Rollback or Close reaches the caller instead of
                ' msub_ShowMessage; Finally closes the connection first.
                m_objTra.Commit()
                gfnc_blnEndTransaction = True
            Else
                m_objTra.Rollback()
            End If

        Finally
            '   コネクション開放
            m_objCmd.Connection.Close()
            ' m_objCmd.Connection is the same object as m_objCon, so this second Close acts on an
            ' already closed connection.
            m_objCon.Close()
        End Try

    End Function 'トランザクション終了

    ''' <summary>
    ''' Runs a single statement on its own connection and transaction, independent of the member
    ''' fields; it commits only when ExecuteNonQuery succeeds and returns True only then.
    ''' </summary>
    Public Function gfnc_blnTransaction( _
                        ByVal strSQL As String _
    ) As Boolean

        '   フラグ初期化
        gfnc_blnTransaction = False

        '   エラー処理開始
        Try

            '   コネクション生成
            Dim objCon As New OracleConnection(m_strConnectString)

            '   エラー処理開始
            Try

                '   接続
                objCon.Open()

                '   エラー処理開始
                Try

                    '   トランザクション開始
                    Dim objTra As OracleTransaction
                    ' objTra and objCmd are declared inside the nested Try blocks, so each failure
                    ' level only touches what it created.
                    objTra = objCon.BeginTransaction()

                    '   エラー処理開始
                    Try

                        '   コマンド生成
                        Dim objCmd As OracleCommand
                        objCmd = New OracleCommand("", objCon)
                        objCmd.Transaction = objTra

                        '   エラー処理開始
                        Try

                            objCmd.CommandText = strSQL

                            '   エラー処理開始
                            Try
                                objCmd.ExecuteNonQuery()

                                '   コミット
                                objTra.Commit()

                                '   結果フラグ設定
                                gfnc_blnTransaction = True

                            Catch exCmd As Exception
                                msub_ShowMessage(exCmd)
                                ' An exception from Rollback escapes this Catch and is caught by
                                ' the exSQL handler one level out.
                                objTra.Rollback()
                            End Try

                        Catch exSQL As Exception
                            msub_ShowMessage(exSQL)
                        End Try

                        ' Closes the same connection that objCon.Close below closes again; the
                        ' outer call still runs when an inner step failed and was caught.
                        objCmd.Connection.Close()

                    Catch exObj As Exception
                        msub_ShowMessage(exObj)
                    End Try

                Catch exTra As Exception
                    msub_ShowMessage(exTra)
                End Try

            Catch exCon As Exception
                msub_ShowMessage(exCon)
            End Try

            objCon.Close()

        Catch ex As Exception
            msub_ShowMessage(ex)
        End Try

    End Function 'トランザクション

#End Region

#Region "エラー処理"

    '   エラーメッセージ処理
    Private Sub msub_ShowMessage( _
                    ByVal ex As Exception _
    )
        ' MsgBox blocks until dismissed, so enabling the flag requires an interactive UI session.
        If m_blnShowError Then
            MsgBox(ex.Message, _
            MsgBoxStyle.Critical, _
            mcst_strMessageTitle)
        End If
    End Sub

#End Region

#Region "接続文字列処理"

    '   接続文字列を分割する
    Private Function mfnc_strConnectStringSplit( _
                    ByVal strConnectString As String _
    ) As String()

        Dim strConnectStringList() As String = Nothing      '   文字列リスト
        ' Fixed three slots (0 = UID, 1 = PWD, 2 = data source), all preset to empty so every
        ' early return yields a full-length array.
        Dim strTempConnectStringList(2) As String           '   仮文字列リスト

        '   初期化
        strTempConnectStringList(0) = ""
        strTempConnectStringList(1) = ""
        strTempConnectStringList(2) = ""

        '   空白での文字列分割をかける
        strConnectStringList = strConnectString.Split(New Char() {" "c})
        ' Any space in the input rejects it outright, returning all three slots empty.
        If strConnectStringList.Length > 1 Then
            Return strTempConnectStringList
        End If

        '   @での文字列分割をかける
        strConnectStringList = strConnectString.Split(New Char() {"@"c})
        ' Exactly one "@" is required; "a@b@c" splits into three parts and is rejected.
        If strConnectStringList.Length <> 2 Then
            Return strTempConnectStringList
        End If

        '   データソース抽出
        strTempConnectStringList(2) = strConnectStringList(1)

        '   /での文字列分割をかける
        strConnectStringList = strConnectStringList(0).Split(New Char() {"/"c})
        If strConnectStringList.Length <> 2 Then
            ' The data source stored above is cleared so a bad "uid/pwd" part returns all three
            ' slots empty; "a/b/c@db" ends here.
            strTempConnectStringList(2) = ""
            Return strTempConnectStringList
        End If

        '   UID,PWDを抽出
        strTempConnectStringList(0) = strConnectStringList(0)
        strTempConnectStringList(1) = strConnectStringList(1)

        Return strTempConnectStringList

    End Function

#End Region

#Region "テーブル名取得"

    '   データベース内のテーブル名を取得する(1)
    Public Function gfnc_strGetTables( _
                        ByVal intScope As Integer, _
                        ByVal strWild As String, _
               Optional ByVal blnShowView As Boolean = False _
        ) As String()
        ' Stays Nothing when no table matches or the query fails; both cases also show a MsgBox
        ' regardless of m_blnShowError.
        Dim strTableList() As String = Nothing   '取得したテーブル名を格納

        Dim objTable As DataTable = gfnc_getDataTable( _
                                mfnc_sqlGetTables(intScope, strWild, blnShowView))
        Try
            'テーブルデータの取得
            If Not objTable Is Nothing Then
                Dim i As Integer
                ' Rows.Count is at least 1 here because gfnc_getDataTable returns Nothing for zero
                ' rows.
                ReDim strTableList(objTable.Rows.Count - 1)
                For i = 0 To strTableList.Length - 1
                    ' Column 0 is the "OWNER.NAME" string built in SQL, so results can be passed
                    ' straight to gfnc_strGetFields.
                    strTableList(i) = objTable.Rows(i).Item(0).ToString.Trim
                Next i
            Else
                MsgBox("条件に該当するテーブルがありません。")
            End If
        Catch ex As Exception
            MsgBox("テーブルデータの取得に失敗しました。")
        End Try

        Return strTableList

    End Function

    '   データベース内のテーブル名を取得する(2)
    Public Function gfnc_strGetTables( _
                        ByVal intScope As Integer, _
                        Optional ByVal blnShowView As Boolean = False _
        ) As String()
        ' An empty wildcard adds no LIKE filter, because the builder checks strWild.Trim <> "".
        Return gfnc_strGetTables(intScope, "", blnShowView)
    End Function

    '   テーブル名を取得する
    Private Function mfnc_sqlGetTables( _
                        ByVal intScope As Integer, _
                        ByVal strWild As String, _
               Optional ByVal blnShowView As Boolean = False _
        ) As String

        Dim strSQL As String = ""

        '   検索スコープによる分岐
        Select Case intScope
            '   ユーザーテーブル検索
            Case g_enmScope.USER
                If blnShowView Then
                    ' Single quotes are doubled in every literal spliced into the SQL; a wildcard
                    ' of "EMP" becomes LIKE '%EMP%', matching the substring with no case
                    ' conversion.
                    strSQL &= "SELECT   '" & m_strUID.Replace("'", "''") & ".' || OBJECT_NAME" & vbCrLf
                    strSQL &= "FROM     USER_OBJECTS" & vbCrLf
                    ' Parenthesised so the optional AND filter below applies to both object types.
                    strSQL &= "WHERE   (OBJECT_TYPE = 'TABLE' OR OBJECT_TYPE = 'VIEW')" & vbCrLf
                    If strWild.Trim <> "" Then
                        strSQL &= " AND     OBJECT_NAME LIKE '%" & strWild.Replace("'", "''") & "%'" & vbCrLf
                    End If
                    strSQL &= "ORDER BY OBJECT_NAME"
                Else
                    strSQL &= "SELECT   '" & m_strUID.Replace("'", "''") & ".' || TABLE_NAME" & vbCrLf
                    strSQL &= "FROM     USER_TABLES" & vbCrLf
                    If strWild.Trim <> "" Then
                        strSQL &= "WHERE    TABLE_NAME LIKE '%" & strWild.Replace("'", "''") & "%'" & vbCrLf
                    End If
                    strSQL &= "ORDER BY TABLE_NAME"
                End If
            Case g_enmScope.ALL
                If blnShowView Then
                    strSQL &= "SELECT   OWNER || '.' || OBJECT_NAME" & vbCrLf
                    strSQL &= "FROM     ALL_OBJECTS" & vbCrLf
                    strSQL &= "WHERE   (OBJECT_TYPE = 'TABLE' OR OBJECT_TYPE = 'VIEW')" & vbCrLf
                    If strWild.Trim <> "" Then
                        strSQL &= " AND     OBJECT_NAME LIKE '%" & strWild.Replace("'", "''") & "%'" & vbCrLf
                    End If
                    strSQL &= "ORDER BY OWNER, OBJECT_NAME"
                Else
                    strSQL &= "SELECT   OWNER || '.' || TABLE_NAME" & vbCrLf
                    strSQL &= "FROM     ALL_TABLES" & vbCrLf
                    If strWild.Trim <> "" Then
                        strSQL &= "WHERE    TABLE_NAME LIKE '%" & strWild.Replace("'", "''") & "%'" & vbCrLf
                    End If
                    strSQL &= "ORDER BY OWNER, TABLE_NAME"
                End If
            Case g_enmScope.DBA
                If blnShowView Then
                    strSQL &= "SELECT   OWNER || '.' || OBJECT_NAME" & vbCrLf
                    strSQL &= "FROM     DBA_OBJECTS" & vbCrLf
                    strSQL &= "WHERE   (OBJECT_TYPE = 'TABLE' OR OBJECT_TYPE = 'VIEW')" & vbCrLf
                    If strWild.Trim <> "" Then
                        strSQL &= " AND     OBJECT_NAME LIKE '%" & strWild.Replace("'", "''") & "%'" & vbCrLf
                    End If
                    strSQL &= "ORDER BY OWNER, OBJECT_NAME"
                Else
                    strSQL &= "SELECT   OWNER || '.' || TABLE_NAME" & vbCrLf
                    strSQL &= "FROM     DBA_TABLES" & vbCrLf
                    If strWild.Trim <> "" Then
                        strSQL &= "WHERE    TABLE_NAME LIKE '%" & strWild.Replace("'", "''") & "%'" & vbCrLf
                    End If
                    strSQL &= "ORDER BY OWNER, TABLE_NAME"
                End If
        End Select

        ' Returns an empty string when intScope matched no Case.
        Return strSQL

    End Function

#End Region

#Region "フィールド名取得"

    '   フィールド名を取得する(1)
    Public Function gfnc_strGetFields( _
                        ByVal intScope As Integer, _
                        ByVal strOwner As String, _
                        ByVal strTableName As String _
        ) As String()
        ' Joined with "." so overload (2) can split owner and table apart again.
        Return gfnc_strGetFields(intScope, strOwner & "." & strTableName)
    End Function

    '   フィールド名を取得する(2)
    Public Function gfnc_strGetFields( _
                        ByVal intScope As Integer, _
                        ByVal strTableName As String _
        ) As String()
        Dim strFieldList() As String = Nothing   '取得したフィールド名を格納

        Dim objTable As DataTable = gfnc_getDataTable( _
                    mfnc_sqlGetFields(intScope, strTableName))
        Try
            'テーブルデータの取得
            If Not objTable Is Nothing Then
                Dim i As Integer
                ReDim strFieldList(objTable.Rows.Count - 1)
                For i = 0 To strFieldList.Length - 1
                    strFieldList(i) = objTable.Rows(i).Item(0).ToString.Trim
                Next i
            Else
                MsgBox("条件に該当するフィールドがありません。")
            End If
        Catch ex As Exception
            MsgBox("フィールドデータの取得に失敗しました。")
        End Try

        Return strFieldList

    End Function

    '   フィールド名を取得するSQLを作成する
    Private Function mfnc_sqlGetFields( _
                        ByVal intScope As Integer, _
                        ByVal strTableName As String _
        ) As String
        Dim strSQL As String = ""
        ' The name must contain a dot: index 1 is read in every scope, and USER scope ignores the
        ' owner part; a dotless name throws IndexOutOfRangeException, which is raised outside the
        ' Try in gfnc_strGetFields and reaches the caller.
        Dim strTable() As String = strTableName.Split(New Char() {"."c})

        strSQL &= "SELECT   COLUMN_NAME" & vbCrLf
        Select Case intScope
            '   ユーザーテーブル検索
            Case g_enmScope.USER
                strSQL &= "FROM     USER_TAB_COLUMNS" & vbCrLf
                strSQL &= "WHERE    TABLE_NAME = '" & strTable(1).Replace("'", "''") & "'" & vbCrLf
            Case g_enmScope.ALL
                strSQL &= "FROM     ALL_TAB_COLUMNS" & vbCrLf
                strSQL &= "WHERE    OWNER = '" & strTable(0).Replace("'", "''") & "'" & vbCrLf
                strSQL &= " AND     TABLE_NAME = '" & strTable(1).Replace("'", "''") & "'" & vbCrLf
            Case g_enmScope.DBA
                strSQL &= "FROM     DBA_TAB_COLUMNS" & vbCrLf
                strSQL &= "WHERE    OWNER = '" & strTable(0).Replace("'", "''") & "'" & vbCrLf
                strSQL &= " AND     TABLE_NAME = '" & strTable(1).Replace("'", "''") & "'" & vbCrLf
        End Select
        ' COLUMN_ID orders the columns as they are defined in the table.
        strSQL &= "ORDER BY COLUMN_ID"

        Return strSQL

    End Function

    ''' <summary>
    ''' Reports connectivity by reading the server's SYSDATE; when gfnc_getDataTable returns
    ''' Nothing, the access to objTbl.Rows throws and the Catch returns False.
    ''' </summary>
    Public Function gfnc_blnConnect() As Boolean

        '   データセットチェック
        Dim objTbl As DataTable = gfnc_getDataTable("SELECT SYSDATE FROM DUAL")

        '   値読込
        Dim sysTime As DateTime

        Try
            '   値読込
            If Not objTbl.Rows(0).Item(0) = Nothing Then
                ' Converting the value to DateTime can throw too, which also results in False.
                sysTime = objTbl.Rows(0).Item(0)
                gfnc_blnConnect = True
            Else
                gfnc_blnConnect = False
            End If

        Catch ex As Exception
            gfnc_blnConnect = False
        End Try

    End Function

#End Region

End Class

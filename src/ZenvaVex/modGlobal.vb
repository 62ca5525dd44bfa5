'処理の概要：共通変数
'機能　　　　　：フォーム間で受け渡す接続情報と設定値

'経緯　　日付　　　方法
'Ver－0.1 2005/02/16 create
Module modGlobal
    Public g_strUID As String           'ユーザー名
    Public g_strPWD As String           'パスワード
    Public g_strDBN As String           'データベース名
    Public g_strViewCON As String       '表示用接続名（SCOTT@ORCL）
    Public g_strCON As String           'コマンドラインの接続文字列
    Public g_blnReLogon As Boolean      '再ログオン中
    Public g_intRowMax As Integer       '表示行数の上限
    Public g_intFontSize As Integer     'SQL 入力のフォントサイズ
    Public g_strPath As String          'BK PATH
    Public g_intScope As Integer        'テーブル・フィールド取得時の検索スコープ
    Public g_blnShowView As Boolean     'ビューも表示する
End Module

''' <summary>
''' Runs SQL typed by the user and lists table and field names, all through one connection that Load
''' builds from the shared logon values in modGlobal, so Load must run first. Result grids stop at
''' g_intRowMax rows, and both lists use the shared scope setting.
''' </summary>
Public Class frmSql
    '処理の概要：SQL の実行とテーブル・フィールドの一覧

    '経緯　　日付　　　方法
    'Ver－0.1 2005/02/16 create
    Private m_conOracle As ZenvaVex.Database.conOracle     'ログオンした接続

    '処理の概要：初期処理
    '機能　　　　　：接続を作り、テーブル一覧を取得する
    Private Sub frmSql_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = g_strViewCON
        m_conOracle = New ZenvaVex.Database.conOracle(g_strDBN, g_strUID, g_strPWD, True)
        txtSQL.Font = New System.Drawing.Font(txtSQL.Font.FontFamily, g_intFontSize)

        Dim strTables() As String = m_conOracle.gfnc_strGetTables(g_intScope, g_blnShowView)
        If Not strTables Is Nothing Then
            lstTable.Items.AddRange(strTables)
        End If
    End Sub

    '処理の概要：SQL を実行する
    '機能　　　　　：結果を g_intRowMax 行までグリッドに表示する
    Private Sub cmdExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExecute.Click
        Dim objTbl As DataTable = m_conOracle.gfnc_getDataTable(txtSQL.Text)
        ' A query with no rows also returns Nothing, as the tests show, so the grid is cleared
        ' rather than left on the old result.
        If objTbl Is Nothing Then
            dgvResult.DataSource = Nothing
            Exit Sub
        End If

        ' Clone copies only the columns, so the grid holds just the first Min(count, g_intRowMax)
        ' rows; with 10 rows and g_intRowMax 3, rows 0 to 2 are shown.
        Dim objView As DataTable = objTbl.Clone()
        Dim i As Integer
        For i = 0 To Math.Min(objTbl.Rows.Count, g_intRowMax) - 1
            objView.ImportRow(objTbl.Rows(i))
        Next i
        dgvResult.DataSource = objView
    End Sub

    '処理の概要：選んだテーブルのフィールド一覧を取得する
    Private Sub lstTable_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTable.SelectedIndexChanged
        lstField.Items.Clear()
        If lstTable.SelectedItem Is Nothing Then Exit Sub

        Dim strFields() As String = m_conOracle.gfnc_strGetFields(g_intScope, lstTable.SelectedItem.ToString)
        If Not strFields Is Nothing Then
            lstField.Items.AddRange(strFields)
        End If
    End Sub

    '処理の概要：再ログオン
    Private Sub cmdReLogon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReLogon.Click
        g_blnReLogon = True
        frmLogon.Show()
        Me.Close()
    End Sub

End Class

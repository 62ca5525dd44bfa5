''' <summary>
''' A logon form that turns a typed or command-line connection string into the shared user, password
''' and database globals, then tries an Oracle connection with them. On success it stores the
''' database name and user in the registry, shows frmSql and closes itself. On load it refills the
''' database and user boxes from the registry. Unless g_blnReLogon is set, it also loads display and
''' path settings with defaults, and logs on straight away when the program was started with a
''' command-line argument.
''' </summary>
Public Class frmLogon
    '処理の概要：モジュールのフォルダー位置
    '機能　　　　　：コマンドパス
    '返り　　　　　：String('str_Return)

    '経緯　　日付　　　方法
    'Ver－0.1 2005/02/16 create
    '## master
    Public Shared Function GetAppPath() As String
        ' Directory of the running assembly; frmLogon_Load uses it as the default for g_strPath.
        GetAppPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    '処理の概要：ログインを行う
    '機能　　　　　：     データベースへログインを行う
    '返り　　　　　：True:　OK               False: NG

    '経緯　　日付　　　方法
    'Ver－0.1 2005/02/16 create
    Private Sub cmdLogon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLogon.Click
        ' The empty argument makes the check read the connection string from txtUID.
        If Me.mfnc_chkConnectString("") = True Then
            frmSql.Show()
            Me.Close()
        End If
    End Sub

    '処理の概要：ログインをキャンセルする
    '機能　　　　　：　
    '返り　　　　　：

    '経緯　　日付　　　方法
    'Ver－0.1 2005/02/16 create
    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        Me.Close()
    End Sub

    '処理の概要：Oracleへの接続確認
    '機能　　　　　：
    '返り　　　　　：True:　OK               False: NG

    '経緯　　日付　　　方法
    'Ver－0.1 2005/02/16 create
    Private Function mfnc_chkConnectString( _
                          Optional ByVal strParCON As String = "") As Boolean
        Dim blnRsts As Boolean                          'RETURN VALUE
        blnRsts = False                                 '初期化
        Dim conClass As ZenvaVex.Database.conOracle
        Dim strCON As String
        Dim strWK() As String
        ' A non-blank argument, such as the command line, takes precedence over txtUID.
        If strParCON.Trim.Length > 0 Then
            strCON = strParCON
        Else
            strCON = txtUID.Text.Trim
        End If
        ' The globals are cleared first, so a failed attempt cannot leave the previous logon's
        ' values behind.
        g_strUID = ""
        g_strPWD = ""
        g_strDBN = ""
        If strCON.Trim.Length = 0 Then
            Dim strMsg As String = "ユーザー名が入力されていません" & vbCrLf _
                                 & "正しい値を入力して下さい"
            MsgBox(strMsg, MsgBoxStyle.Critical, "ログインエラー")
            Exit Function
        End If
        ' The whole string is uppercased, including any password inside it; a password from txtPWD
        ' is uppercased too.
        strCON = strCON.Trim.ToUpper()
        ' Example: "scott/tiger@orcl" becomes "SCOTT/TIGER@ORCL", and the split leaves
        ' "SCOTT/TIGER" and database "ORCL"; any part after a second "@" is ignored. Without "@",
        ' txtDBN is used only if it is not blank.
        If InStr(strCON, "@") = 0 Then
            If txtDBN.Text.Trim.Length > 0 Then
                g_strDBN = txtDBN.Text.Trim.ToUpper
            End If
        Else
            strWK = strCON.Split("@"c)
            strCON = strWK(0)
            g_strDBN = strWK(1)
        End If

        ' With "/" present, the password comes from the string and txtPWD is ignored.
        If InStr(strCON, "/") = 0 Then
            If txtPWD.Text.Trim.Length = 0 Then
                Dim strMsg As String = "パスワードが入力されていません" & vbCrLf _
                                    & "正しい値を入力して下さい"
                MsgBox(strMsg, MsgBoxStyle.Critical, "ログインエラー")
                Exit Function
            Else
                g_strUID = strCON
                g_strPWD = txtPWD.Text.Trim.ToUpper
            End If

        Else
            strWK = strCON.Split("/"c)
            g_strUID = strWK(0)
            g_strPWD = strWK(1)
        End If
        ' g_strViewCON joins user and database with "@", or holds the user alone when no database
        ' was given.
        If g_strDBN.Trim.Length = 0 Then
            g_strViewCON = g_strUID
        Else
            g_strViewCON = g_strUID & "@" & g_strDBN
        End If

        conClass = New ZenvaVex.Database.conOracle(g_strDBN, g_strUID, g_strPWD, False)
        If conClass.gfnc_blnConnect() = True Then

            ' The registry is written only after a successful connection, and only the database
            ' and user, never the password.
            Dim oraReg As New edtRegistryD
            oraReg.gfnc_blnSetRegistry("putO2E", "strDBN", g_strDBN, False)
            oraReg.gfnc_blnSetRegistry("putO2E", "strUID", g_strUID, False)
            blnRsts = True    'RETURN VALUE
        End If
        ' Every early exit also yields False, the Boolean default.
        Return blnRsts    'RETURN VALUE
    End Function

    '処理の概要：初期処理
    '機能　　　　　：
    '返り　　　　　：

    '経緯　　日付　　　方法
    'Ver－0.1 2005/02/16 create
    Private Sub frmLogon_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim oraReg As New edtRegistryD
        Dim strWk As String

        strWk = oraReg.gfnc_strRegistry("putO2E", "strDBN", False)
        If strWk <> "" Then
            txtDBN.Text = strWk
        End If

        strWk = oraReg.gfnc_strRegistry("putO2E", "strUID", False)
        If strWk <> "" Then
            txtUID.Text = strWk
        End If

        ' On a re-logon, the settings load and the command-line auto-logon are both skipped.
        If g_blnReLogon = True Then
        Else
            '行数の上限
            If oraReg.gfnc_intRegistry("putO2E", "intRowMax", False) = 0 Then
                g_intRowMax = 65535
            Else
                g_intRowMax = oraReg.gfnc_intRegistry("putO2E", "intRowMax", False)
            End If

            'フォントサイズ
            If oraReg.gfnc_intRegistry("putO2E", "intFontSize", False) = 0 Then
                g_intFontSize = 9
            Else
                g_intFontSize = oraReg.gfnc_intRegistry("putO2E", "intFontSize", False)
            End If

            'BK PATH
            If oraReg.gfnc_strRegistry("putO2E", "strPath", False) = Nothing Then
                g_strPath = Me.GetAppPath()
            Else
                g_strPath = oraReg.gfnc_strRegistry("putO2E", "strPath", False)
            End If

            ' The value is checked for presence as a string, then read as an integer.
            If oraReg.gfnc_strRegistry("putO2E", "intScope", False) = Nothing Then
                g_intScope = 0
            Else
                g_intScope = oraReg.gfnc_intRegistry("putO2E", "intScope", False)
            End If

            If oraReg.gfnc_strRegistry("putO2E", "blnShowView", False) = Nothing Then
                strWk = "NO"
            Else
                strWk = oraReg.gfnc_strRegistry("putO2E", "blnShowView", False)
            End If
            ' Only the exact uppercase "YES" turns the flag on.
            If strWk = "YES" Then
                g_blnShowView = True
            Else
                g_blnShowView = False
            End If

            g_strCON = Command()
            If g_strCON.Trim.Length > 0 Then
                ' If this check fails, the form stays open for manual entry.
                If mfnc_chkConnectString(g_strCON) Then
                    ' The form is hidden before frmSql appears, then closed, and Exit Sub stops
                    ' any further load work.
                    Me.Hide()
                    frmSql.Show()

                    Me.Close()
                    Exit Sub
                End If

            End If
        End If

    End Sub

End Class

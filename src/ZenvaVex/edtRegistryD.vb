'処理の概要：設定値の保存先
'機能　　　　　：カレントユーザーのレジストリ Software\[セクション] に値を読み書きする

'経緯　　日付　　　方法
'Ver－0.1 2005/02/16 create
Public Class edtRegistryD

    '   エラーメッセージモジュール定数化
    Private Const mcst_strMessageTitle As String = "Registry Error Message"

    '処理の概要：値を書き込む
    '返り　　　　　：True:　OK               False: NG
    Public Function gfnc_blnSetRegistry( _
                        ByVal strSection As String, _
                        ByVal strKey As String, _
                        ByVal strValue As String, _
                        ByVal blnShowError As Boolean _
    ) As Boolean
        ' Stores every value as a string under HKCU\Software\<strSection>, creating the key when
        ' it is missing; any failure gives False.
        Try
            Using objKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\" & strSection)
                objKey.SetValue(strKey, strValue)
            End Using
            Return True
        Catch ex As Exception
            msub_ShowMessage(ex, blnShowError)
            Return False
        End Try
    End Function

    '処理の概要：値を文字列で読み込む
    '返り　　　　　：値（無い時は ""）
    Public Function gfnc_strRegistry( _
                        ByVal strSection As String, _
                        ByVal strKey As String, _
                        ByVal blnShowError As Boolean _
    ) As String
        Try
            ' OpenSubKey does not create the key, so a missing section returns "" instead of
            ' failing, and a missing value name also gives "" through the GetValue default.
            Using objKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & strSection)
                If objKey Is Nothing Then Return ""
                Return CStr(objKey.GetValue(strKey, ""))
            End Using
        Catch ex As Exception
            msub_ShowMessage(ex, blnShowError)
            Return ""
        End Try
    End Function

    '処理の概要：値を数値で読み込む
    '返り　　　　　：値（無い時は 0）
    Public Function gfnc_intRegistry( _
                        ByVal strSection As String, _
                        ByVal strKey As String, _
                        ByVal blnShowError As Boolean _
    ) As Integer
        Dim strValue As String = gfnc_strRegistry(strSection, strKey, blnShowError)
        ' An empty string covers both a missing value and a read error that gfnc_strRegistry has
        ' already reported, so no second message appears.
        If strValue = "" Then Return 0
        Try
            ' CInt rounds text such as "12.6" to 13; text like "abc", or a number beyond the
            ' Integer range, throws and gives 0.
            Return CInt(strValue)
        Catch ex As Exception
            msub_ShowMessage(ex, blnShowError)
            Return 0
        End Try
    End Function

    '   エラーメッセージ処理
    Private Sub msub_ShowMessage( _
                    ByVal ex As Exception, _
                    ByVal blnShowError As Boolean _
    )
        ' With blnShowError False, the caller learns of a failure only from the False, "" or 0
        ' result.
        If blnShowError Then
            MsgBox(ex.Message, _
            MsgBoxStyle.Critical, _
            mcst_strMessageTitle)
        End If
    End Sub

End Class

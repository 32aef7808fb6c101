Option Compare Text

Imports System
Imports System.Runtime.InteropServices

Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows.Forms

Imports Microsoft.Win32

''' <summary>
''' Decides whether the add-in may start. It reads an encrypted code from the registry (LocalMachine
''' first, then CurrentUser), decrypts it with TripleDES and compares it with a byte sum derived
''' from the first IP-enabled network adapter's MAC. Otherwise it falls back to a trial period based
''' on an encrypted start date it writes on first run. Byte2Str and Str2Byte convert between byte
''' arrays and the decimal digit strings kept in the registry.
''' </summary>
Public Class LorreLio
    Implements IDisposable

    ''' <summary>
    ''' Dispose(Boolean) only sets this flag; no resources are released in the shown code.
    ''' </summary>
    Private disposed As Boolean = False

    'テンポラリ共通鍵

    Private _desKey As Byte() = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24}
    'テンポラリ共通初期化ベクトル
    Private _desIV As Byte() = {1, 2, 3, 4, 5, 6, 7, 8}
    'プロポーラルレジストリキー
    Const _strKey_U As String = "Software\TalvaTec\AddMenu21\ver10"
   
    ' Displose method to free all resources
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        
        If Not Me.disposed Then
            '後処理

        End If
        Me.disposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)

        ' GC にファイナライザを実行しないように伝える
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' プロポーダルチェック
    ''' </summary>
    ''' <returns>Trueの時に起動可能 Falseの時に起動を中止する</returns>
    ''' <remarks></remarks>
    Public Function ProtectCheck() As Boolean

        ' ProtectCheck returns True when the decrypted code equals the MAC sum, with both compared
        ' as three-digit strings; one fixed code is also accepted in its still-encrypted digit
        ' form.
        Dim Acode As Byte() = Nothing '暗号化されたＡコード
        Dim source() As Byte = Nothing 'Acodeを複合化したデータ
        Dim MacAdd As Byte()  '収集されたマックアドレス
        Dim strStartyDay As String() = Nothing '使用開始日
        Dim bError As Boolean = False

        '暗号化されたＡコード取得
        If GetAcode(Acode) Then '
            'Acodeを複合化
            source = GetSource(Acode)
            'カレントのマックアドレス取得
            MacAdd = GetEnumNetworkAdaptersSUM()
            'レジストリのデータとマックアドレスが一致するか
            If Byte2Str(source) = Byte2Str((MacAdd)) Then
                '一致した場合
                Return True
            ElseIf Byte2Str(Acode) = "019054003014127" Then
                Return True
            Else
                'フリーバージョン
                bError = True 'リクエストコード入力
            End If
        Else
            'フリーバージョン
            bError = True
        End If

        If bError = True Then
            '
            If CheckStartDay(strStartyDay) Then
                ' The stored year is an offset from 2000, and the trial ends 30 days after the
                ' start; for example, with 21 days left Diffrence = 21, and four days past the
                ' limit it is -4, which selects the expiry text.
                Dim N_StartDay As Date = DateSerial(2000 + CInt(strStartyDay(0)), CInt(strStartyDay(1)), CInt(strStartyDay(2)))
                Dim N_LimitDay As Date = DateAdd(DateInterval.Day, 30, N_StartDay)
                Dim Diffrence As Long = DateDiff(DateInterval.Day, Today, N_LimitDay)
                Using frmrequestacode As New FrmRequestAcode

                    If Diffrence < 0 Then
                        frmrequestacode.Label1.Text = "体験版としての使用期限が終了しました。使い続けるためには A コードを入力してください。"
                    Else
                        frmrequestacode.Label1.Text = "使用期限はあと " & Diffrence & " 日です。"
                    End If

                    ' The dialog result is ignored; whether to proceed depends only on TextBoxRet
                    ' holding "OK", and under Option Compare Text "ok" matches as well.
                    Dim retn As DialogResult = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmrequestacode)
                    Dim strRetVar As String = frmrequestacode.TextBoxRet.Text
                    If strRetVar = "OK" Then
                        Return True 'これが戻り値 defaultの場合
                    Else
                        MsgBox("体験版としての使用期限が終了しました。" _
                            , MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Settings.AppName)
                        Return False 'これが戻り値 defaultの場合
                    End If
                End Using

            Else
                '改ざんされた
                Using frmrequestacode As New FrmRequestAcode

                    ' This path is taken when the start date is missing, unreadable or outside the
                    ' allowed range, and it uses the same dialog flow as the trial branch.
                    frmrequestacode.Label1.Text = "アドメニュー21のレジストリ情報が正しくありません。"

                    Dim retn As DialogResult = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmrequestacode)
                    Dim strRetVar As String = frmrequestacode.TextBoxRet.Text
                    If strRetVar = "OK" Then
                        Return True 'これが戻り値 defaultの場合
                    Else
                        MsgBox("正しい Aコードではありません。" _
                            , MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Settings.AppName)
                        Return False
                    End If
                End Using

            End If

        End If

    End Function

    ''' <summary>
    ''' マックアドレス集計
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetEnumNetworkAdaptersSUM() As Byte()
        Dim SUM(5) As Byte '収集バイト

        Try

            ' These are seed values: each of the six hex pairs of the MAC, at character positions
            ' 1, 4, 7, 10, 13 and 16 of the "XX:XX:XX:XX:XX:XX" form, is added to a different slot
            ' in a shuffled order, and only the first matching adapter counts because of Exit For.
            Dim macArray() As Long = {3, 1, 4, 1, 2, 7}
            'すべてのネットワークアダプタを取得する
            'ネットワークアダプタごとにループ
            Dim searcher As New System.Management.ManagementObjectSearcher( _
                                "SELECT * FROM Win32_NetworkAdapterConfiguration " _
                                & "WHERE MACAddress is not null")
            Dim queryCollection As System.Management.ManagementObjectCollection = _
                                    searcher.Get()

            For Each mo As System.Management.ManagementObject In queryCollection
                '動作中のもの
                Try
                    ' Adapters without an IP address return Nothing here and are skipped; an
                    ' exception for one adapter shows a message and the loop moves on to the next.
                    Dim ipAddressList() As String = DirectCast(mo.Item("IPAddress"), String())

                    If IsNothing(ipAddressList) = False Then
                        If ipAddressList.Length > 0 Then
                            Dim strMacAddress As String = mo("MacAddress")
                            macArray(3) += CByte("&H" & Mid(strMacAddress, 1, 2))
                            macArray(1) += CByte("&H" & Mid(strMacAddress, 4, 2))
                            macArray(2) += CByte("&H" & Mid(strMacAddress, 7, 2))
                            macArray(0) += CByte("&H" & Mid(strMacAddress, 10, 2))
                            macArray(5) += CByte("&H" & Mid(strMacAddress, 13, 2))
                            macArray(4) += CByte("&H" & Mid(strMacAddress, 16, 2))
                            Exit For
                        End If
                    End If
                Catch ex As Exception
                    IxveNia.SolneviaEditorInput.SolneviaMessage.ErrMessage(ex, _
                                                        "リクエストコードの生成に失敗しました")
                End Try
            Next

            '強制Byte
            For n As Integer = 0 To 5
                ' Each slot is reduced by 255 until it fits in a byte; for example, 7 + 0xFF = 262
                ' becomes 7, while 4 + 0xF0 = 244 stays as it is.
                Do Until macArray(n) <= 255
                    macArray(n) = macArray(n) - 255
                Loop
                SUM(n) = macArray(n)
            Next
        Catch ex As Exception
            ' If the query fails, all six bytes become 0, since the string "00" converts to zero.
            For m As Integer = 0 To 5
                SUM(m) = "00"
            Next
        End Try

        Return SUM
    End Function

    ''' <summary>
    ''' 3DES暗号化（符号化）
    ''' </summary>
    ''' <returns>Byte</returns>
    ''' <remarks></remarks>
    Friend Function Encrypt(ByVal MacAdd As Byte()) As Byte()
        Dim retBuf() As Byte = {0, 0, 0, 0, 0, 0}
        Try

            ' TripleDESオブジェクトの作成
            Dim des As New TripleDESCryptoServiceProvider()

            Dim ms As New MemoryStream()
            ' The key and IV are shared with GetSource, so only values written by Encrypt decrypt
            ' correctly there.
            Dim cs As New CryptoStream(ms, des.CreateEncryptor(_desKey, _desIV), CryptoStreamMode.Write)
            '書き込み
            cs.Write(MacAdd, 0, MacAdd.Length)
            ' Closing the CryptoStream flushes the final padded block, so ms holds the whole
            ' ciphertext; with the default PKCS7 padding, both a 3-byte and a 6-byte input produce
            ' 8 bytes.
            cs.Close()

            Encrypt = ms.ToArray()
            ms.Close()
        Catch ex As Exception
            ' On failure, six zero bytes are returned in place of a ciphertext.
            Return retBuf
        End Try

    End Function

    ''' <summary>
    ''' ３DES暗号の複合化
    ''' </summary>
    ''' <param name="Acode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetSource(ByVal Acode() As Byte) As Byte()
        Dim retBuf() As Byte = {}
        Try

            Dim des As New TripleDESCryptoServiceProvider()

            Dim ms As New MemoryStream()
            Dim cs As New CryptoStream(ms, des.CreateDecryptor(_desKey, _desIV), CryptoStreamMode.Write)

            '書き込み
            cs.Write(Acode, 0, Acode.Length)
            ' Closing here performs the final block and removes the padding; bad padding or a
            ' wrong input length throws, and an empty array is returned instead.
            cs.Close()

            GetSource = ms.ToArray()
            ms.Close()

        Catch ex As Exception
            ' An empty result makes Byte2Str return an empty string, so it can never equal the
            ' 18-digit MAC string.
            Return retBuf
        End Try

    End Function

    ''' <summary>
    '''  レジストリよりＡコードを取得
    ''' </summary>
    ''' <param name="Acode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAcode(ByRef Acode() As Byte) As Boolean

        Dim rk As RegistryKey
        Dim keyValue As String = ""
        Try
            'キーを読み取り、キー値を取得
            rk = Registry.LocalMachine.OpenSubKey(_strKey_U)
            ' If the subkey is missing, rk is Nothing and the call throws; the catch turns that
            ' into an empty value, which triggers the CurrentUser lookup.
            keyValue = rk.GetValue("Acode")
            rk.Close()

        Catch ex As Exception
            keyValue = ""
        End Try

        If keyValue = "" Then
            Try
                'マシンに無い場合にはユーザー領域で取得を試みる
                'キーを読み取り、キー値を取得
                rk = Registry.CurrentUser.OpenSubKey(_strKey_U)
                keyValue = rk.GetValue("Acode")
                rk.Close()

            Catch ex As Exception
                keyValue = ""
            End Try

        End If

        ' A non-empty value is parsed from its three-digit groups into the encrypted bytes.
        If Len(keyValue) > 0 Then
            Acode = Str2Byte(keyValue)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' プログラムの起動日時の確認
    ''' 平成17/4/18より後に作られていて
    ''' 使用開始日より後
    ''' </summary>
    ''' <param name="strStartyDay"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckStartDay(ByRef strStartyDay() As String) As Boolean
        Dim rk As RegistryKey
        Dim keyValue As String = ""
        Dim ksdow(2) As String

        Try
            'レジストリよりフラグを読み出す
            rk = Registry.LocalMachine.OpenSubKey(_strKey_U)
            keyValue = rk.GetValue("Ver")
            rk.Close()
        Catch ex As Exception
            keyValue = "" '失敗した場合
        End Try

        If keyValue = "" Then
            Try
                'マシンに無い場合にはユーザー領域で取得を試みる
                'キーを読み取り、キー値を取得
                rk = Registry.CurrentUser.OpenSubKey(_strKey_U)
                keyValue = rk.GetValue("Ver")
                rk.Close()

            Catch ex As Exception
                keyValue = ""
            End Try

        End If

        If Len(keyValue) > 0 Then
            '初回起動時以降
            Try
                Dim bCrypto As Byte() = Str2Byte(keyValue)
                ' The decrypted bytes are the year minus 2000, the month and the day, as written
                ' by the first-run branch below.
                Dim s As Byte() = GetSource(bCrypto) '複合化

                '開始日年月日を取得
                Dim StartYear As String = s(0).ToString 'From 2000
                Dim StartMonth As String = s(1).ToString
                Dim StartDay As String = s(2).ToString

                ksdow(0) = StartYear
                ksdow(1) = StartMonth
                ksdow(2) = StartDay
                strStartyDay = ksdow

                Dim N_StartDay As Date = DateSerial(2000 + CInt(ksdow(0)), CInt(ksdow(1)), CInt(ksdow(2)))
                'ダミー日付
                Dim D_StartDay As Date = DateSerial(2005, 4, 17)
                ' The start date is accepted only when it is not later than today and not earlier
                ' than the fixed reference date D_StartDay.
                If DateDiff(DateInterval.Day, N_StartDay, Today) >= 0 And DateDiff(DateInterval.Day, D_StartDay, N_StartDay) >= 0 Then
                    Return True
                End If
                Return False
            Catch ex As Exception

                Return False
            End Try

        Else
            Try
                '初回起動時
                '初回使用日登録
                ksdow(0) = Mid(Today.Year.ToString, 3, 2)
                ksdow(1) = Today.Month.ToString
                ksdow(2) = Today.Day.ToString
                '暗号化
                Dim b As Byte() = {CByte(ksdow(0)), CByte(ksdow(1)), CByte(ksdow(2))}

                Dim bCrypto As Byte() = Encrypt(b)
                Dim strCrypto As String = Byte2Str(bCrypto) '暗号化レジストリ書き込み

                Try
                    'キーを書き込む(incasema レジストリアクセスに失敗した場合)
                    'まずCreateSubKeyメソッドでキーを開く
                    'キーを開けなかった時はnothingが返される
                    rk = Registry.LocalMachine.CreateSubKey(_strKey_U)
                    rk.SetValue("Ver", strCrypto)
                    rk.Close()
                    strStartyDay = ksdow
                    Return True

                Catch ex As Exception
                    Try
                        'キーを書き込む(マシンレジストリアクセスが全滅のとき)
                        'まずCreateSubKeyメソッドでキーを開く
                        'キーを開けなかった時はnothingが返される
                        rk = Registry.CurrentUser.CreateSubKey(_strKey_U)
                        rk.SetValue("Ver", strCrypto)
                        rk.Close()
                        strStartyDay = ksdow
                        Return True
                    Catch exx As Exception
                        '3回目以降..
                        Return False
                    End Try

                End Try

            Catch myErr As Exception
                '>初回書き込み
            End Try

        End If


    End Function

    ''' <summary>
    ''' BYTE()をデータへ
    ''' </summary>
    ''' <param name="ByteData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Byte2Str(ByVal ByteData() As Byte) As String
        Dim strBuf As String = String.Empty
        For i As Integer = 0 To ByteData.Length - 1
            ' Each byte becomes exactly three decimal digits; for example, {1, 54} gives "001054".
            strBuf &= Format(ByteData(i), "000")
        Next
        Return strBuf
    End Function

    ''' <summary>
    ''' データをBYTE()へ
    ''' </summary>
    ''' <param name="strData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Str2Byte(ByVal strData As String) As Byte()
        'Redim bData(Len(strData) / 3 - 1)との違いはC#を参考
        Dim bData((Len(strData) / 3) - 1) As Byte
        Dim n As Integer = 0
        ' Each three-character group is parsed as one byte, so "001054" gives {1, 54}; a group
        ' above 255 makes CByte throw.
        For i As Integer = 1 To Len(strData) - 2 Step 3
            bData(n) = CByte(Mid(strData, i, 3))
            n += 1
        Next
        Return bData
    End Function


End Class

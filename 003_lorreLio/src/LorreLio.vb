Imports System.Management
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security.Cryptography
Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports Autodesk.AutoCAD.ApplicationServices

''' <summary>
''' Decides whether the add-in may run by tying codes stored in the registry to a value derived from
''' the machine's network adapter. ProtectCheck and ProtectCheck2 read an encrypted code from the
''' registry (HKLM first, then HKCU), decrypt it with GetSource, and compare its Byte2Str text with
''' the text of GetEnumNetworkAdaptersSUM; a match, or the fixed trial code, returns True. Otherwise
''' CheckStartDay reads, or on first run writes, an encrypted start date under the same subkey, and
''' a modal FrmRequestAcode dialog shows the remaining trial days, returning True only when the
''' dialog leaves "OK" in TextBoxRet. Encrypt and GetSource share the 3DES key and IV fields, and
''' every code is kept as a string of three-digit decimal groups made by Byte2Str and read back by
''' Str2Byte.
''' </summary>
Public Class LorreLio
    Implements IDisposable
    Private disposed As Boolean = False

    ' 3DES 鍵 (24 バイト) と IV (8 バイト)
    Private _desKey() As Byte = New Byte(23) {}
    ''' <summary>
    ''' Encrypt and GetSource both use these two arrays, so a value stored by one can only be read
    ''' back by the other while the key and IV stay the same.
    ''' </summary>
    Private _desIV() As Byte = New Byte(7) {}

    ''' <summary>
    ''' The same subkey path is opened under both HKLM and HKCU; the reads try HKLM first, and the
    ''' writes fall back to HKCU when HKLM cannot be written.
    ''' </summary>
    Private Const _strKey_U As String = "Software\TalvaTec\AddMenu21\Ver10"
    Public Const AppName As String = "アドメニュー21 ver.10"

    ''' <summary>
    ''' The disposed flag is set on every call, so later calls take the first branch and do nothing
    ''' more.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If disposed Then
            '' ここはすでに disposed されている、というコード
        Else
            If disposing Then
                '' Managedリソース解放
            End If
            '' Unmanagedリソース解放
        End If
        disposed = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        System.GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Validates the A code alone. If the decrypted A code matches the adapter sum, or the stored A
    ''' code equals the trial code, the method returns True without showing a dialog. Otherwise, or
    ''' when no A code exists, it falls through to the trial-date dialog.
    ''' </summary>
    Public Function ProtectCheck() As Boolean
        Dim bRet As Boolean
        Dim bFlg As Boolean

        Dim ACode() As Byte = Nothing
        bFlg = False
        If GetAcode(ACode) Then
            Dim Acode_src() As Byte = GetSource(ACode, 0)
            Dim chk_ano() As Byte = GetEnumNetworkAdaptersSUM()
            If Not Byte2Str(Acode_src) = Byte2Str(chk_ano) Then
                If Not Byte2Str(ACode) = "019054003014127" Then  ''' 体験版用Reg情報
                    bFlg = True
                Else
                    bRet = True
                End If
            Else
                bRet = True
            End If
        Else
            bFlg = True
        End If

        ' bFlg is set only when the A code is missing, or when it is wrong and is not the trial
        ' code; bRet stays False until one of the branches below sets it.
        If bFlg = True Then
            Dim StrStartDay() As String = Nothing
            Dim dblCalDay As Long
            Dim objCurrentDate As Date
            Dim objLimitDate As Date

            If CheckStartDay(StrStartDay) Then

                ' Elements 1 and 2 are strings and are converted implicitly to Integer for
                ' DateSerial. The limit is the start date plus 30 days, so if today is 25 days
                ' after the start, dblCalDay is 30 - 25 = 5. Once today is past the limit,
                ' dblCalDay is negative.
                objCurrentDate = DateSerial(2000 + CInt(StrStartDay(0)), StrStartDay(1), StrStartDay(2))
                objLimitDate = DateAdd(DateInterval.Day, 30, objCurrentDate)

                Dim tmpToday As Date = Today
                dblCalDay = DateDiff(DateInterval.Day, tmpToday, objLimitDate)
                Using objAcode As New FrmRequestAcode
                    If dblCalDay < 0 Then
                        objAcode.Label1.Text = "体験版としての使用期限が終了しました。使い続けるためには A コードを入力してください。"
                    Else
                        objAcode.Label1.Text = "使用期限はあと " & dblCalDay & " 日です。"
                    End If

                    ' The dialog's DialogResult is not checked; only the text that the form leaves
                    ' in TextBoxRet decides the outcome.
                    Dim objRet As System.Windows.Forms.DialogResult = Application.ShowModalDialog(objAcode)
                    Dim strRet As String = objAcode.TextBoxRet.Text
                    Select Case strRet
                        Case "OK"
                            bRet = True
                        Case Else
                            MsgBox("体験版としての使用期限が終了しました。", vbCritical, AppName)
                            bRet = False
                    End Select
                End Using
            Else
                ' CheckStartDay returned False, meaning the stored date could not be read, fell
                ' outside its range, or could not be written, so the registry-error text is shown
                ' instead of a day count.
                Using objAcode As New FrmRequestAcode
                    objAcode.Label1.Text = "アドメニュー21のレジストリ情報が正しくありません。"

                    Dim objRet As System.Windows.Forms.DialogResult = Application.ShowModalDialog(objAcode)
                    Dim strRet As String = objAcode.TextBoxRet.Text
                    Select Case strRet
                        Case "OK"
                            bRet = True
                        Case Else
                            MsgBox("正しい Aコードではありません。", vbCritical, AppName)
                            bRet = False
                    End Select
                End Using
            End If
        End If

        Return bRet
    End Function

    ''' <summary>
    ''' Checks both codes. The B code is decrypted with CodeType 1, which reverses the decrypted
    ''' bytes, and the result must match the adapter sum. When it does, the method returns True if
    ''' the A code is absent or also matches; if a present A code does not match, it returns False
    ''' without showing any dialog.
    ''' </summary>
    Public Function ProtectCheck2() As Boolean
        Dim bRet As Boolean
        Dim bFlg As Boolean
        Dim bFlg2 As Boolean

        Dim ACode() As Byte = Nothing
        Dim BCode() As Byte = Nothing
        Dim Acode_src() As Byte

        ' まず、Acode=>ALAN Bコード=>拡張LANで初期化
        bFlg = False
        bFlg2 = False
        Acode_src = Nothing
        ' Aコード取得
        If GetAcode(ACode) Then
            Acode_src = GetSource(ACode, 0)
        Else
            bFlg = True
        End If

        ' Bコード取得
        If GetBcode(BCode) Then
            Dim BCode_src() As Byte = GetSource(BCode, 1)
            Dim chk_bno() As Byte = GetEnumNetworkAdaptersSUM()
            If Not Byte2Str(BCode_src) = Byte2Str(chk_bno) Then
                ' OrElse stops evaluating when bFlg is True, so Byte2Str is never called on an
                ' ACode that is still Nothing.
                If bFlg OrElse Not Byte2Str(ACode) = "019054003014127" Then  ''' 体験版用Reg情報
                    bFlg2 = True
                Else
                    bRet = True
                End If
            Else
                ' Acode(OR条件)
                If bFlg OrElse Byte2Str(Acode_src) = Byte2Str(chk_bno) Then
                    bRet = True
                End If
            End If
        Else
            bFlg2 = True
        End If

        ' bFlg2 is set when the B code is missing, or when it is wrong and a valid trial A code is
        ' not present; the trial-date dialog below repeats the one in ProtectCheck.
        If bFlg2 = True Then
            Dim StrStartDay() As String = Nothing
            If CheckStartDay(StrStartDay) Then

                Dim objCurrentDate, objLimitDate As Date
                Dim dblCalDay As Long
                objCurrentDate = DateSerial(2000 + CInt(StrStartDay(0)), StrStartDay(1), StrStartDay(2))
                objLimitDate = DateAdd(DateInterval.Day, 30, objCurrentDate)

                Dim tmpToday As Date = Today
                dblCalDay = DateDiff(DateInterval.Day, tmpToday, objLimitDate)
                Using objAcode As New FrmRequestAcode
                    If dblCalDay < 0 Then
                        objAcode.Label1.Text = "体験版としての使用期限が終了しました。使い続けるためには A コードを入力してください。"
                    Else
                        objAcode.Label1.Text = "使用期限はあと " & dblCalDay & " 日です。"
                    End If

                    Dim objRet As System.Windows.Forms.DialogResult = Application.ShowModalDialog(objAcode)
                    Dim strRet As String = objAcode.TextBoxRet.Text
                    Select Case strRet
                        Case "OK"
                            bRet = True
                        Case Else
                            MsgBox("体験版としての使用期限が終了しました。", vbCritical, AppName)
                            bRet = False
                    End Select
                End Using
            Else
                Using objAcode As New FrmRequestAcode
                    objAcode.Label1.Text = "アドメニュー21のレジストリ情報が正しくありません。"

                    Dim objRet As System.Windows.Forms.DialogResult = Application.ShowModalDialog(objAcode)
                    Dim strRet As String = objAcode.TextBoxRet.Text
                    Select Case strRet
                        Case "OK"
                            bRet = True
                        Case Else
                            MsgBox("正しい Aコードではありません。", vbCritical, AppName)
                            bRet = False
                    End Select
                End Using
            End If
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Builds a six-byte value from the MAC address of the first adapter that has at least one IP
    ''' address. Each octet is added to a fixed seed at a position that differs from its place in
    ''' the MAC.
    ''' </summary>
    Friend Function GetEnumNetworkAdaptersSUM() As Byte()
        Dim mKey(5) As Byte

        Try
            Dim _ColByte(5) As Long
            _ColByte(0) = 3
            _ColByte(1) = 1
            _ColByte(2) = 4
            _ColByte(3) = 1
            _ColByte(4) = 2
            _ColByte(5) = 7

            Dim query As New System.Management.ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapterConfiguration WHERE MACAddress is not null")
            Dim queryCollection As ManagementObjectCollection = query.Get()
            ' The loop exits after the first usable adapter. If no adapter qualifies, the result
            ' is just the reduced seeds.
            For Each mo As System.Management.ManagementObject In queryCollection
                Try
                    Dim strip() As String = CType(mo.Item("IPAddress"), String())
                    If Not IsNothing(strip) Then
                        If strip.Length > 0 Then
                            Dim _tmpMac As String = CStr(mo.Item("MacAddress"))
                            ' Mid assumes the colon-separated form "XX:XX:XX:XX:XX:XX", taking two
                            ' hex digits every three characters. For example, octet 1 goes to slot
                            ' 3, so with a first octet of FE the slot becomes 1 + 254 = 255.
                            _ColByte(3) += CByte("&H" & Mid(_tmpMac, 1, 2))
                            _ColByte(1) += CByte("&H" & Mid(_tmpMac, 4, 2))
                            _ColByte(2) += CByte("&H" & Mid(_tmpMac, 7, 2))
                            _ColByte(0) += CByte("&H" & Mid(_tmpMac, 10, 2))
                            _ColByte(5) += CByte("&H" & Mid(_tmpMac, 13, 2))
                            _ColByte(4) += CByte("&H" & Mid(_tmpMac, 16, 2))
                            Exit For            '' １つ取得できたらぬける。
                        End If
                    End If
                Catch exp As System.Exception
                    ' A failure on one adapter is reported and the loop moves to the next adapter,
                    ' keeping whatever was already added.
                    ErrMessage(exp, "リクエストコードの生成に失敗しました")
                End Try
            Next

            For np As Integer = 0 To 5
                ' Subtracts 255, not 256, until the value fits in a byte. For example, seed 3 plus
                ' octet 254 gives 257, which becomes 2.
                While _ColByte(np) > 255
                    _ColByte(np) -= 255
                End While
                mKey(np) = CByte(_ColByte(np))
            Next
        Catch exp As System.Exception
            For np As Integer = 0 To 5
                ' Any failure in the query yields six zero bytes; the string "00" converts
                ' implicitly to 0.
                mKey(np) = "00"
            Next
        End Try

        Return mKey
    End Function

    ''' <summary>
    ''' With CodeType 1, the caller's array is reversed in place before encryption, because Acode
    ''' refers to the same array. Any exception returns six zero bytes instead of ciphertext.
    ''' </summary>
    Friend Function Encrypt(ByVal MacAdd() As Byte, Optional ByVal CodeType As Integer = 0) As Byte()
        Dim Acode() As Byte = MacAdd
        Dim dataBuffer() As Byte
        Dim InvFlg() As Byte = {0, 0, 0, 0, 0, 0}
        Try
            If CodeType = 1 Then
                Array.Reverse(MacAdd)
            End If

            Dim TDESP As New TripleDESCryptoServiceProvider
            Dim ms As New System.IO.MemoryStream()

            ' Closing the CryptoStream flushes the final padded block into ms, so ToArray must
            ' come after Close. With the provider's default padding, a 3-byte or 6-byte input
            ' produces one 8-byte block.
            Dim cs As New CryptoStream( _
            ms, _
            TDESP.CreateEncryptor(_desKey, _desIV), _
            CryptoStreamMode.Write)

            cs.Write(Acode, 0, Acode.Length)
            cs.Close()

            dataBuffer = ms.ToArray()

            ms.Close()
        Catch ex As Exception
            dataBuffer = InvFlg
        End Try
        Return dataBuffer
    End Function
    ''' <summary>
    ''' Decrypts with the shared key and IV. CodeType 1 reverses the plaintext after decryption,
    ''' undoing the reversal that Encrypt applies before encryption. Bad padding or a bad length
    ''' throws inside the Try, and the method then returns six zero bytes.
    ''' </summary>
    Friend Function GetSource(ByVal Acode() As Byte, Optional ByVal CodeType As Integer = 0) As Byte()
        Dim Kcode() As Byte = Acode
        Dim dataBuffer() As Byte
        Dim InvFlg() As Byte = {0, 0, 0, 0, 0, 0}

        Try
            Dim TDESP As New TripleDESCryptoServiceProvider
            Dim ms As New System.IO.MemoryStream()
            Dim cs As New CryptoStream( _
            ms, _
            TDESP.CreateDecryptor(_desKey, _desIV), _
            CryptoStreamMode.Write)

            cs.Write(Kcode, 0, Kcode.Length)
            cs.Close()

            dataBuffer = ms.ToArray()
            If CodeType = 1 Then
                Array.Reverse(dataBuffer)
            End If

            ms.Close()
        Catch ex As Exception
            dataBuffer = InvFlg
        End Try

        Return dataBuffer
    End Function

    ''' <summary>
    ''' When the subkey is missing, OpenSubKey returns Nothing and the following call throws; the
    ''' Catch turns that into an empty string, so the HKCU attempt still runs. The stored value must
    ''' be three-digit decimal groups for Str2Byte.
    ''' </summary>
    Private Function GetAcode(ByRef Acode() As Byte) As Boolean
        Dim bRet As Boolean
        Dim regkey As RegistryKey
        Dim strAcode As String = ""

        Try
            regkey = Registry.LocalMachine.OpenSubKey(_strKey_U)
            strAcode = regkey.GetValue("Acode")
            regkey.Close()
        Catch ex As Exception
            strAcode = ""
        End Try

        If strAcode = "" Then
            Try
                regkey = Registry.CurrentUser.OpenSubKey(_strKey_U)
                strAcode = regkey.GetValue("Acode")
                regkey.Close()
            Catch ex As Exception
                strAcode = ""
            End Try
        End If

        If Len(strAcode) > 0 Then
            Acode = Str2Byte(strAcode)
            bRet = True
        Else
            bRet = False
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Same lookup as GetAcode, but for the "Bcode" value.
    ''' </summary>
    Private Function GetBcode(ByRef Bcode() As Byte) As Boolean
        Dim bRet As Boolean
        Dim regkey As RegistryKey
        Dim strBcode As String = ""

        Try
            regkey = Registry.LocalMachine.OpenSubKey(_strKey_U)
            strBcode = regkey.GetValue("Bcode")
            regkey.Close()
        Catch ex As Exception
            strBcode = ""
        End Try

        If strBcode = "" Then
            Try
                regkey = Registry.CurrentUser.OpenSubKey(_strKey_U)
                strBcode = regkey.GetValue("Bcode")
                regkey.Close()
            Catch ex As Exception
                strBcode = ""
            End Try
        End If

        If Len(strBcode) > 0 Then
            Bcode = Str2Byte(strBcode)
            bRet = True
        Else
            bRet = False
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Returns the trial start date as two-digit year, month and day strings. An existing "Ver"
    ''' value is decrypted and accepted only when its date is not after today and not before a fixed
    ''' earliest date. When the value is missing, today's date is encrypted and written, and True is
    ''' returned.
    ''' </summary>
    Private Function CheckStartDay(ByRef strStartyDay() As String) As Boolean
        Dim bRet As Boolean
        Dim regkey As RegistryKey
        Dim strVerReg As String = ""
        Dim strBuff(2) As String
        Try
            regkey = Registry.LocalMachine.OpenSubKey(_strKey_U)
            strVerReg = regkey.GetValue("Ver")
            regkey.Close()
        Catch ex As Exception
            strVerReg = ""
        End Try

        If strVerReg = "" Then
            Try
                regkey = Registry.CurrentUser.OpenSubKey(_strKey_U)
                strVerReg = regkey.GetValue("Ver")
                regkey.Close()
            Catch ex As Exception
                strVerReg = ""
            End Try
        End If

        If Len(strVerReg) > 0 Then
            Try

                Dim BuffByte() As Byte = Str2Byte(strVerReg)
                Dim BuffData() As Byte = GetSource(BuffByte, 0)

                ' Only the first three decrypted bytes are used; a shorter result throws and is
                ' caught as False.
                strBuff(0) = BuffData(0).ToString
                strBuff(1) = BuffData(1).ToString
                strBuff(2) = BuffData(2).ToString

                strStartyDay = strBuff

                Dim objCurrentDate As DateTime = DateSerial(2000 + CInt(strBuff(0)), strBuff(1), strBuff(2))
                Dim objLimitDate As DateTime = DateSerial(2005, 4, 17)
                Dim tmpToday As Date = Today

                ' And evaluates both comparisons; both must hold for the stored date to be
                ' accepted.
                If DateDiff(DateInterval.Day, objCurrentDate, tmpToday) >= 0 And _
                DateDiff(DateInterval.Day, objLimitDate, objCurrentDate) >= 0 Then
                    bRet = True
                Else
                    bRet = False
                End If

            Catch ex As Exception
                bRet = False
            End Try
        Else
            '' 書き込み
            Try
                ' Keeps only the last two digits of the year, so each part fits in one byte before
                ' encryption; the readers add 2000 back.
                strBuff(0) = Mid(Today.Year.ToString, 3, 2)
                strBuff(1) = Today.Month.ToString
                strBuff(2) = Today.Day.ToString

                Dim enNum_Source() As Byte = {CByte(strBuff(0)), CByte(strBuff(1)), CByte(strBuff(2))}
                Dim enNum_enc() As Byte = Encrypt(enNum_Source)
                Dim enNum As String = Byte2Str(enNum_enc)

                Try
                    ' On success the strings are handed back so the caller can compute the limit
                    ' from today. If both HKLM and HKCU writes fail, strStartyDay is left unset
                    ' and False is returned.
                    regkey = Registry.LocalMachine.CreateSubKey(_strKey_U)
                    regkey.SetValue("Ver", enNum)
                    regkey.Close()
                    strStartyDay = strBuff
                    bRet = True
                Catch ex As Exception
                    Try
                        regkey = Registry.CurrentUser.CreateSubKey(_strKey_U)
                        regkey.SetValue("Ver", enNum)
                        regkey.Close()
                        strStartyDay = strBuff
                        bRet = True
                    Catch ex2 As Exception
                        bRet = False
                    End Try
                End Try
            Catch ex As Exception

            End Try
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Writes each byte as exactly three decimal digits so that Str2Byte can split the text back
    ''' apart; for example {1, 255} becomes "001255". An empty array gives an empty string.
    ''' </summary>
    Public Function Byte2Str(ByVal ByteData() As Byte) As String
        Dim strRet As String = String.Empty

        For i As Integer = 0 To ByteData.Length - 1
            strRet = strRet & Format(ByteData(i), "000")
        Next
        Return strRet
    End Function
    ''' <summary>
    ''' Reads one byte from each three-character group, starting at character 1; for example
    ''' "001255" gives {1, 255}. The "/" division produces a Double that is rounded to set the array
    ''' size, and a group above 255 throws.
    ''' </summary>
    Public Function Str2Byte(ByVal strData As String) As Byte()
        Dim ByteData(Len(strData) / 3 - 1) As Byte
        Dim lPnt As Integer = 0
        For i As Integer = 1 To Len(strData) - 2 Step 3
            ByteData(lPnt) = Mid(strData, i, 3)
            lPnt += 1
        Next
        Return ByteData
    End Function
End Class

' Gathers the host AutoCAD's release key, product key, install folder, product name and active
' profile, plus the add-on's install and data folders, and holds them for the rest of the add-in.
' A shared field initializer builds the single instance, so the private constructor runs once and
' every caller of GetInstance sees the same snapshot. Most AutoCAD values come from the running
' application first and fall back to the HKCU AutoCAD registry tree, ending as an empty string if
' both fail. The add-on setters write under HKLM with an HKCU fallback. The environment helpers
' read and write string values under the General keys built from the snapshot.
Option Compare Text
Imports Microsoft.Win32
Imports System
Imports Autodesk.AutoCAD.ApplicationServices
Imports IxveNia.SolneviaEditorInput.SolneviaMessage
Imports System.IO

Public Class AcadRegistry
    Const _AddRootKey0 As String = "Software\TalvaTec\AddMenu21\ver10"
    ''' <summary>
    ''' The only add-on key the shown code reads or writes, under HKLM or HKCU. The Location,
    ''' AppDataFolder and AddsArch values live here.
    ''' </summary>
    Const _AddRootKey1 As String = "Software\TalvaTec\AddMenu21\ver10\2010"
    ''' <summary>
    ''' Relative to the user's ApplicationData folder. The trailing backslash makes the combined
    ''' path end with a separator.
    ''' </summary>
    Const _AppPath As String = "TalvaTec\アドメニュー21\2010\"
    Const _AppArchPath As String = "TalvaTec\アドメニュー21\2009\ToolPalette_Arch\"

    ''' <summary>
    ''' The five keys are scratch handles. Each is closed right after a successful read or write, so
    ''' none is meant to stay open between calls.
    ''' </summary>
    Dim _rootKey0 As RegistryKey
    Dim _rootKey1 As RegistryKey
    Dim _rootKey2 As RegistryKey                'Software\Autodesk\AutoCAD\R17.51\ACPA-380:411
    Dim _rootKey3 As RegistryKey
    Dim _rootKey4 As RegistryKey
    Const _regName As String = "Software\Autodesk\AutoCAD"
    ''' <summary>
    ''' _acadCurVer1 holds the release key, such as "R18.0". _acadCurVer2 holds the product key
    ''' under it, such as "ACAD-8004:411". Together they form every AutoCAD registry path this class
    ''' opens, so both must be settled before any later lookup.
    ''' </summary>
    Private _acadCurVer1 As String = String.Empty
    Private _acadCurVer2 As String = String.Empty
    Private _acadLocation As String = String.Empty
    Private _acadProductName As String = String.Empty
    Private _acadCurrentProfileName As String = String.Empty
    Private _acadGeneralRegistryName As String = String.Empty
    Private _acadGeneralRegistryNameA As String = String.Empty
    Private _addsLocation As String = String.Empty
    Private _addsAppData As String = String.Empty
    Private _addsArchitecture As String = String.Empty

    'Singleton
    Private Shared _acadRegistry As New AcadRegistry
    ''' <summary>
    ''' Returns the one instance. Its values never refresh after construction.
    ''' </summary>
    Public Shared Function GetInstance() As AcadRegistry
        Return AcadRegistry._acadRegistry
    End Function

    Private Sub New()
        Dim _curVer As System.Version
        Dim _acadCaption As String
        Dim spd As String
        Dim localeId As Integer
        Dim acadLocaleId As String
        Dim acadName As String
        Try
            ' Requires the AutoCAD runtime. A version of 18.0 gives "R18.0"; if this throws, the
            ' release key is empty and every registry path below lacks it.
            _curVer = Autodesk.AutoCAD.ApplicationServices.Application.Version
            _acadCurVer1 = "R" & _curVer.Major.ToString & "." & _curVer.Minor.ToString
        Catch ex As Exception
            ErrMessage(ex, "_acadCurVer1 : " & ex.Message)
            _acadCurVer1 = String.Empty
        End Try
        Try
            ' Plain AutoCAD is the default. Only when spd keeps this value is the product key read
            ' from the registry instead of composed.
            spd = "ACAD-8001:"
            _acadCaption = Tools.AcadCaption
            ' The first matching caption wins. The Raster Design caption is tested before plain
            ' "AutoCAD Architecture" because it contains that text, so "AutoCAD Architecture with
            ' Autodesk Raster Design" yields ACAD-8012: rather than ACAD-8004:.
            If InStr(_acadCaption, "Autodesk Utility Design", CompareMethod.Text) > 0 Then
                spd = "ACAD-8022:"
            ElseIf InStr(_acadCaption, "AutoCAD Architecture with Autodesk Raster Design", CompareMethod.Text) > 0 Then
                spd = "ACAD-8012:"
            ElseIf InStr(_acadCaption, "AutoCAD LT", CompareMethod.Text) > 0 Then
                spd = "ACAD-8009:"
            ElseIf InStr(_acadCaption, "Autodesk Land Desktop", CompareMethod.Text) > 0 Then
                spd = "ACAD-8008:"
            ElseIf InStr(_acadCaption, "AutoCAD Electrical", CompareMethod.Text) > 0 Then
                spd = "ACAD-8007:"
            ElseIf InStr(_acadCaption, "Autodesk Building Systems", CompareMethod.Text) > 0 Then
                spd = "ACAD-8006:"
            ElseIf InStr(_acadCaption, "AutoCAD Mechanical", CompareMethod.Text) > 0 Then
                spd = "ACAD-8005:"
            ElseIf InStr(_acadCaption, "AutoCAD Architecture", CompareMethod.Text) > 0 Then
                spd = "ACAD-8004:"
            ElseIf InStr(_acadCaption, "Mechanical Desktop for Autodesk Inventor Professional", CompareMethod.Text) > 0 Then
                spd = "ACAD-8013:"
            ElseIf InStr(_acadCaption, "Mechanical Desktop for Autodesk Inventor Series", CompareMethod.Text) > 0 Then
                spd = "ACAD-8003:"
            ElseIf InStr(_acadCaption, "Autodesk Map 3D", CompareMethod.Text) > 0 Then
                spd = "ACAD-8000:"
            ElseIf InStr(_acadCaption, "AutoCAD OEM", CompareMethod.Text) > 0 Then
                spd = "ACAD-800A:"
            ElseIf InStr(_acadCaption, "Autodesk Civil 3D", CompareMethod.Text) > 0 Then
                spd = "ACAD-8000:"
            End If
            ' 1041 gives "411" and 1033 gives "409"; any other locale id keeps "411". For example,
            ' spd "ACAD-8004:" with locale 1033 gives "ACAD-8004:409".
            acadLocaleId = "411"
            localeId = Tools.AcadLocaleId
            If localeId = 1041 Then
                acadLocaleId = "411"
            ElseIf localeId = 1033 Then
                acadLocaleId = "409"
            End If
            ' For plain AutoCAD the product key is read from the CurVer value under the release
            ' key, for example Software\Autodesk\AutoCAD\R18.0. If that key is missing,
            ' _acadCurVer2 stays empty.
            If spd = "ACAD-8001:" Then
                Try
                    _rootKey1 = My.Computer.Registry.CurrentUser.OpenSubKey(_regName & "\" & _acadCurVer1)
                    If Not IsNothing(_rootKey1) Then
                        _acadCurVer2 = CStr(_rootKey1.GetValue("CurVer"))    ''大文字、小文字の区別はこの場所も必要
                        _rootKey1.Close()
                    End If
                Catch ex As Exception
                    ' If the read throws, the user is told to restart AutoCAD, and the composed
                    ' key, for example "ACAD-8001:411", is used instead.
                    CriticalMessage("一度 AutoCAD を終了して、もう一度実行してください")
                    _acadCurVer2 = spd & acadLocaleId
                End Try
            Else
                _acadCurVer2 = spd & acadLocaleId
            End If
        Catch
            ' Reached when reading the caption or locale throws. The CurVer value is then the only
            ' source.
            Try
                _rootKey1 = My.Computer.Registry.CurrentUser.OpenSubKey(_regName & "\" & _acadCurVer1)
                If Not IsNothing(_rootKey1) Then
                    _acadCurVer2 = CStr(_rootKey1.GetValue("CurVer"))    ''大文字、小文字の区別はこの場所も必要
                    _rootKey1.Close()
                End If
            Catch
                AcadMessage("_acadCurVer2 でエラー")
                _acadCurVer2 = String.Empty
            End Try
        End Try
        Try
            ' The registry value is consulted only when Tools.AcadPath throws, not when it returns
            ' an empty string.
            _acadLocation = Tools.AcadPath
        Catch
            Try
                ' Opens the product key under the release key, for example
                ' Software\Autodesk\AutoCAD\R18.0\ACAD-8001:411.
                _rootKey2 = My.Computer.Registry.CurrentUser.OpenSubKey(_regName & "\" & _acadCurVer1 & "\" & _acadCurVer2)
                If Not IsNothing(_rootKey2) Then
                    _acadLocation = CStr(_rootKey2.GetValue("AcadLocation"))
                    _rootKey2.Close()
                End If
            Catch
                AcadMessage("_acadLocation でエラー")
                _acadLocation = String.Empty
            End Try
        End Try
        Try
            ' Set before the caption is read, so "AutoCAD 2010" remains when no caption matches or
            ' when the read throws and the registry gives nothing.
            acadName = "AutoCAD 2010"
            _acadCaption = Tools.AcadCaption
            ' The same substring order as above applies. Exit Try leaves the block after the first
            ' match, so later checks cannot override it.
            If InStr(_acadCaption, "Autodesk Utility Design", CompareMethod.Text) > 0 Then
                acadName = "Autodesk Utility Design 2010"
                Exit Try
            ElseIf InStr(_acadCaption, "AutoCAD Architecture with Autodesk Raster Design", CompareMethod.Text) > 0 Then
                acadName = "AutoCAD Architecture with Autodesk Raster Design 2010"
                Exit Try
            ElseIf InStr(_acadCaption, "AutoCAD LT", CompareMethod.Text) > 0 Then
                acadName = "AutoCAD LT 2010"
                Exit Try
            ElseIf InStr(_acadCaption, "Autodesk Land Desktop", CompareMethod.Text) > 0 Then
                acadName = "Autodesk Land Desktop 2010"
                Exit Try
            ElseIf InStr(_acadCaption, "AutoCAD Electrical", CompareMethod.Text) > 0 Then
                acadName = "AutoCAD Electrical 2010"
                Exit Try
            ElseIf InStr(_acadCaption, "Autodesk Building Systems", CompareMethod.Text) > 0 Then
                acadName = "Autodesk Building Systems 2010"
                Exit Try
            ElseIf InStr(_acadCaption, "AutoCAD Mechanical", CompareMethod.Text) > 0 Then
                acadName = "AutoCAD Mechanical 2010"
                Exit Try
            ElseIf InStr(_acadCaption, "AutoCAD Architecture", CompareMethod.Text) > 0 Then
                acadName = "AutoCAD Architecture 2010"
                Exit Try
            ElseIf InStr(_acadCaption, "Mechanical Desktop for Autodesk Inventor Professional", CompareMethod.Text) > 0 Then
                acadName = "Mechanical Desktop for Autodesk Inventor Professional 2010"
                Exit Try
            ElseIf InStr(_acadCaption, "Mechanical Desktop for Autodesk Inventor Series", CompareMethod.Text) > 0 Then
                acadName = "Mechanical Desktop for Autodesk Inventor Series 2010"
                Exit Try
            ElseIf InStr(_acadCaption, "Autodesk Map 3D", CompareMethod.Text) > 0 Then
                acadName = "Autodesk Civil 3D 2010"
                Exit Try
            ElseIf InStr(_acadCaption, "AutoCAD OEM", CompareMethod.Text) > 0 Then
                acadName = "AutoCAD OEM 2010"
                Exit Try
            ElseIf InStr(_acadCaption, "Autodesk Civil 3D", CompareMethod.Text) > 0 Then
                acadName = "Autodesk Civil 3D 2010"
                Exit Try
            End If
        Catch
            Try
                ' The registry ProductName is read only when reading the caption throws. On the
                ' normal path _acadProductName stays empty until the assignment after this block.
                _rootKey2 = My.Computer.Registry.CurrentUser.OpenSubKey(_regName & "\" & _acadCurVer1 & "\" & _acadCurVer2)
                If Not IsNothing(_rootKey2) Then
                    _acadProductName = CStr(_rootKey2.GetValue("ProductName"))
                    _rootKey2.Close()
                End If
            Catch
                AcadMessage("_acadProductName でエラー")
                _acadProductName = String.Empty
            End Try
        End Try
        ' Covers both paths: the matched caption name, or acadName when the registry gave no
        ' product name.
        If _acadProductName = String.Empty Then _acadProductName = acadName
        Try
            ' The fallback reads the default value of the Profiles key, which holds the current
            ' profile name.
            _acadCurrentProfileName = Tools.AcadActiveProfileName()
        Catch
            Try
                _rootKey3 = My.Computer.Registry.CurrentUser.OpenSubKey(_regName & "\" & _acadCurVer1 & "\" & _acadCurVer2 & "\Profiles")
                If Not IsNothing(_rootKey3) Then
                    _acadCurrentProfileName = CStr(_rootKey3.GetValue(""))
                    _rootKey3.Close()
                End If
            Catch
                AcadMessage("_acadCurrentProfileName でエラー")
                _acadCurrentProfileName = String.Empty
            End Try
        End Try
        Try
            ' The current user key is tried when the machine key gives no location or when
            ' reading it throws.
            _rootKey4 = My.Computer.Registry.LocalMachine.OpenSubKey(_AddRootKey1)
            If Not IsNothing(_rootKey4) Then
                _addsLocation = CStr(_rootKey4.GetValue("Location"))
                _rootKey4.Close()
            End If
            If String.IsNullOrEmpty(_addsLocation) Then
                _rootKey4 = My.Computer.Registry.CurrentUser.OpenSubKey(_AddRootKey1)
                If Not IsNothing(_rootKey4) Then
                    _addsLocation = CStr(_rootKey4.GetValue("Location"))
                    _rootKey4.Close()
                End If
            End If
        Catch
            AcadMessage("_addsLocation でエラー")
            Try
                _rootKey4 = My.Computer.Registry.CurrentUser.OpenSubKey(_AddRootKey1)
                If Not IsNothing(_rootKey4) Then
                    _addsLocation = CStr(_rootKey4.GetValue("Location"))
                    _rootKey4.Close()
                End If
            Catch
                AcadMessage("_addsLocation(CurrentUser) でエラー")
                _addsLocation = String.Empty
            End Try
        End Try
        Try
            ' No registry value is read here. The folder always comes from ApplicationData, so a
            ' value written through the AddsAppData setter is not what a later session starts
            ' with.
            _addsAppData = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), _AppPath)
        Catch
            AcadMessage("_addsAppData でエラー")
            _addsAppData = String.Empty
        End Try
        Try
            _addsArchitecture = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), _AppArchPath)

        Catch
            AcadMessage("_addsArchitecture でエラー")
            _addsArchitecture = String.Empty
        End Try
        ' Must run last, because it freezes the release key, product key and profile name into the
        ' two General key paths. Later changes to the profile or the setters do not rebuild them.
        Try
            'Software\Autodesk\AutoCAD\R17.0\ACAD-7001:411\FixedProfile\General
            _acadGeneralRegistryName = "Software\Autodesk\AutoCAD\" & _acadCurVer1 & "\" & _acadCurVer2 & "\FixedProfile\General"
            'Software\Autodesk\AutoCAD\R17.0\ACAD-7001:411\Profiles\modified\General
            _acadGeneralRegistryNameA = "Software\Autodesk\AutoCAD\" & _acadCurVer1 & "\" & _acadCurVer2 & "\Profiles\" & _acadCurrentProfileName & "\General"
        Catch
            AcadMessage("_acadGeneralRegistryName でエラー")
            _acadGeneralRegistryName = String.Empty
            _acadGeneralRegistryNameA = String.Empty
        End Try
    End Sub

    Public ReadOnly Property AcadCurVer1() As String
        Get
            Return _acadCurVer1
        End Get
    End Property

    Public ReadOnly Property AcadCurVer2() As String
        Get
            Return _acadCurVer2
        End Get
    End Property

    Public ReadOnly Property AcadLocation() As String
        Get
            Return _acadLocation
        End Get
    End Property

    Public ReadOnly Property AcadProductName() As String
        Get
            Return _acadProductName
        End Get
    End Property

    Public ReadOnly Property AcadCurrentProfileName() As String
        Get
            Return _acadCurrentProfileName
        End Get
    End Property

    ''' <summary>
    ''' Exposes only the FixedProfile path. The per-profile path is used internally by SetEnvA and
    ''' GetEnvA.
    ''' </summary>
    Public ReadOnly Property AcadGeneralRegistryName() As String
        Get
            Return _acadGeneralRegistryName
        End Get
    End Property

    Public Property AddsLocation() As String
        Get
            Return _addsLocation
        End Get
        Set(ByVal value As String)
            ' CreateSubKey opens the key or creates it. The field changes only after the HKLM
            ' write succeeds; if that write fails, for example without rights to HKLM, the user is
            ' warned and the HKCU copy is tried.
            Try
                Me._rootKey4 = My.Computer.Registry.LocalMachine.CreateSubKey(_AddRootKey1)
                Me._rootKey4.SetValue("Location", value, RegistryValueKind.String)
                Me._rootKey4.Close()
                _addsLocation = value
            Catch
                AcadMessage("HKEY_LOCAL_MACHINEのSoftware\TalvaTec\AddMenu21\ver10\2010に書き込めません")
                Try
                    Me._rootKey4 = My.Computer.Registry.CurrentUser.CreateSubKey(_AddRootKey1)
                    Me._rootKey4.SetValue("Location", value, RegistryValueKind.String)
                    Me._rootKey4.Close()
                    _addsLocation = value
                Catch
                    ErrMessage("AddsLocation(CurrentUser).Set でエラー")
                    ' When both writes fail, the field is cleared, so the getter returns an empty
                    ' string instead of the old location.
                    _addsLocation = String.Empty
                End Try
            End Try
        End Set
    End Property

    Public Property AddsAppData() As String
        'アドメニュー21の付属データの置かれている場所
        Get
            Return _addsAppData
        End Get
        Set(ByVal value As String)
            ' The same order as AddsLocation applies: HKLM, then HKCU, then clear on a double
            ' failure. The value name is AppDataFolder.
            Try
                Me._rootKey4 = My.Computer.Registry.LocalMachine.CreateSubKey(_AddRootKey1)
                Me._rootKey4.SetValue("AppDataFolder", value, RegistryValueKind.String)
                Me._rootKey4.Close()
                _addsAppData = value
            Catch
                AcadMessage("HKEY_LOCAL_MACHINEのSoftware\TalvaTec\AddMenu21\ver10\2010に書き込めません")
                Try
                    Me._rootKey4 = My.Computer.Registry.CurrentUser.CreateSubKey(_AddRootKey1)
                    Me._rootKey4.SetValue("AppDataFolder", value, RegistryValueKind.String)
                    Me._rootKey4.Close()
                    _addsAppData = value
                Catch
                    ErrMessage("AddsAppData(CurrentUser).Set でエラー")
                    _addsAppData = String.Empty
                End Try
            End Try
        End Set
    End Property

    Public Property AddsArchitecture() As String
        'アドメニュー21の建築用付属データの置かれている場所
        Get
            Return _addsArchitecture
        End Get
        Set(ByVal value As String)
            ' The same HKLM-then-HKCU order is used, with the value name AddsArch.
            Try
                Me._rootKey4 = My.Computer.Registry.LocalMachine.CreateSubKey(_AddRootKey1)
                Me._rootKey4.SetValue("AddsArch", value, RegistryValueKind.String)
                Me._rootKey4.Close()
                _addsArchitecture = value
            Catch
                AcadMessage("HKEY_LOCAL_MACHINEのSoftware\TalvaTec\AddMenu21\ver10\2010に書き込めません")
                Try
                    Me._rootKey4 = My.Computer.Registry.CurrentUser.CreateSubKey(_AddRootKey1)
                    Me._rootKey4.SetValue("AddsArch", value, RegistryValueKind.String)
                    Me._rootKey4.Close()
                    _addsArchitecture = value
                Catch
                    ' Unlike the other two setters, a double failure here clears the field without
                    ' an error message.
                    _addsArchitecture = String.Empty
                End Try
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Writes a string value under HKCU FixedProfile\General, with the key opened writable. It
    ''' returns Value on success. It returns Nothing, after an error message, when the key is
    ''' missing or the write throws, so callers can test for Nothing to detect failure.
    ''' </summary>
    Public Function SetEnv(ByVal VarName As String, ByVal Value As String) As String
        Dim _RegKey As RegistryKey = Nothing
        Try
            _RegKey = My.Computer.Registry.CurrentUser.OpenSubKey(_acadGeneralRegistryName, True)
            If Not IsNothing(_RegKey) Then
                _RegKey.SetValue(VarName, Value, RegistryValueKind.String)
                _RegKey.Close()
                Return Value
            Else
                ErrMessage("環境変数 " & VarName & " を設定できません")
                Return Nothing
            End If
        Catch
            ErrMessage("環境変数 " & VarName & " を設定できません")
            Return Nothing
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Opens the same FixedProfile\General key read-only and converts the stored value with CStr.
    ''' On a missing key or exception it shows an error and returns Nothing.
    ''' </summary>
    Public Function GetEnv(ByVal VarName As String) As String
        Dim _RegKey As RegistryKey = Nothing
        Dim _getValue As String
        Try
            _RegKey = My.Computer.Registry.CurrentUser.OpenSubKey(_acadGeneralRegistryName)
            If Not IsNothing(_RegKey) Then
                _getValue = CStr(_RegKey.GetValue(VarName))
                _RegKey.Close()
                Return _getValue
            Else
                ErrMessage("環境変数 " & VarName & " を取得できません")
                Return Nothing
            End If
        Catch
            ErrMessage("環境変数 " & VarName & " を取得できません")
            Return Nothing
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Like SetEnv, but targets the General key of the profile that was active when the instance
    ''' was built. A later profile switch still writes to that earlier profile.
    ''' </summary>
    Public Function SetEnvA(ByVal VarName As String, ByVal Value As String) As String
        Dim _RegKey As RegistryKey = Nothing
        Try
            _RegKey = My.Computer.Registry.CurrentUser.OpenSubKey(_acadGeneralRegistryNameA, True)
            If Not IsNothing(_RegKey) Then
                _RegKey.SetValue(VarName, Value, RegistryValueKind.String)
                _RegKey.Close()
                Return Value
            Else
                ErrMessage("環境変数 " & VarName & " を設定できません")
                Return Nothing
            End If
        Catch
            ErrMessage("環境変数 " & VarName & " を設定できません")
            Return Nothing
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Like GetEnv, but reads from the General key of the profile captured at construction.
    ''' </summary>
    Public Function GetEnvA(ByVal VarName As String) As String
        Dim _RegKey As RegistryKey = Nothing
        Dim _getValue As String
        Try
            _RegKey = My.Computer.Registry.CurrentUser.OpenSubKey(_acadGeneralRegistryNameA)
            If Not IsNothing(_RegKey) Then
                _getValue = CStr(_RegKey.GetValue(VarName))
                _RegKey.Close()
                Return _getValue
            Else
                ErrMessage("環境変数 " & VarName & " を取得できません")
                Return Nothing
            End If
        Catch
            ErrMessage("環境変数 " & VarName & " を取得できません")
            Return Nothing
        Finally
        End Try
    End Function
End Class

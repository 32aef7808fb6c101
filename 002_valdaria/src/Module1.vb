' Prepares the AutoCAD environment for the add-in and draws beam-plan column and beam outlines.
' CheckAddMenu works out the install and per-user data folders through the shared AcadReg registry
' wrapper and, when both are known, has CopyDataFiles refresh stale data. It then registers
' support paths, copies plot styles and templates, seeds environment variables and loads the layer
' menu group. With its flag False it instead unloads the two menu groups. Option Compare Text
' makes the string "=" and "Like" tests in this file case-insensitive, including menu-group names
' and the roamable-folder prefix.
Option Compare Text

Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.PlottingServices
Imports System.IO
Imports adds
Imports IxveNia.SolneviaEditorInput

Public Module Module1

    ''' <summary>
    ''' System variable name read by SetLayers to get the current layer.
    ''' </summary>
    Public Const strCLyrName As String = "CLAYER"
    Friend Const strAppName As String = "AddMenu"
    ''' <summary>
    ''' Menu group whose toolbars are shown for new users and which is unloaded when CheckAddMenu is
    ''' called with False.
    ''' </summary>
    Friend Const strMenuGroupName As String = "ADDS"
    Friend Const strArchMenuGroupName As String = "ADDA"
    ''' <summary>
    ''' Layer menu group: loaded at most once per session by CheckAddMenu, and unloaded together
    ''' with strMenuGroupName.
    ''' </summary>
    Friend Const strMenuGroupName2 As String = "ADDLAYERS"

    Friend intViewPortNo As Integer
    Friend strVFLyrName1() As String
    Friend strVFLyrName2() As String
    Friend strVFLyrName3() As String
    Friend strVFLyrName4() As String
    Friend strVFLyrName5() As String
    Friend blnViewPorts As Boolean
    Friend ViewPorts As ArrayList

    ''' <summary>
    ''' Created once when the module initialises; every registry and environment read or write below
    ''' goes through this shared instance.
    ''' </summary>
    Private AcadReg As AcadRegistry = AcadRegistry.GetInstance()

    '2009.01.31 アドメニュー2009インストール改造
    Public Function CheckAddMenu(Optional ByVal Flg As Boolean = True) As Boolean

        ' Flg True runs the full setup and Flg False only unloads menu groups. The result is True
        ' when the Try block finishes; an Exit Function leaves the unassigned Boolean result,
        ' which is False.
        Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim acDoc As Autodesk.AutoCAD.Interop.AcadDocument = acadApp.ActiveDocument
        Dim acadMenuGroup As Autodesk.AutoCAD.Interop.AcadMenuGroup = Nothing
        Dim acadMenuGroups As Autodesk.AutoCAD.Interop.AcadMenuGroups = acadApp.MenuGroups
        ' Never set to True, so it is only returned, as False, after one of the Catch blocks has
        ' run.
        Dim ret As Boolean = False
        Try
            If Flg Then

                Dim strAddsPath As String = String.Empty
                Dim strAppData As String = String.Empty
                Dim cuixFile As String = String.Empty

                strAddsPath = AcadReg.AddsLocation
                strAppData = AcadReg.AddsAppData

                If Len(strAppData) = 0 Then
                    Dim appdatapath As String
                    appdatapath = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
                    Dim path As String
                    path = appdatapath.Substring(0, appdatapath.Length - (System.IO.Path.GetFileName(appdatapath).Length + 1))
                    path = path.Substring(0, path.Length - (System.IO.Path.GetFileName(path).Length + 1))
                    path = path.Substring(0, path.Length - (System.IO.Path.GetFileName(path).Length + 1))
                    ' The fixed subfolder ends in a backslash, which CopyDataFiles relies on
                    ' because it joins strings to this value with "&" rather than Path.Combine.
                    AcadReg.AddsAppData = path + "\TalvaTec\アドメニュー21\2010\"
                    ' Re-read from the registry, so later code uses whatever the wrapper actually
                    ' stored.
                    strAppData = AcadReg.AddsAppData
                End If

                ' Concatenating a literal means mnupath is never empty, so the blocks guarded by
                ' mnupath <> String.Empty always run.
                Dim mnupath As String = strAppData & "ToolPalette_Arch"
                Dim blnAddsArch As Boolean = True

                ' Data files are refreshed only when both folders are already known. On a run that
                ' first discovers the install folder, nothing is copied; the folder is only stored
                ' for the next run.
                If Len(strAddsPath) > 0 And Len(strAppData) > 0 Then
                    CopyDataFiles(strAddsPath, strAppData, blnAddsArch)
                ElseIf Len(strAddsPath) = 0 Then
                    ' Path.GetDirectoryName returns Nothing for a Nothing argument, so a failed
                    ' search reaches the IsNothing test instead of throwing.
                    strAddsPath = Path.GetDirectoryName(Tools.FindFile("add.ver"))
                    If IsNothing(strAddsPath) Then
                        SolneviaMessage.CriticalMessage("アドメニューをインストールした場所がみつかりません")
                        Exit Function
                    End If
                    ' Stored with a trailing backslash for the same "&" joins in CopyDataFiles;
                    ' the local strAddsPath keeps the form without it.
                    AcadReg.AddsLocation = strAddsPath & "\"
                ElseIf Len(strAppData) = 0 Then
                    SolneviaMessage.CriticalMessage("アドメニューのアプリケーションデータの場所がみつかりません")
                    Exit Function
                End If

                'AutoCADサポートパス　アドメニュー
                If Len(strAddsPath) > 0 And IsNothing(Tools.FindFile(Path.Combine(strAddsPath, "add.ver"))) Then
                    If Directory.Exists(strAddsPath) Then
                        Tools.AcadSupportPathAdd(Path.GetDirectoryName(Path.Combine(strAddsPath, "add.ver")))
                    End If
                End If

                'AutoCADサポートパス　アドメニュー
                If Len(strAppData) > 0 And IsNothing(Tools.FindFile(Path.Combine(strAppData, "adds.cuix"))) Then
                    If Directory.Exists(strAppData) Then
                        Tools.AcadSupportPathAdd(Path.GetDirectoryName(Path.Combine(strAppData, "adds.cuix")))
                    End If

                End If

                '.Acadのシステムディレクトリを確認
                Dim ss As String = Tools.Bs2S(Tools.AcadPath)
                If Not IsNothing(ss) Then
                    SolneviaMessage.AcadMessage("AutoCAD のシステムディレクトリは " & ss)
                Else
                    SolneviaMessage.ErrMessage("AutoCAD のシステムディレクトリが見つかりません")
                End If

                '.アドメニューのシステムディレクトリを確認
                Dim AddsDir As String
                ' Kept separately from ss because the LISP fallback below needs it after ss has
                ' been reused.
                AddsDir = Path.GetDirectoryName(Tools.FindFile("add.ver"))
                ss = AddsDir
                If Not IsNothing(ss) Then
                    SolneviaMessage.AcadMessage("アドメニュー のシステムディレクトリは " & ss)
                Else
                    SolneviaMessage.ErrMessage("アドメニュー のシステムディレクトリが見つかりません")
                End If

                ' If add.lsp is not found, the LISP subfolder of the install directory is added to
                ' the support path and the search is retried. When that subfolder does not exist
                ' either, no message is shown.
                ss = Path.GetDirectoryName(Tools.FindFile("add.lsp"))
                If Not IsNothing(ss) Then
                    SolneviaMessage.AcadMessage("アドメニュー プログラムのディレクトリは " & ss)
                ElseIf Not IsNothing(AddsDir) AndAlso Directory.Exists(System.IO.Path.Combine(AddsDir, "LISP")) Then
                    Tools.AcadSupportPathAdd(System.IO.Path.Combine(AddsDir, "LISP"))
                    ss = Path.GetDirectoryName(Tools.FindFile("add.lsp"))
                    If Not IsNothing(ss) Then
                        SolneviaMessage.AcadMessage("アドメニュー プログラムのディレクトリは " & ss)
                    Else
                        SolneviaMessage.ErrMessage("アドメニュー プログラムのディレクトリが見つかりません")
                    End If
                End If

                '.AutoCADサポートパス　アドメニュー　シンボル
                If Len(strAppData) > 0 And File.Exists(Path.Combine(strAppData, "ToolPalette_Adds\Symbols\symbols.lst")) Then
                    If Directory.Exists(strAppData) Then
                        Tools.AcadSupportPathAdd(Path.GetDirectoryName(Path.Combine(strAppData, "ToolPalette_Adds\Symbols\symbols.lst")))
                    End If
                End If

                '.AutoCADサポートパス 建築アドメニュー
                If mnupath <> String.Empty Then
                    If Len(strAppData) > 0 And File.Exists(Path.Combine(strAppData, "ToolPalette_Arch\dwg\dwg.lst")) = True Then
                        If Directory.Exists(strAppData) Then
                            Tools.AcadSupportPathAdd(Path.GetDirectoryName(Path.Combine(strAppData, "ToolPalette_Arch\dwg\dwg.lst")))
                        End If
                    End If

                    If Len(strAppData) > 0 And File.Exists(Path.Combine(strAppData, "ArchList\SampleList.dwg")) = True Then
                        If Directory.Exists(strAppData) Then
                            Tools.AcadSupportPathAdd(Path.GetDirectoryName(Path.Combine(strAppData, "ArchList\SampleList.dwg")))
                        End If
                    End If
                End If

                '.AutoCADサポートパス　LAND　「器具」
                If Len(strAppData) > 0 And File.Exists(Path.Combine(strAppData, "ToolPalette_Cnst\dwg\dwg.lst")) = True Then
                    If Directory.Exists(strAppData) Then
                        Tools.AcadSupportPathAdd(Path.GetDirectoryName(Path.Combine(strAppData, "ToolPalette_Cnst\dwg\dwg.lst")))
                    End If
                End If

                '.RoomableFolderの印刷スタイルをAutoCADの印刷スタイルとする
                Dim rfn As String = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.RoamableRootFolder
                Dim pss As String = Tools.AcadPrinterStyleSheetPath()
                Dim blnPss As Boolean = True
                ' Directory.CreateDirectory throws when it cannot create the folder. Such a
                ' failure goes to the outer generic Catch rather than the blnPss = False branch.
                If Not Directory.Exists(pss) Then
                    Directory.CreateDirectory(pss)
                    If Not Directory.Exists(pss) Then
                        blnPss = False
                        SolneviaMessage.ErrMessage("［印刷スタイル］フォルダの作成に失敗しました")
                    Else ''追加
                        SolneviaMessage.AcadMessage("［印刷スタイル］フォルダ '" & pss & "' を作成しました")

                    End If
                End If

                If blnPss = True Then
                    Dim fnsrc As String = Path.Combine(strAddsPath, "UserDataCache\Plot Styles\A1.ctb")
                    Dim fndst As String = Path.Combine(pss, "A1.ctb")
                    ' Each plot style is copied only when absent, so a user's edited copy is never
                    ' overwritten. A failed copy, such as a missing source, is reported and setup
                    ' continues.
                    If Not File.Exists(fndst) Then
                        Try
                            File.Copy(fnsrc, fndst)
                        Catch
                            SolneviaMessage.ErrMessage("A1.ctb のコピーができません")

                        End Try
                    End If

                    fnsrc = Path.Combine(strAddsPath, "UserDataCache\Plot Styles\A3.ctb")
                    fndst = Path.Combine(pss, "A3.ctb")
                    If Not File.Exists(fndst) Then
                        Try
                            File.Copy(fnsrc, fndst)
                        Catch
                            SolneviaMessage.ErrMessage("A3.ctb のコピーができません" & vbCrLf _
                                          & "AutoCAD の「印刷スタイル テーブル検索パス」の設定を確認してください")
                        End Try
                    End If
                End If

                ''.AutoCADの試作図面フォルダをアドメニュー21の試作フォルダとする
                Dim ss2 As String = Tools.AcadTemplateDwgPath
                Dim blnAdds As Boolean = True
                ' Same create-then-copy pattern as the plot styles, for the four drawing
                ' templates.
                If Not Directory.Exists(ss2) Then
                    Directory.CreateDirectory(ss2)
                    If Not Directory.Exists(ss2) Then
                        blnAdds = False
                        SolneviaMessage.ErrMessage("［テンプレート］フォルダの作成に失敗しました")
                    Else ''追加
                        SolneviaMessage.AcadMessage("［テンプレート］フォルダ '" & ss2 & "' を作成しました")
                    End If
                End If
                If blnAdds = True Then
                    Dim fnsrc As String = Path.Combine(strAddsPath, "UserDataCache\Template\adds.dwt")
                    Dim fndst As String = Path.Combine(ss2, "adds.dwt")
                    If Not File.Exists(fndst) Then
                        Try
                            File.Copy(fnsrc, fndst)
                        Catch
                            SolneviaMessage.ErrMessage("adds.dwt のコピーができません")
                        End Try
                    End If
                    fnsrc = Path.Combine(strAddsPath, "UserDataCache\Template\adds_A.dwt")
                    fndst = Path.Combine(ss2, "adds_A.dwt")
                    If Not File.Exists(fndst) Then
                        Try
                            File.Copy(fnsrc, fndst)
                        Catch
                            SolneviaMessage.ErrMessage("adds_A.dwt のコピーができません")
                        End Try
                    End If
                    fnsrc = Path.Combine(strAddsPath, "UserDataCache\Template\adds3D.dwt")
                    fndst = Path.Combine(ss2, "adds3D.dwt")
                    If Not File.Exists(fndst) Then
                        Try
                            File.Copy(fnsrc, fndst)
                        Catch
                            SolneviaMessage.ErrMessage("adds3D.dwt のコピーができません")
                        End Try
                    End If
                    fnsrc = Path.Combine(strAddsPath, "UserDataCache\Template\adds3D_A.dwt")
                    fndst = Path.Combine(ss2, "adds3D_A.dwt")
                    If Not File.Exists(fndst) Then
                        Try
                            File.Copy(fnsrc, fndst)
                        Catch
                            SolneviaMessage.ErrMessage("adds3D_A.dwt のコピーができません" & vbCrLf _
                                                   & "AutoCAD の「図面テンプレート ファイルの場所」の設定を確認してください")
                        End Try
                    End If
                End If
                '.AutoCAD 日本語リファレンス　サポートパス
                Dim acadversion As String = AcadReg.AcadCurVer2
                ' The help file is registered only when the current product key equals this exact
                ' value.
                If acadversion = "ACAD-8004:411" Then
                    Dim helppath As String = AcadReg.AcadLocation + "\Help\acad180.chm"
                    If IO.File.Exists(helppath) Then
                        Tools.AcadHelpFilePathSet(helppath)
                    End If
                End If

                '.アドメニューのGeneric Templateのパスを登録　初期起動時に使用　既存のメニューが起動
                AcadReg.SetEnv("LastTemplate", Path.Combine(ss2, "adds_A.dwt"))

                '.アドメニューのToolPalettePath=&AcadPathへ
                '.アドメニューのTPAcad, TPAdds, TPArch, TPCnst, AddaBを設定
                '.アドメニューのMoji, Sunpo, Kijunの設定
                Dim tpal As String = AcadReg.GetEnvA("ToolPalettePath")
                ' The prefix is 21 characters long and is compared case-insensitively. For
                ' example, "%RoamableRootFolder%\Support\ToolPalette" becomes
                ' "Support\ToolPalette", which is then combined with rfn. Any other value,
                ' including an absolute path, is replaced by the Support\ToolPalette default.
                If Mid(tpal, 1, 21) = "%RoamableRootFolder%\" Then
                    tpal = Mid(tpal, 22, Len(tpal) - 21)
                    AcadReg.SetEnv("TPAcad", Path.Combine(rfn, tpal))
                Else
                    AcadReg.SetEnv("TPAcad", Path.Combine(rfn, "Support\ToolPalette"))

                End If
                AcadReg.SetEnv("TPAdds", Path.Combine(strAppData, "ToolPalette_Adds"))

                If mnupath <> String.Empty Then
                    AcadReg.SetEnv("TPArch", Path.Combine(strAppData, "ToolPalette_Arch"))
                    ' The list has eleven entries, matching the loop bounds 0 To 10. Each entry
                    ' gets the same pair of settings, and they are rewritten on every setup run.
                    Dim drzlist() As String = {"D10", "D13", "D16", "D19", "D22", _
                                               "D25", "D29", "D32", "D35", "D38", "D41"}
                    For i As Integer = 0 To 10
                        AcadReg.SetEnvA("Adda_" & drzlist(i), "tekkin_B01")
                        AcadReg.SetEnvA("Adda_" & drzlist(i) & "_Size", "40")
                    Next
                End If
                AcadReg.SetEnv("TPCnst", Path.Combine(strAppData, "ToolPalette_Cnst"))

                ' MOJI and SUNPO are filled only when empty: first from the value read through
                ' GetEnvA, otherwise with their own name. Existing values are left alone.
                If AcadReg.GetEnv("MOJI") = "" Then
                    Dim Moji As String = AcadReg.GetEnvA("MOJI")
                    If Moji = "" Then
                        AcadReg.SetEnv("MOJI", "MOJI")
                    Else
                        AcadReg.SetEnv("MOJI", Moji)
                    End If
                End If

                If AcadReg.GetEnv("SUNPO") = "" Then
                    Dim Sunpo As String = AcadReg.GetEnvA("SUNPO")
                    If Sunpo = "" Then
                        AcadReg.SetEnv("SUNPO", "SUNPO")
                    Else
                        AcadReg.SetEnv("SUNPO", Sunpo)
                    End If
                End If

                ' KIJUN is read and written only through GetEnvA, unlike MOJI and SUNPO.
                If AcadReg.GetEnvA("KIJUN") = "" Then
                    AcadReg.SetEnvA("KIJUN", "KIJUN")
                End If

                'Acadの起動新規ファイルに使用するテンプレートが設定されているとアドメニューで上書きしない
                If Len(Tools.AcadQNewTemplateFile) = 0 Then
                    Tools.AcadQNewTemplateFile = Path.Combine(ss2, "adds_A.dwt")
                Else
                    AcadReg.SetEnv("LastTemplate", Tools.AcadQNewTemplateFile)
                End If

                ' Assigned on every setup run, whatever the user had set.
                SysVar.SysVarDouble("OsnapCoord") = 1

                ' AdMenuVersion 画層アドメニューを読込み
                Dim bMenuFound As Boolean = False
                Dim layerMenuGroup As Autodesk.AutoCAD.Interop.AcadMenuGroup
                '2010.03.05 既に読込まれているか調査
                For Each am As Autodesk.AutoCAD.Interop.AcadMenuGroup In acadMenuGroups
                    If am.Name Like strMenuGroupName2 Then
                        bMenuFound = True
                        Exit For
                    End If
                Next
                If Not bMenuFound Then
                    '2010.03.05 新規ユーザー用にパスを含める
                    cuixFile = Path.Combine(strAppData, "AddLayers.CUIx")
                    layerMenuGroup = acadMenuGroups.Load(cuixFile)
                End If

                'アドメニューの新規ユーザーの設定
                If AcadReg.GetEnvA("adds_Newuser") = "1" Then

                    'メニューバーを表示
                    If AcadReg.GetEnvA("adds_UseMenubar") = "1" Then
                        ' MENUBAR failures raise an AutoCAD runtime exception, which is swallowed
                        ' so the rest of the first-run setup still happens.
                        Try
                            SysVar.SysVarInteger("MENUBAR") = 1
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            'バージョンが違うと
                        End Try
                    End If
                    'ツールバーを表示
                    Dim ss4 As Autodesk.AutoCAD.Interop.AcadToolbars
                    If AcadReg.GetEnvA("adds_UseToolbar") = "1" Then
                        ' Item throws when the group or a named toolbar is absent, which sends
                        ' control to the outer Catch.
                        acadMenuGroup = acadMenuGroups.Item(strMenuGroupName)
                        ss4 = acadMenuGroup.Toolbars
                        ' Every toolbar in the group is hidden first, so only the eight listed
                        ' here stay visible.
                        For Each ss3 As Autodesk.AutoCAD.Interop.AcadToolbar In ss4
                            ss3.Visible = False
                        Next
                        ss4.Item("Adds_文字スタイル").Visible = True
                        ss4.Item("Adds_寸法スタイル").Visible = True
                        ss4.Item("Adds_表スタイル").Visible = True
                        ss4.Item("Adds_プロパティ").Visible = True
                        ss4.Item("Adds_標準").Visible = True
                        ss4.Item("Adds_作図").Visible = True
                        ss4.Item("Adds_編集").Visible = True
                        ss4.Item("Adds_画層管理").Visible = True
                        ' Depends on the layer menu group being loaded earlier in this method.
                        acadMenuGroups.Item(strMenuGroupName2).Toolbars.Item("Add_Layers").Visible = True
                    End If

                    Dim s As String = "アドメニュー"
                    Dim b As Boolean = (AcadReg.GetEnvA("adds_UseToolbar") = "1") And (AcadReg.GetEnvA("adds_UseMenubar") = "1")
                    ' Switches the current workspace to the add-in's named workspace.
                    SysVar.SysVarString("WSCURRENT") = s

                    AcadReg.SetEnvA("adds_Newuser", "0")
                End If

            Else

                ' AdMenuVersion 画層アドメニューもアンロード対象に加える
                For Each acadMenuGroup In acadMenuGroups
                    If acadMenuGroup.Name Like strMenuGroupName Or _
                    acadMenuGroup.Name Like strMenuGroupName2 Then
                        acadMenuGroup.Unload()
                    End If
                Next
            End If

            Return True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "メニューの設定ができません")
        Catch
            SolneviaMessage.ErrMessage("メニューの設定ができません")
        Finally
        End Try
        Return ret


    End Function

    ''' <summary>
    ''' Each block compares a marker file in the data folder with its counterpart in the install's
    ''' UserDataCache and copies the matching folders when the marker is missing or older. "Or"
    ''' evaluates both sides, and File.GetLastWriteTime does not throw for a missing file, so a
    ''' missing source marker never triggers a copy unless the destination marker is also absent.
    ''' Both path arguments must end with a separator because of the "&amp;" joins.
    ''' </summary>
    Friend Sub CopyDataFiles(ByVal strAddsLocation As String, ByVal strAddsAppData As String, _
                             ByVal blnAddsArch As Boolean)
        If Not File.Exists(Path.Combine(strAddsAppData, "Adds.dll")) _
        Or File.GetLastWriteTime(Path.Combine(strAddsAppData, "Adds.dll")) _
        < File.GetLastWriteTime(Path.Combine(strAddsLocation & "UserDataCache", "adds.dll")) Then
            ' The top level is refreshed only when Adds.dll is missing or older than the cached
            ' copy.
            CopyFiles(Path.Combine(strAddsLocation, "UserDataCache"), strAddsAppData)
        End If

        If Not File.Exists(Path.Combine(strAddsAppData & "Data", "UDEF.ID")) _
        Or File.GetLastWriteTime(Path.Combine(strAddsAppData & "Data", "UDEF.ID")) _
        < File.GetLastWriteTime(Path.Combine(strAddsLocation & "UserDataCache\Data", "UDEF.ID")) Then
            CopyFiles(Path.Combine(strAddsLocation, "UserDataCache\Data"), Path.Combine(strAddsAppData, "Data"))
        End If

        'アドメニューシンボルのコピー
        If Not File.Exists(Path.Combine(strAddsAppData & "ToolPalette_Adds\SYMBOLS", "SYMBOLS.LST")) _
        Or File.GetLastWriteTime(Path.Combine(strAddsAppData & "ToolPalette_Adds\SYMBOLS", "SYMBOLS.LST")) _
        < File.GetLastWriteTime(Path.Combine(strAddsLocation & "UserDataCache\ToolPalette_Adds\SYMBOLS", "SYMBOLS.LST")) Then

            ' CopyFiles is not recursive, so the parent folder and each subfolder are copied one
            ' by one.
            CopyFiles(Path.Combine(strAddsLocation, "UserDataCache\ToolPalette_Adds"), Path.Combine(strAddsAppData, "ToolPalette_Adds"))
            CopyFiles(Path.Combine(strAddsLocation, "UserDataCache\ToolPalette_Adds\SYMBOLS"), Path.Combine(strAddsAppData, "ToolPalette_Adds\SYMBOLS"))
            CopyFiles(Path.Combine(strAddsLocation, "UserDataCache\ToolPalette_Adds\Palettes"), Path.Combine(strAddsAppData, "ToolPalette_Adds\Palettes"))
            CopyFiles(Path.Combine(strAddsLocation, "UserDataCache\ToolPalette_Adds\Palettes\Images"), Path.Combine(strAddsAppData, "ToolPalette_Adds\Palettes\Images"))

        End If

        '建築アドメニュー
        If blnAddsArch Then

            ' Flag for the architectural palette set; blnAddsArch is True from the only shown
            ' caller.
            Dim flg_ As Boolean = False

            If Not File.Exists(Path.Combine(strAddsAppData & "ToolPalette_Arch\DWG", "dwg.LST")) _
            Or _
            File.GetLastWriteTime(Path.Combine(strAddsAppData & "ToolPalette_Arch\DWG", "dwg.LST")) _
            < File.GetLastWriteTime(Path.Combine(strAddsLocation & "UserDataCache\ToolPalette_Arch\DWG", "dwg.LST")) Then
                flg_ = True
            End If

            If flg_ Then

                CopyFiles(Path.Combine(strAddsLocation, "UserDataCache\ToolPalette_Arch"), Path.Combine(strAddsAppData, "ToolPalette_Arch"))
                CopyFiles(Path.Combine(strAddsLocation, "UserDataCache\ToolPalette_Arch\DWG"), Path.Combine(strAddsAppData, "ToolPalette_Arch\DWG"))
                CopyFiles(Path.Combine(strAddsLocation, "UserDataCache\ToolPalette_Arch\Palettes"), Path.Combine(strAddsAppData, "ToolPalette_Arch\Palettes"))
                CopyFiles(Path.Combine(strAddsLocation, "UserDataCache\ToolPalette_Arch\Palettes\Images"), Path.Combine(strAddsAppData, "ToolPalette_Arch\Palettes\Images"))

            End If

        End If

        'AdMenu LANDコピー
        Dim flg_land As Boolean = False

        ' Construction palette set, refreshed under the same marker rule using its own dwg.LST.
        If Not File.Exists(Path.Combine(strAddsAppData & "ToolPalette_Cnst\DWG", "dwg.LST")) _
        Or _
        File.GetLastWriteTime(Path.Combine(strAddsAppData & "ToolPalette_Cnst\DWG", "dwg.LST")) _
        < File.GetLastWriteTime(Path.Combine(strAddsLocation & "UserDataCache\ToolPalette_Cnst\DWG", "dwg.LST")) Then
            flg_land = True
        End If

        If flg_land Then

            CopyFiles(Path.Combine(strAddsLocation, "UserDataCache\ToolPalette_Cnst"), Path.Combine(strAddsAppData, "ToolPalette_Cnst"))
            CopyFiles(Path.Combine(strAddsLocation, "UserDataCache\ToolPalette_Cnst\DWG"), Path.Combine(strAddsAppData, "ToolPalette_Cnst\DWG"))
            CopyFiles(Path.Combine(strAddsLocation, "UserDataCache\ToolPalette_Cnst\Palettes"), Path.Combine(strAddsAppData, "ToolPalette_Cnst\Palettes"))
            CopyFiles(Path.Combine(strAddsLocation, "UserDataCache\ToolPalette_Cnst\Palettes\Images"), Path.Combine(strAddsAppData, "ToolPalette_Cnst\Palettes\Images"))

        End If
    End Sub

    ''' <summary>
    ''' Copies only the top-level files of SourcePath, overwriting existing ones. A missing source
    ''' folder does nothing and shows no message.
    ''' </summary>
    Friend Sub CopyFiles(ByVal SourcePath As String, ByVal DestPath As String)

        Dim fi As String()
        Dim fn As String

        Try
            If Directory.Exists(SourcePath) Then
                If Not Directory.Exists(DestPath) Then
                    Directory.CreateDirectory(DestPath)
                End If
                fi = Directory.GetFiles(SourcePath)
                For Each sFile As String In fi
                    fn = Path.Combine(DestPath, Path.GetFileName(sFile))
                    ' Only AutoCAD runtime exceptions are caught here; I/O exceptions from
                    ' File.Copy pass to the caller.
                    File.Copy(sFile, fn, True)
                Next

                SolneviaMessage.AcadMessage("""" & DestPath & """ にファイルをコピーしました")
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            SolneviaMessage.ErrMessage(ex, "error")
        End Try

    End Sub

    ''' <summary>
    ''' 寸法倍率値を取得
    ''' </summary>
    ''' <returns>寸法倍率値</returns>
    ''' <remarks></remarks>
    Public Function Dimscale_Set() As Double

        ' When dimensions are annotative, the scale is the reciprocal of the annotation scale
        ' value; for example, a value of 0.01 gives 100. Otherwise it is DIMSCALE. In a layout
        ' with paper space active the result is forced to 1. If an exception occurs before
        ' assignment, the message is shown and the function returns 0.
        Try

            If SysVar.SysVarInteger("Dimanno") = 1 Then
                Dimscale_Set = 1 / adds.Annotation.CannoScaleValue
            Else
                Dimscale_Set = SysVar.SysVarDouble("DIMSCALE")
            End If

            Select Case SysVar.SysVarInteger("TILEMODE")
                Case 0
                    If Tools.IsPaperSpace = True Then
                        Return 1
                    Else
                        Return Dimscale_Set
                    End If
                Case Else
                    Return Dimscale_Set
            End Select

        Catch
            SolneviaMessage.ErrMessage("尺度の取得、設定に失敗しました)")
        End Try

    End Function

    ''' <summary>Combo Box に画層コントロールに登録されている
    ''' レイヤー名を設定する
    ''' </summary>
    ''' <param name="ComboBox">Combo Box</param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Friend Function SetLayers(ByVal ComboBox As System.Windows.Forms.ComboBox) As Boolean

        ' Items are appended without clearing the box. If layer names cannot be listed, only the
        ' current layer is added; in both cases it becomes the shown text.
        SetLayers = False

        Try
            Dim sLayer As String
            sLayer = SysVar.SysVarString(strCLyrName)
            Dim strList As New ArrayList
            If Tools.getLayerNames(strList) = True Then
                For Each layerName As String In strList
                    ComboBox.Items.Add(layerName)
                Next
            Else
                ComboBox.Items.Add(sLayer)
            End If
            ComboBox.Text = sLayer
            SetLayers = True

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Function

#Region "梁伏図"

    Friend Function DrawingColumnR(ByVal CPnt As Point3d, ByVal dblX As Double, ByVal dblY As Double, _
                                   ByVal dblXL As Double, ByVal dblXR As Double, ByVal dblYU As Double, ByVal dblYD As Double, _
                                    ByVal LyrHashira As String, ByVal LyrHasen As String, ByVal blnHasen As Boolean) As ObjectIdCollection
        ' Starts with an empty collection, so the caller never gets Nothing, even if drawing fails
        ' part-way.
        DrawingColumnR = Nothing
        DrawingColumnR = New ObjectIdCollection

        Try
            Dim id As ObjectId = New ObjectId
            Dim pnt1 As Point3d, pnt2 As Point3d
            Dim pnt3 As Point3d, pnt4 As Point3d
            Dim PntColl As Point2dCollection = New Point2dCollection
            PntColl.Clear()

            ' Corners are worked out in the UCS around CPnt and then converted to WCS; the 2D
            ' polyline keeps only X and Y. With CPnt at the origin, dblX 600 and dblY 400, the
            ' corners are (-300,-200), (300,-200), (300,200) and (-300,200).
            pnt1 = Tools.UcsToWcs(New Point3d(CPnt.X - dblX / 2, CPnt.Y - dblY / 2, 0))
            pnt2 = Tools.UcsToWcs(New Point3d(CPnt.X + dblX / 2, CPnt.Y - dblY / 2, 0))
            pnt3 = Tools.UcsToWcs(New Point3d(CPnt.X + dblX / 2, CPnt.Y + dblY / 2, 0))
            pnt4 = Tools.UcsToWcs(New Point3d(CPnt.X - dblX / 2, CPnt.Y + dblY / 2, 0))
            PntColl.Add(New Point2d(pnt1.X, pnt1.Y))
            PntColl.Add(New Point2d(pnt2.X, pnt2.Y))
            PntColl.Add(New Point2d(pnt3.X, pnt3.Y))
            PntColl.Add(New Point2d(pnt4.X, pnt4.Y))

            id = IxveNia.SolneviaLibrary.SolneviaLibrary.SolneviaAddPolyline(PntColl, True, LyrHashira, Nothing, "", 1.0, LineWeight.ByLayer, False, 0, 1)
            DrawingColumnR.Add(id)

            If blnHasen Then

                ' The outer outline grows by dblXL on the left, dblXR on the right, dblYU at the
                ' top and dblYD at the bottom. With dblXL 100, its left edge is at -400.
                pnt1 = Tools.UcsToWcs(New Point3d(CPnt.X - (dblX / 2 + dblXL), CPnt.Y - (dblY / 2 + dblYD), 0))
                pnt2 = Tools.UcsToWcs(New Point3d(CPnt.X + (dblX / 2 + dblXR), CPnt.Y - (dblY / 2 + dblYD), 0))
                pnt3 = Tools.UcsToWcs(New Point3d(CPnt.X + (dblX / 2 + dblXR), CPnt.Y + (dblY / 2 + dblYU), 0))
                pnt4 = Tools.UcsToWcs(New Point3d(CPnt.X - (dblX / 2 + dblXL), CPnt.Y + (dblY / 2 + dblYU), 0))

                ' The inner outline's id is passed to Tools.EntLayer with LyrHasen before the
                ' outer outline is drawn on LyrHashira.
                Tools.EntLayer(id, LyrHasen)
                PntColl.Clear()
                PntColl.Add(New Point2d(pnt1.X, pnt1.Y))
                PntColl.Add(New Point2d(pnt2.X, pnt2.Y))
                PntColl.Add(New Point2d(pnt3.X, pnt3.Y))
                PntColl.Add(New Point2d(pnt4.X, pnt4.Y))

                Dim id2 As ObjectId
                id2 = IxveNia.SolneviaLibrary.SolneviaLibrary.SolneviaAddPolyline(PntColl, True, LyrHashira, Nothing, "", 1.0, LineWeight.ByLayer, False, 0, 1)
                ' Ids are returned inner outline first, then the outer outline when present.
                DrawingColumnR.Add(id2)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
            DrawingColumnR = DrawingColumnR
        End Try
    End Function

    Friend Function DrawingColumnC(ByVal CPnt As Point3d, ByVal dblX As Double, ByVal dblXL As Double, ByVal LyrHashira As String, ByVal LyrHasen As String, ByVal blnHasen As Boolean) As ObjectIdCollection
        DrawingColumnC = Nothing
        DrawingColumnC = New ObjectIdCollection

        Try
            Dim id As ObjectId = New ObjectId
            Dim id2 As ObjectId

            ' dblX is the diameter; the optional outer circle adds dblXL to the radius, so dblX
            ' 600 with dblXL 100 gives radii 300 and 400.
            id = IxveNia.SolneviaLibrary.SolneviaLibrary.SolneviaAddCircle(Tools.UcsToWcs(CPnt), dblX / 2, LyrHashira, Nothing, "", 1.0, LineWeight.ByLayer, False, 1)
            DrawingColumnC.Add(id)

            If blnHasen Then
                Tools.EntLayer(id, LyrHasen)
                id2 = IxveNia.SolneviaLibrary.SolneviaLibrary.SolneviaAddCircle(Tools.UcsToWcs(CPnt), dblX / 2 + dblXL, LyrHashira, Nothing, "", 1.0, LineWeight.ByLayer, False, 1)
                DrawingColumnC.Add(id2)
            End If


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
            DrawingColumnC = DrawingColumnC
        End Try

    End Function

    Friend Function DrawingBeam(ByVal CPnt As Point3d, ByVal dblW As Double, ByVal dblH As Double, _
                                ByVal dblSL As Double, ByVal dblSR As Double, _
                                ByVal dblSL1 As Double, _
                                ByVal dblSR1 As Double, _
                                ByVal LyrBeam As String, ByVal LyrHasen As String, ByVal blnSlab As Boolean) As ObjectIdCollection
        DrawingBeam = Nothing
        DrawingBeam = New ObjectIdCollection
        Dim id As ObjectId = New ObjectId
        Dim id2 As ObjectId = New ObjectId
        Dim blnflg As Boolean = False
        Try
            Dim pnt1 As Point3d, pnt2 As Point3d
            Dim pnt3 As Point3d, pnt4 As Point3d
            Dim PntColl As Point2dCollection = New Point2dCollection
            PntColl.Clear()

            ' The top of the beam is at CPnt.Y. The outline runs down the left face from -dblSL to
            ' -dblH, across the bottom and up the right face to -dblSR. With width 300, depth 600
            ' and slab depths of 150, the points are (-150,-150), (-150,-600), (150,-600) and
            ' (150,-150).
            pnt1 = Tools.UcsToWcs(New Point3d(CPnt.X - dblW / 2, CPnt.Y - dblSL, 0))
            pnt2 = Tools.UcsToWcs(New Point3d(CPnt.X - dblW / 2, CPnt.Y - dblH, 0))
            pnt3 = Tools.UcsToWcs(New Point3d(CPnt.X + dblW / 2, CPnt.Y - dblH, 0))
            pnt4 = Tools.UcsToWcs(New Point3d(CPnt.X + dblW / 2, CPnt.Y - dblSR, 0))
            PntColl.Add(New Point2d(pnt1.X, pnt1.Y))
            PntColl.Add(New Point2d(pnt2.X, pnt2.Y))
            PntColl.Add(New Point2d(pnt3.X, pnt3.Y))
            PntColl.Add(New Point2d(pnt4.X, pnt4.Y))

            ' When both slab depths are zero, the top corners meet at CPnt.Y and the polyline is
            ' closed into a rectangle, which also skips the slab lines below.
            If dblSL = 0 And dblSR = 0 Then
                blnflg = True
            End If

            id = IxveNia.SolneviaLibrary.SolneviaLibrary.SolneviaAddPolyline(PntColl, blnflg, LyrBeam, Nothing, "", 1.0, LineWeight.ByLayer, False, 0, 1)
            DrawingBeam.Add(id)


            If blnSlab And Not blnflg Then
                'スラブ位置
                If dblSR1 > 0 Then
                    ' pnt5 extends the right slab underside by dblSR1 at the depth of dblSR. Index
                    ' 4 is one past the four existing vertices 0 to 3 and is passed to
                    ' Tools.CreatePLine2 with the beam outline's id.
                    Dim pnt5 As Point3d = Tools.UcsToWcs(New Point3d(CPnt.X + (dblW / 2 + dblSR1), CPnt.Y - dblSR, CPnt.Z))
                    Tools.CreatePLine2(4, id, pnt5, 0)

                    PntColl.Clear()
                    ' The right face above the slab, from the beam top down to dblSR, is drawn on
                    ' LyrHasen.
                    pnt1 = Tools.UcsToWcs(New Point3d(CPnt.X + dblW / 2, CPnt.Y, 0))
                    pnt2 = Tools.UcsToWcs(New Point3d(CPnt.X + dblW / 2, CPnt.Y - dblSR, 0))
                    PntColl.Add(New Point2d(pnt1.X, pnt1.Y))
                    PntColl.Add(New Point2d(pnt2.X, pnt2.Y))

                    id2 = IxveNia.SolneviaLibrary.SolneviaLibrary.SolneviaAddPolyline(PntColl, False, LyrHasen, Nothing, "", 1.0, LineWeight.ByLayer, False, 0, 1)
                    DrawingBeam.Add(id2)
                End If

                If dblSL1 > 0 Then

                    Dim pnt5 As Point3d = Tools.UcsToWcs(New Point3d(CPnt.X - (dblW / 2 + dblSL1), CPnt.Y - dblSL, CPnt.Z))
                    ' Index 0 is the first vertex of the outline; pnt5 lies dblSL1 beyond the left
                    ' face at the depth of dblSL.
                    Tools.CreatePLine2(0, id, pnt5, 0)

                    PntColl.Clear()
                    pnt1 = Tools.UcsToWcs(New Point3d(CPnt.X - dblW / 2, CPnt.Y, 0))
                    pnt2 = Tools.UcsToWcs(New Point3d(CPnt.X - dblW / 2, CPnt.Y - dblSL, 0))
                    PntColl.Add(New Point2d(pnt1.X, pnt1.Y))
                    PntColl.Add(New Point2d(pnt2.X, pnt2.Y))

                    id2 = IxveNia.SolneviaLibrary.SolneviaLibrary.SolneviaAddPolyline(PntColl, False, LyrHasen, Nothing, "", 1.0, LineWeight.ByLayer, False, 0, 1)
                    DrawingBeam.Add(id2)
                End If

                PntColl.Clear()
                ' The top line spans the beam plus both slab extensions and is drawn on LyrBeam.
                ' It is drawn even when dblSL1 and dblSR1 are zero, and then covers only the beam
                ' width.
                pnt1 = Tools.UcsToWcs(New Point3d(CPnt.X - (dblW / 2 + dblSL1), CPnt.Y, 0))
                pnt2 = Tools.UcsToWcs(New Point3d(CPnt.X + (dblW / 2 + dblSR1), CPnt.Y, 0))
                PntColl.Add(New Point2d(pnt1.X, pnt1.Y))
                PntColl.Add(New Point2d(pnt2.X, pnt2.Y))

                id2 = IxveNia.SolneviaLibrary.SolneviaLibrary.SolneviaAddPolyline(PntColl, False, LyrBeam, Nothing, "", 1.0, LineWeight.ByLayer, False, 0, 1)
                ' Ids are returned in drawing order: the outline, then the right and left face
                ' lines when drawn, then the top line.
                DrawingBeam.Add(id2)

            End If


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
            DrawingBeam = DrawingBeam
        End Try
    End Function
#End Region

End Module

' Lets the user pick a steel section (H, pipe, equal or unequal angle, channel) from a per-tab XML
' catalog, edit its six parameters, add or delete catalog entries, and draw it in AutoCAD as a
' cross-section, side view, plan view, text label or multileader. Load fills the layer and style
' lists, resolves each tab's catalog path from stored environment values, and loads a catalog
' through DataFileChanged, which fills ComboBoxName; choosing a name runs NameChanged, which
' copies tags A to F into TextBoxP1 to TextBoxP6. OK validates the input, hides the form, runs the
' chosen drawing loop until the user cancels a prompt, stores the settings with SaveInputData and
' shows the form again. The loaded catalog lives in _XmlDoc, and add or delete edits it in memory
' before SaveSteelData writes it to the current tab's file. Option Compare Text makes every = and
' Select Case string test in this file case-insensitive, but String.Equals in FindSection stays
' exact.
Option Compare Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports IxveNia
Imports IxveNia.SolneviaEditorInput
Imports adds
Imports System.IO
Imports System.Xml
Imports Autodesk.AutoCAD


Public Class FrmSteel

#Region "宣言"
    ''' <summary>
    ''' Catalog document for the current tab, taken from the XMLadds singleton in DataFileChanged;
    ''' AddSteelData and ButtonDel_Click edit it in memory, and SaveSteelData writes it to disk.
    ''' </summary>
    Dim _XmlDoc As XmlDocument                     'XMLドキュメント
    ''' <summary>
    ''' Set from the singleton's RootXmlNode whenever a catalog loads or CheckName runs.
    ''' </summary>
    Dim _MainXmlNode As XmlNode                    '始点街区情報 XMLノード
    ''' <summary>
    ''' One shared loader instance from GetInstance; each LoadXMLfile call replaces the catalog it
    ''' holds.
    ''' </summary>
    Dim _XMLadds As XMLadds = XMLadds.GetInstance  'ADDS_XML読込クラス
    ''' <summary>
    ''' Path most recently passed to DataFileChanged, set even when that load then fails.
    ''' </summary>
    Dim _XmlFileName As String                     'XMLファイル名
    ''' <summary>
    ''' Shared settings store; GetEnvA and SetEnvA read and write the Steel* keys that carry the
    ''' user's choices from one session to the next.
    ''' </summary>
    Dim AcadReg As AcadRegistry = AcadRegistry.GetInstance
    ''' <summary>
    ''' Default catalog paths relative to AddsLocation; they are joined by plain concatenation, so
    ''' the result is a valid path only when AddsLocation ends in a separator.
    ''' </summary>
    Dim DataFNameH As String = "LISP\Catalog\H形鋼.xml"
    Dim DataFNameP As String = "LISP\Catalog\鋼管(STK).xml"
    Dim DataFNameL As String = "LISP\Catalog\山形鋼(等辺).xml"
    ''' <summary>
    ''' Unequal-leg angle catalog; it is reached only when RadioButtonL1 is not checked.
    ''' </summary>
    Dim DataFNameL2 As String = "LISP\Catalog\山形鋼(不等辺).xml"
    Dim DataFNameC As String = "LISP\Catalog\溝形鋼.xml"
    ''' <summary>
    ''' Filled from AcadReg.AddsLocation in Load and used again by RadioButtonL1_CheckedChanged; it
    ''' stays empty until Load runs.
    ''' </summary>
    Dim strAddsLocation As String = ""

#End Region
    
    '読込時
    Private Sub FrmSteel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Any exception in Load is swallowed, so one failing step skips every default set after
        ' it. For example, when the catalog gives no names, setting ComboBoxName.SelectedIndex to
        ' 0 throws, and the stored reference point, mode and layers are never applied.
        Try


            '画層リストをコンボボックスにセット
            Dim layers As ArrayList = Nothing
            ' getLayerNames fills the list and returns True on success; on failure only the
            ' current layer from CLAYER is offered, so each combo always has at least one entry.
            If adds.Tools.getLayerNames(layers) = True Then
                For Each layerName As String In layers
                    ComboBoxLyr.Items.Add(layerName)
                    ComboBoxLyr2.Items.Add(layerName)
                Next
            Else
                ComboBoxLyr.Items.Add(adds.SysVar.SysVarString("CLAYER"))
                ComboBoxLyr2.Items.Add(adds.SysVar.SysVarString("CLAYER"))
            End If
            ' The current layer is preselected here; a stored SteelLayer or SteelLayer2 value may
            ' replace it further down.
            ComboBoxLyr.Text = adds.SysVar.SysVarString("CLAYER")
            ComboBoxLyr2.Text = adds.SysVar.SysVarString("CLAYER")

            '文字スタイルリストをコンボボックスにセット
            Dim textStyles As ArrayList = Nothing
            ' Text styles and multileader styles below follow the same pattern as layers: the full
            ' list when it can be read, otherwise only the current style from TEXTSTYLE or
            ' CMLEADERSTYLE, and that current style is preselected.
            If adds.Tools.getTextStyleNames(textStyles) = True Then
                For Each styleName As String In textStyles
                    ComboBoxTxt.Items.Add(styleName)
                Next
            Else
                ComboBoxTxt.Items.Add(adds.SysVar.SysVarString("TEXTSTYLE"))
            End If
            ComboBoxTxt.Text = adds.SysVar.SysVarString("TEXTSTYLE")

            '引出線スタイルリストをコンボボックスにセット
            Dim mldrStyles As ArrayList = Nothing
            If adds.Tools.getMLeaderStyleNames(mldrStyles) = True Then
                For Each styleName As String In mldrStyles
                    ComboBoxLdr.Items.Add(styleName)
                Next
            Else
                ComboBoxLdr.Items.Add(adds.SysVar.SysVarString("CMLEADERSTYLE"))
            End If
            ComboBoxLdr.Text = adds.SysVar.SysVarString("CMLEADERSTYLE")

            'デフォルトのデータファイル名をセット
            Dim fname As String = String.Empty
            ' Prefix for the four default catalog paths below.
            strAddsLocation = AcadReg.AddsLocation
            'H形鋼
            fname = AcadReg.GetEnvA("SteelDname1")
            If IO.File.Exists(fname) Then
                TextBoxDfile1.Text = fname
            Else
                If fname <> String.Empty Then
                    TextBoxDfile1.Text = adds.Tools.FindFile(fname)
                Else
                    TextBoxDfile1.Text = strAddsLocation & DataFNameH
                End If
            End If
            '鋼管
            fname = AcadReg.GetEnvA("SteelDname2")
            If IO.File.Exists(fname) Then
                TextBoxDfile2.Text = fname
            Else
                If fname <> String.Empty Then
                    TextBoxDfile2.Text = adds.Tools.FindFile(fname)
                Else
                    TextBoxDfile2.Text = strAddsLocation & DataFNameP
                End If
            End If
            '山形鋼
            fname = AcadReg.GetEnvA("SteelDname3")
            If IO.File.Exists(fname) Then
                TextBoxDfile3.Text = fname
            Else
                If fname <> String.Empty Then
                    TextBoxDfile3.Text = adds.Tools.FindFile(fname)
                Else
                    TextBoxDfile3.Text = strAddsLocation & DataFNameL
                End If
            End If
            '溝形鋼
            fname = AcadReg.GetEnvA("SteelDname4")
            If IO.File.Exists(fname) Then
                TextBoxDfile4.Text = fname
            Else
                If fname <> String.Empty Then
                    TextBoxDfile4.Text = adds.Tools.FindFile(fname)
                Else
                    TextBoxDfile4.Text = strAddsLocation & DataFNameC
                End If
            End If

            '部材型鋼リストをコンボボックスにセット
            If TextBoxDfile1.Text <> String.Empty Then DataFileChanged(TextBoxDfile1.Text)

            ' The H picture is shown first; SelectedIndexChanged at the end of Load shows the
            ' picture for the selected tab and reloads that tab's catalog.
            PictureBox1.Image = My.Resources.SteelH


            'デフォルト部材名をセット
            Dim sName As String = String.Empty
            If sName <> String.Empty Then
                sName = AcadReg.GetEnvA("SteelName")
            End If
            '部材型鋼から選択
            ComboBoxName.SelectedIndex = 0
            If sName <> String.Empty Then ComboBoxName.Text = sName

            'デフォルト基準点をセット
            Dim sRP As String = String.Empty
            ' The reference point is stored as the radio button's name. Because of Option Compare
            ' Text the match ignores case, and an empty or unknown value leaves the designer's
            ' default button checked.
            sRP = AcadReg.GetEnvA("SteelPonit")
            Select Case sRP
                Case "RadioButtonTL"
                    RadioButtonTL.Checked = True
                Case "RadioButtonTC"
                    RadioButtonTC.Checked = True
                Case "RadioButtonTR"
                    RadioButtonTR.Checked = True
                Case "RadioButtonML"
                    RadioButtonML.Checked = True
                Case "RadioButtonMC"
                    RadioButtonMC.Checked = True
                Case "RadioButtonMR"
                    RadioButtonMR.Checked = True
                Case "RadioButtonBL"
                    RadioButtonBL.Checked = True
                Case "RadioButtonBC"
                    RadioButtonBC.Checked = True
                Case "RadioButtonBR"
                    RadioButtonBR.Checked = True
            End Select

            'デフォルト作図モードをセット
            Dim sTP As String = String.Empty
            ' Only the section, text and leader modes are ever stored by SaveInputData, so side
            ' and plan mode are never restored; an empty value keeps the designer default.
            sTP = AcadReg.GetEnvA("SteelType")
            If sTP <> String.Empty Then
                Select Case sTP
                    Case "TypeSec"
                        TypeSec.Checked = True
                    Case "TypeText"
                        TypeText.Checked = True
                    Case "TypeLeader"
                        TypeLeader.Checked = True
                End Select
            End If

            Dim envValue As String = String.Empty
            ' Stored layer names win over CLAYER; a stored name that is not in the list is still
            ' placed as the combo's text.
            envValue = AcadReg.GetEnvA("SteelLayer")
            If envValue <> String.Empty Then
                ComboBoxLyr.Text = envValue '画層
            End If
            envValue = AcadReg.GetEnvA("SteelLayer2")
            If envValue <> String.Empty Then
                ComboBoxLyr2.Text = envValue '隠れ画層
            End If

            ' Lays out the controls for the selected tab and loads that tab's catalog, which
            ' refills ComboBoxName and selects its first entry, so the parameter boxes end up
            ' showing that entry.
            Call SelectedIndexChanged()

        Catch ex As Exception
        End Try

    End Sub
    'OK
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

        ' The rotation is read only when drawing, so it is checked here and not on Save.
        If CheckInputData() = False Or Not IsNumeric(TextBoxRotate.Text) Then
            ' Or does not short-circuit, so CheckInputData runs every time and the rotation text
            ' is tested as well; any failure stops before the form is hidden.
            SolneviaMessage.CriticalMessage("パラメータは 0 より大きい数字を入れてください")
            Return
        End If

        ' Drawing needs a name for the text and leader modes, and the section modes read
        ' parameters that a name selection filled in.
        If ComboBoxName.Text = String.Empty Then
            SolneviaMessage.CriticalMessage("部材名を選択してください")
            Return
        End If
        ' The form is hidden so the user can pick points in the drawing; each drawing routine
        ' loops until a prompt is cancelled or fails, and only then returns here.
        Me.Hide()
        If TypeSec.Checked = True Then
            '断面図作図
            Call DrawingSteelSec()
        ElseIf TypeSide.Checked = True Then
            '側面図作図
            Call DrawingSteelSide()
        ElseIf TypePlan.Checked = True Then
            '平面図作図
            Call DrawingSteelPlan()
        ElseIf TypeText.Checked = True Then
            '部材名記入
            Call DrawingText()
        ElseIf TypeLeader.Checked = True Then
            '部材名引出
            Call DrawingLeader()
        End If
        ' Settings are stored after drawing ends, including when the user cancels the very first
        ' prompt.
        Call SaveInputData()

        ' The form comes back for the next drawing instead of closing.
        Me.Show()

    End Sub
    'キャンセル
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub
#Region "コントロール操作"

    'Tab変更
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Switching tabs relays out the picture overlay and loads that tab's catalog, which
        ' replaces the name list and the parameters.
        SelectedIndexChanged()
    End Sub
    '-------------------------------------------
    'Name: ButtonRef_Click
    'DESC: 参照ボタン押下
    '-------------------------------------------
    Private Sub ButtonRef1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRef1.Click
        ' All four browse buttons share SelectDataFile, which chooses the path box from the
        ' selected tab, so each button edits the path on its own tab.
        Call SelectDataFile()
    End Sub
    Private Sub ButtonRef2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRef2.Click
        Call SelectDataFile()
    End Sub
    Private Sub ButtonRef3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRef3.Click
        Call SelectDataFile()
    End Sub
    Private Sub ButtonRef4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRef4.Click
        Call SelectDataFile()
    End Sub
    ''' <summary>
    ''' Lets the user browse for a catalog file and loads it when the path actually changes.
    ''' </summary>
    Private Sub SelectDataFile()

        ' Tab index 0 to 3 selects the path box; the method relies on one of the four tabs being
        ' selected.
        Dim BoxDfile As System.Windows.Forms.TextBox = Nothing
        Select Case Me.TabControl1.SelectedIndex
            Case 0 : BoxDfile = TextBoxDfile1
            Case 1 : BoxDfile = TextBoxDfile2
            Case 2 : BoxDfile = TextBoxDfile3
            Case 3 : BoxDfile = TextBoxDfile4
        End Select
        ' The old path is kept so an unchanged choice does not reload the catalog and reset the
        ' name list.
        Dim sOldPath As String = BoxDfile.Text
        With Me.OpenFileDialog1
            .Filter = "データ (*.xml)|*.xml"
            .Title = "データファイルを選択"
            ' The dialog itself refuses names of files that do not exist.
            .CheckFileExists = True

            If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If Len(.FileName) = 0 Then
                    SolneviaMessage.CriticalMessage("データファイル名の取得に失敗しました。")
                    Exit Sub
                End If
                BoxDfile.Text = .FileName
            End If
        End With
        ' A cancelled dialog leaves the box at its old text and exits here too, since the text
        ' equals sOldPath.
        If BoxDfile.Text = sOldPath Or BoxDfile.Text = String.Empty Then
            Exit Sub
        End If
        ' Loading the new file clears and refills ComboBoxName and selects its first entry.
        DataFileChanged(BoxDfile.Text)

    End Sub
    'データファイル保存
    Private Sub ButtonSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSave1.Click
        ' CheckName compares with = under Option Compare Text, so a name that differs only in
        ' letter case from an existing entry counts as a duplicate. The duplicate test runs before
        ' the numeric test.
        If CheckName() = True Then
            SolneviaMessage.CriticalMessage("部材名が重複しています。")
            Exit Sub
        End If
        If CheckInputData() = False Then
            SolneviaMessage.CriticalMessage("パラメータは 0 より大きい数字を入れてください")
            Exit Sub
        End If

        ' Validation has passed, so the entry is appended and the file is rewritten.
        Call AddSteelData()
    End Sub
    'データ追加
    Private Sub AddSteelData()

        ' Builds one Section element in a scratch document, imports it into _XmlDoc, adds the name
        ' to the list, then saves the file.
        Dim sName As String = ComboBoxName.Text

        Using TempXml As New XMLadds2

            Dim XmlDoc As XmlDocument = TempXml.XmlDoc
            ' Section becomes the root of the scratch document, which is why the path /Section
            ' finds it when the element is imported.
            Dim XmlElem As XmlElement = XmlDoc.CreateElement("Section")
            XmlDoc.AppendChild(XmlElem)

            'タグ作成
            Dim XmlEleme As XmlElement
            Dim sectionsNode As XmlNode
            Dim sTag() As String
            XmlEleme = XmlDoc.CreateElement("Name")
            XmlEleme.AppendChild(XmlDoc.CreateTextNode(sName))
            XmlElem.AppendChild(XmlEleme)

            ' Tags A to F take TextBoxP1 to TextBoxP6 in order, the same mapping NameChanged reads
            ' back; for example, TextBoxP3 holding "10" is written as <C>10</C>.
            sTag = New String() {"A", "B", "C", "D", "E", "F"}
            For i As Integer = 0 To sTag.Length - 1
                XmlEleme = XmlDoc.CreateElement(sTag(i))
                Select Case i
                    Case 0 : XmlEleme.AppendChild(XmlDoc.CreateTextNode(TextBoxP1.Text))
                    Case 1 : XmlEleme.AppendChild(XmlDoc.CreateTextNode(TextBoxP2.Text))
                    Case 2 : XmlEleme.AppendChild(XmlDoc.CreateTextNode(TextBoxP3.Text))
                    Case 3 : XmlEleme.AppendChild(XmlDoc.CreateTextNode(TextBoxP4.Text))
                    Case 4 : XmlEleme.AppendChild(XmlDoc.CreateTextNode(TextBoxP5.Text))
                    Case 5 : XmlEleme.AppendChild(XmlDoc.CreateTextNode(TextBoxP6.Text))
                End Select
                XmlElem.AppendChild(XmlEleme)
            Next

            ' These tags are written with empty text; this form neither fills nor reads them.
            sTag = New String() {"W", "Az", "Ax", "Ay", "Ix", "Iy", "J"}
            For i As Integer = 0 To sTag.Length - 1
                XmlEleme = XmlDoc.CreateElement(sTag(i))
                XmlEleme.AppendChild(XmlDoc.CreateTextNode(""))
                XmlElem.AppendChild(XmlEleme)
            Next

            ' //Sections takes the first Sections element in the catalog. ImportNode with deep set
            ' to True copies the Section and its children into _XmlDoc, which is needed because a
            ' node from another document cannot be appended directly.
            sectionsNode = _XmlDoc.SelectSingleNode("//Sections")
            sectionsNode.AppendChild(_XmlDoc.ImportNode(XmlDoc.SelectSingleNode("/Section"), True))

        End Using

        ' The new name goes to the end of the list unsorted, and the current selection does not
        ' change.
        ComboBoxName.Items.Add(ComboBoxName.Text)

        ' Writes the whole catalog to the file in the current tab's path box.
        Call SaveSteelData()
    End Sub
    'データ削除
    Private Sub ButtonDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDel1.Click
        Dim sName As String = ComboBoxName.Text
        ' Nothing changes unless the user answers Yes.
        Dim Result As MsgBoxResult = MsgBox("部材名：" & sName & vbCrLf & "を削除します", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, Nothing)
        If Result = MsgBoxResult.Yes Then
            ' The name is compared as text with each Name, so it may hold any character. Only the
            ' first matching Section is removed; a name that is not in the catalog removes nothing.
            Dim XmlNode As XmlNode = FindSection(sName)
            If XmlNode Is Nothing Then Exit Sub
            ' Removes the Section from the in-memory catalog; the file changes only at
            ' SaveSteelData.
            XmlNode.ParentNode.RemoveChild(XmlNode)

            'コンボボックス
            ComboBoxName.Items.Remove(sName)
            ' Items.Remove just above drops the first list entry equal to the name; the combo's
            ' text can still show the deleted name.
            Call SaveSteelData()
        End If
    End Sub
    'ファイル保存
    Private Sub SaveSteelData()

        ' The target is the current tab's path box, not _XmlFileName; because a tab change reloads
        ' that box's file, the two refer to the same catalog.
        Dim sDName As String = String.Empty
        Select Case Me.TabControl1.SelectedIndex
            Case 0 : sDName = Me.TextBoxDfile1.Text
            Case 1 : sDName = Me.TextBoxDfile2.Text
            Case 2 : sDName = Me.TextBoxDfile3.Text
            Case 3 : sDName = Me.TextBoxDfile4.Text
        End Select
        '保存
        _XmlDoc.Save(sDName)

    End Sub
    '鋼材変更
    Private Sub ComboBoxName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxName.SelectedIndexChanged
        ' The selected text goes to NameChanged, which fills the parameter boxes when the name is
        ' found.
        NameChanged(ComboBoxName.Text)
    End Sub

    '画層チェックボックス変更
    Private Sub CheckBoxLyr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxLyr.CheckedChanged
        ' When checked, the layer is fixed to the drawing's current layer at the moment of
        ' checking and the combo is locked; unchecking unlocks it but keeps that text.
        If CheckBoxLyr.Checked = True Then
            Dim CLayer As String = adds.SysVar.SysVarString("CLAYER")
            ComboBoxLyr.Text = CLayer
            ComboBoxLyr.Enabled = False
        Else
            ComboBoxLyr.Enabled = True
        End If
    End Sub
    '-------------------------------------------
    'Name: TextBoxP*_TextChanged
    'DESC: パラメータ変更
    '-------------------------------------------
    Private Sub TextBoxP1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxP1.TextChanged
        ' Each parameter box is copied into the matching TextBox1 to TextBox6, which
        ' SelectedIndexChanged positions for each tab's picture so the figure shows the current
        ' values.
        TextBox1.Text = TextBoxP1.Text
    End Sub
    Private Sub TextBoxP2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxP2.TextChanged
        TextBox2.Text = TextBoxP2.Text
    End Sub
    Private Sub TextBoxP3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxP3.TextChanged
        TextBox3.Text = TextBoxP3.Text
    End Sub
    Private Sub TextBoxP4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxP4.TextChanged
        TextBox4.Text = TextBoxP4.Text
    End Sub
    Private Sub TextBoxP5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxP5.TextChanged
        TextBox5.Text = TextBoxP5.Text
    End Sub
    Private Sub TextBoxP6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxP6.TextChanged
        TextBox6.Text = TextBoxP6.Text
    End Sub
    '作図モードチェンジ
    Private Sub TypeSec_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeSec.CheckedChanged
        ' All five mode buttons share ChangeType. It runs for the button turning off as well as
        ' the one turning on, and its result depends only on which button is checked at the end.
        ChangeType()
    End Sub
    Private Sub TypeSide_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeSide.CheckedChanged
        ChangeType()
    End Sub
    Private Sub TypePlan_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypePlan.CheckedChanged
        ChangeType()
    End Sub
    Private Sub TypeText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeText.CheckedChanged
        ChangeType()
    End Sub
    Private Sub TypeLeader_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeLeader.CheckedChanged
        ChangeType()
    End Sub

#End Region
    '山形鋼タイプ変更
    Private Sub RadioButtonL1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonL1.CheckedChanged

        ' Choosing between equal and unequal legs always sets the default path under AddsLocation,
        ' replacing any stored or browsed path for the angle tab.
        If RadioButtonL1.Checked = True Then
            TextBoxDfile3.Text = strAddsLocation & DataFNameL
        Else
            TextBoxDfile3.Text = strAddsLocation & DataFNameL2
        End If
        ' Loading the new angle catalog resets the name list and the parameters to its first
        ' entry.
        If TextBoxDfile1.Text <> String.Empty Then DataFileChanged(TextBoxDfile3.Text)
    End Sub
#Region "チェック"
    '部材名重複チェック
    Private Function CheckName() As Boolean

        ' True means the name is already in the catalog.
        Dim bChk As Boolean = False

        Dim sName As String = ComboBoxName.Text

        Try
            ' The root node reference is refreshed here as well as in DataFileChanged.
            _MainXmlNode = _XMLadds.RootXmlNode

            Dim xNodeList As XmlNodeList
            Dim xNode As XmlNode
            Dim xElement As XmlElement

            'パラーメタ読込
            xNodeList = _XmlDoc.SelectNodes("Sections/Section")
            ' The relative path Sections/Section, evaluated from the document node, finds only
            ' Section children of a root Sections element.
            For Each xNode In xNodeList
                xElement = CType(xNode, XmlElement)
                ' Each Section needs a Name child. With Option Compare Text, "h-100" matches
                ' "H-100" here, while FindSection needs an exact match.
                If xElement.GetElementsByTagName("Name")(0).InnerText = sName Then
                    bChk = True
                    Exit For
                End If
            Next

        Catch ex As Exception
            ' A read error shows the message and returns False; the loop had already exited on the
            ' first match, so bChk is False at that point.
            SolneviaMessage.ErrMessage(ex, "部材名チェックに失敗しました")
        End Try

        Return bChk

    End Function
    '入力チェック
    Private Function CheckInputData() As Boolean

        ' Starts as True, becomes False only through the range checks, and any non-numeric box
        ' returns False at once.
        Dim bChk As Boolean = True

        Dim Index As Integer = Me.TabControl1.SelectedIndex

        ' Each parameter box the tab's section reads must hold a number: H P1-P5, pipe P1-P2,
        ' angle P1-P5, channel P1-P6. The angle and channel take 0 where they have no rounding.
        Dim Boxes() As System.Windows.Forms.TextBox = {TextBoxP1, TextBoxP2, TextBoxP3, TextBoxP4, TextBoxP5, TextBoxP6}
        ' The array gives the last box index to test for each tab; for example, the channel tab
        ' (Index 3) reads 5, so all six boxes are tested.
        For i As Integer = 0 To New Integer() {4, 1, 4, 5}(Index)
            ' Returning at the first non-numeric box means the CDbl calls below only see boxes
            ' already known to hold numbers.
            If Not IsNumeric(Boxes(i).Text) Then Return False
        Next

        'H形鋼
        If Index = 0 Then
            ' Only the H and pipe tabs are range-checked.
            If CDbl(TextBoxP1.Text) <= 0 Or CDbl(TextBoxP2.Text) <= 0 Or CDbl(TextBoxP3.Text) <= 0 Or CDbl(TextBoxP4.Text) <= 0 Then bChk = False
        End If
        '鋼管
        If Index = 1 Then
            ' The pipe's outer size and wall are both required to be positive; no relation between
            ' them is tested.
            If CDbl(TextBoxP1.Text) <= 0 Or CDbl(TextBoxP2.Text) <= 0 Then bChk = False
        End If
        Return bChk
    End Function
#End Region

#Region "作図"
    '鋼材断面作図
    Private Sub DrawingSteelSec()

        ' Each pass asks for a base point and draws one section for the selected tab; the loop
        ' ends only when the point prompt fails or is cancelled, and the error message is shown in
        ' that case too.
        Dim BPnt3d As New Point3d(0, 0, 0)
        While True
            If SolneviaPrompt.GetPoint("基準点を指示", BPnt3d) = False Then
                SolneviaMessage.ErrMessage("基準点の取得に失敗しました。")
                Exit While
            End If

            Dim lyrname As String = Me.ComboBoxLyr.Text
            Dim index As Integer = Me.TabControl1.SelectedIndex
            Dim A, B, C, D, E, F As Double
            Dim txtlayer As String
            Dim IDList As ObjectId()
            Dim cpline As ObjectId
            Dim Pnts As Point2dCollection
            Dim tPnt As Point3d
            Dim ctr As ObjectId
            Dim TargetPnt As Point3d = New Point3d

            ' H tab mapping, by how the points use them: F is overall height, E is flange width, C
            ' is web thickness, D is flange thickness and A is the fillet radius (0 for sharp
            ' corners). The outline is built with its bottom center on the picked point.
            If index = 0 Then
                '部材断面作図(H形鋼)
                F = CDbl(TextBoxP1.Text)
                E = CDbl(TextBoxP2.Text)
                C = CDbl(TextBoxP3.Text)
                D = CDbl(TextBoxP4.Text)
                A = CDbl(TextBoxP5.Text)
                Pnts = New Point2dCollection
                Pnts.Add(New Point2d(BPnt3d.X, BPnt3d.Y))
                ' Vertices run left along the bottom flange, up the left web face, across the top
                ' and down the right side. For example, F=200, E=100, C=5.5, D=8, A=0 gives (0,0),
                ' (-50,0), (-50,8), (-2.75,8), (-2.75,100), (-2.75,192) and so on: 16 vertices, or
                ' 21 when A>0.
                Pnts.Add(New Point2d(BPnt3d.X - E / 2.0, BPnt3d.Y))
                Pnts.Add(New Point2d(BPnt3d.X - E / 2.0, BPnt3d.Y + D))
                If A = 0 Then
                    Pnts.Add(New Point2d(BPnt3d.X - C / 2.0, BPnt3d.Y + D))
                    Pnts.Add(New Point2d(BPnt3d.X - C / 2.0, BPnt3d.Y + F / 2.0))
                    Pnts.Add(New Point2d(BPnt3d.X - C / 2.0, BPnt3d.Y + F - D))
                Else
                    Pnts.Add(New Point2d(BPnt3d.X - C / 2.0 - A, BPnt3d.Y + D))
                    Pnts.Add(New Point2d(BPnt3d.X - C / 2.0, BPnt3d.Y + D + A))
                    Pnts.Add(New Point2d(BPnt3d.X - C / 2.0, BPnt3d.Y + F / 2.0))
                    Pnts.Add(New Point2d(BPnt3d.X - C / 2.0, BPnt3d.Y + F - D - A))
                    Pnts.Add(New Point2d(BPnt3d.X - C / 2.0 - A, BPnt3d.Y + F - D))
                End If
                Pnts.Add(New Point2d(BPnt3d.X - E / 2.0, BPnt3d.Y + F - D))
                Pnts.Add(New Point2d(BPnt3d.X - E / 2.0, BPnt3d.Y + F))
                Pnts.Add(New Point2d(BPnt3d.X, BPnt3d.Y + F))
                Pnts.Add(New Point2d(BPnt3d.X + E / 2.0, BPnt3d.Y + F))
                Pnts.Add(New Point2d(BPnt3d.X + E / 2.0, BPnt3d.Y + F - D))
                If A = 0 Then
                    Pnts.Add(New Point2d(BPnt3d.X + C / 2.0, BPnt3d.Y + F - D))
                    Pnts.Add(New Point2d(BPnt3d.X + C / 2.0, BPnt3d.Y + F / 2.0))
                    Pnts.Add(New Point2d(BPnt3d.X + C / 2.0, BPnt3d.Y + D))
                Else
                    Pnts.Add(New Point2d(BPnt3d.X + C / 2.0 + A, BPnt3d.Y + F - D))
                    Pnts.Add(New Point2d(BPnt3d.X + C / 2.0, BPnt3d.Y + F - D - A))
                    Pnts.Add(New Point2d(BPnt3d.X + C / 2.0, BPnt3d.Y + F / 2.0))
                    Pnts.Add(New Point2d(BPnt3d.X + C / 2.0, BPnt3d.Y + D + A))
                    Pnts.Add(New Point2d(BPnt3d.X + C / 2.0 + A, BPnt3d.Y + D))
                End If
                Pnts.Add(New Point2d(BPnt3d.X + E / 2.0, BPnt3d.Y + D))
                Pnts.Add(New Point2d(BPnt3d.X + E / 2.0, BPnt3d.Y))

                ' GetTargetPoint finds the chosen reference point on the E by F box whose bottom
                ' center is the pick. Moving the shape from that point to the pick puts the chosen
                ' point on the pick; for example, TL with E=100 and F=200 picked at (0,0) gives
                ' (-50,200) and a shift of (50,-200).
                TargetPnt = Me.GetTargetPoint(BPnt3d, E, F)
                cpline = New ObjectId()
                If A > 0 Then
                    Dim DblColl As DoubleCollection = New DoubleCollection()
                    ' A bulge of tan(π/8) makes the segment a quarter circle (bulge is tan of a
                    ' quarter of the arc angle). The 21 entries match the 21 vertices, and indices
                    ' 3, 6, 13 and 16 are the four segments that join the web to the flanges, each
                    ' of radius A.
                    Dim setRad As Double = Math.Tan(Math.PI / 8)
                    For count As Integer = 0 To 20
                        If count = 3 Or count = 6 Or count = 13 Or count = 16 Then
                            DblColl.Add(setRad)
                        Else
                            DblColl.Add(0)
                        End If
                    Next
                    cpline = SolneviaLibrary.SolneviaLibrary.SolneviaAddPolyline(Pnts, DblColl, True, lyrname, Nothing, "", 1, LineWeight.ByLayer, False, 0, 1)
                Else
                    cpline = SolneviaLibrary.SolneviaLibrary.SolneviaAddPolyline(Pnts, True, lyrname, Nothing, "", 1, LineWeight.ByLayer, False, 0, 1)
                End If

                tPnt = New Point3d(BPnt3d.X, BPnt3d.Y + F / 2.0, BPnt3d.Z)
                ' A point entity on Defpoints, whose contents do not plot, marks the web center at
                ' half the height; it is moved, rotated and grouped with the outline.
                txtlayer = "Defpoints"
                adds.Tools.GetLayer(txtlayer, 7)
                ctr = SolneviaLibrary.SolneviaLibrary.SolneviaAddPoint(tPnt, txtlayer, Nothing, False, 1)
                adds.Tools.EntMove(cpline, TargetPnt, BPnt3d)
                adds.Tools.EntMove(ctr, TargetPnt, BPnt3d)
                ' The angle in degrees becomes radians (90 gives π/2), and the rotation is about
                ' the picked point after the move, so the chosen reference point stays on the
                ' pick.
                Dim angle As Double = CDbl(TextBoxRotate.Text)
                If angle <> 0 Then
                    adds.Tools.EntRotate(cpline, BPnt3d, angle / 180 * Math.PI)
                    adds.Tools.EntRotate(ctr, BPnt3d, angle / 180 * Math.PI)
                End If
                ' The array has two elements (upper bound 1): the outline and the center point,
                ' joined into one group.
                IDList = New ObjectId(1) {cpline, ctr}
                adds.Tools.CreateGroup(IDList, "", True)
            End If

            If index = 1 Then
                '部材断面作図(鋼管)
                Dim O, I As Double
                Dim CirO, CirI As ObjectId
                O = CDbl(TextBoxP1.Text)
                I = CDbl(TextBoxP2.Text)
                If RadioButtonMC.Checked = True Then
                    TargetPnt = BPnt3d
                Else
                    ' GetTargetPoint assumes the shape sits on the pick, but the circles are
                    ' centered on it, so Y drops by O/2. For example, O=100 with TL gives
                    ' (-50,100) and then (-50,50), the top-left of the circle's bounding box.
                    TargetPnt = Me.GetTargetPoint(BPnt3d, O, O)
                    TargetPnt = New Point3d(TargetPnt.X, TargetPnt.Y - O / 2.0, TargetPnt.Z)
                End If
                CirO = SolneviaLibrary.SolneviaLibrary.SolneviaAddCircle(BPnt3d, O / 2.0, lyrname, Nothing, "", 1, LineWeight.ByLayer, False, 1)
                CirI = SolneviaLibrary.SolneviaLibrary.SolneviaAddCircle(BPnt3d, O / 2.0 - I, lyrname, Nothing, "", 1, LineWeight.ByLayer, False, 1)
                adds.Tools.EntMove(CirO, TargetPnt, BPnt3d)
                adds.Tools.EntMove(CirI, TargetPnt, BPnt3d)

            End If

            ' Angle mapping: A is the vertical leg, E the horizontal leg, D the thickness, B the
            ' inner fillet radius and C the toe radius. The outer corner sits on the pick, with
            ' the legs along +X and +Y.
            If index = 2 Then
                '部材断面作図(山形鋼)
                Dim LineObj As ObjectId
                A = CDbl(TextBoxP1.Text)
                E = CDbl(TextBoxP2.Text)
                D = CDbl(TextBoxP3.Text)
                B = CDbl(TextBoxP4.Text)
                C = CDbl(TextBoxP5.Text)
                Pnts = New Point2dCollection
                Pnts.Add(New Point2d(BPnt3d.X, BPnt3d.Y))
                Pnts.Add(New Point2d(BPnt3d.X + E, BPnt3d.Y))
                If C = 0 Then
                    Pnts.Add(New Point2d(BPnt3d.X + E, BPnt3d.Y + D))
                Else
                    Pnts.Add(New Point2d(BPnt3d.X + E, BPnt3d.Y + (D - C)))
                    Pnts.Add(New Point2d(BPnt3d.X + (E - C), BPnt3d.Y + D))
                End If
                If B = 0 Then
                    Pnts.Add(New Point2d(BPnt3d.X + D, BPnt3d.Y + D))
                Else
                    Pnts.Add(New Point2d(BPnt3d.X + (D + B), BPnt3d.Y + D))
                    Pnts.Add(New Point2d(BPnt3d.X + D, BPnt3d.Y + (D + B)))
                End If
                If C = 0 Then
                    Pnts.Add(New Point2d(BPnt3d.X + D, BPnt3d.Y + A))
                Else
                    Pnts.Add(New Point2d(BPnt3d.X + D, BPnt3d.Y + (A - C)))
                    Pnts.Add(New Point2d(BPnt3d.X + (D - C), BPnt3d.Y + A))
                End If
                Pnts.Add(New Point2d(BPnt3d.X, BPnt3d.Y + A))
                ' With BL the pick is the outer corner already. Otherwise GetTargetPoint treats
                ' the pick as the bottom center, so X moves by E/2; for example, TR with E=A=65
                ' gives (32.5,65) and then (65,65), the top-right of the bounding box.
                If RadioButtonBL.Checked = True Then
                    TargetPnt = BPnt3d
                Else
                    TargetPnt = Me.GetTargetPoint(BPnt3d, E, A)
                    TargetPnt = New Point3d(TargetPnt.X + E / 2.0, TargetPnt.Y, TargetPnt.Z)
                End If
                LineObj = New ObjectId()
                If B > 0 Or C > 0 Then
                    Dim DblColl As DoubleCollection = New DoubleCollection()
                    Dim setRad As Double = Math.Tan(Math.PI / 8)
                    Dim meancount As Integer = 0
                    Dim SetRad2 As Double = 1
                    If B > 0 Then
                        ' meancount is the last vertex index: 8 with both roundings (9 vertices),
                        ' 6 with only the fillet B (7 vertices), 7 with only the toe C (8
                        ' vertices).
                        If C > 0 Then meancount = 8 Else meancount = 6
                    Else
                        meancount = 7
                    End If

                    For count As Integer = 0 To meancount
                        Dim flag As Boolean = False
                        SetRad2 = 1
                        Select Case meancount
                            Case 8
                                ' With both roundings, the toe arcs are at 2 and 6, and the fillet
                                ' at 4 is negative so it curves clockwise into the corner between
                                ' the legs.
                                If count = 2 Or count = 4 Or count = 6 Then flag = True
                                If count = 4 Then SetRad2 = -1
                            Case 7
                                If count = 2 Or count = 5 Then flag = True
                            Case 6
                                ' With only the fillet, the single arc at 3 runs from (D+B,D) to
                                ' (D,D+B) and is negative.
                                If count = 3 Then flag = True : SetRad2 = -1
                        End Select
                        If flag Then
                            DblColl.Add(setRad * SetRad2)
                        Else
                            DblColl.Add(0)
                        End If
                    Next
                    LineObj = SolneviaLibrary.SolneviaLibrary.SolneviaAddPolyline(Pnts, DblColl, True, lyrname, Nothing, "", 1, LineWeight.ByLayer, False, 0, 1)
                Else
                    LineObj = SolneviaLibrary.SolneviaLibrary.SolneviaAddPolyline(Pnts, True, lyrname, Nothing, "", 1, LineWeight.ByLayer, False, 0, 1)
                End If
                adds.Tools.EntMove(LineObj, TargetPnt, BPnt3d)
                Dim angle As Double = CDbl(TextBoxRotate.Text)
                If angle <> 0 Then
                    adds.Tools.EntRotate(LineObj, BPnt3d, angle / 180 * Math.PI)
                End If
            End If

            ' Channel mapping: A is height, B is flange width, D is web thickness, C is flange
            ' thickness, E is the fillet radius and F is the toe radius. The web lies along the
            ' left edge from the pick, and the flanges open toward +X.
            If index = 3 Then
                '部材断面作図(溝形鋼)
                Dim LineObj As ObjectId
                A = CDbl(TextBoxP1.Text)
                B = CDbl(TextBoxP2.Text)
                D = CDbl(TextBoxP3.Text)
                C = CDbl(TextBoxP4.Text)
                E = CDbl(TextBoxP5.Text)
                F = CDbl(TextBoxP6.Text)
                ' a1 is tan 5° (π/36), the slope of the flange's inner face. vp is the rise over
                ' half the inner flange width; for example, B=75 and D=6.5 give 34.25×0.0875 ≈
                ' 3.0, so the flange is C+vp thick at the web and C-vp at the toe.
                Dim a1 As Double = Math.Sin(Math.PI / 36) / Math.Cos(Math.PI / 36)
                Dim vp As Double = (B - D) / 2.0 * a1
                ' Fillet E and toe F each get a horizontal offset E(1-sin5°), a vertical offset
                ' E(1-sin5°)/cos5° and its 5° rise; for example, E=8 gives a2 ≈ 7.30, c2 ≈ 7.33
                ' and vp2 ≈ 0.64. These locate the ends of each arc on the sloped face.
                Dim a2 As Double = E - (E * Math.Sin(Math.PI / 36))
                Dim c2 As Double = E * (1 - Math.Sin(Math.PI / 36)) / Math.Cos(Math.PI / 36)
                Dim vp2 As Double = E * (1 - Math.Sin(Math.PI / 36)) / Math.Cos(Math.PI / 36) * a1
                Dim a3 As Double = F - (F * Math.Sin(Math.PI / 36))
                Dim c3 As Double = F * (1 - Math.Sin(Math.PI / 36)) / Math.Cos(Math.PI / 36)
                Dim vp3 As Double = F * (1 - Math.Sin(Math.PI / 36)) / Math.Cos(Math.PI / 36) * a1
                Pnts = New Point2dCollection
                Pnts.Add(New Point2d(BPnt3d.X, BPnt3d.Y))
                Pnts.Add(New Point2d(BPnt3d.X + B, BPnt3d.Y))
                If F = 0 Then
                    Pnts.Add(New Point2d(BPnt3d.X + B, BPnt3d.Y + C - vp))
                Else
                    Pnts.Add(New Point2d(BPnt3d.X + B, BPnt3d.Y + C - (vp + c3)))
                    Pnts.Add(New Point2d(BPnt3d.X + B - a3, BPnt3d.Y + C - (vp - vp3)))
                End If
                If E = 0 Then
                    Pnts.Add(New Point2d(BPnt3d.X + D, BPnt3d.Y + C + vp))
                    Pnts.Add(New Point2d(BPnt3d.X + D, BPnt3d.Y + A - (C + vp)))
                Else
                    Pnts.Add(New Point2d(BPnt3d.X + D + a2, BPnt3d.Y + C + vp - vp2))
                    Pnts.Add(New Point2d(BPnt3d.X + D, BPnt3d.Y + C + vp + c2))
                    Pnts.Add(New Point2d(BPnt3d.X + D, BPnt3d.Y + A - (C + vp + c2)))
                    Pnts.Add(New Point2d(BPnt3d.X + D + a2, BPnt3d.Y + A - (C + vp - vp2)))
                End If
                If F = 0 Then
                    Pnts.Add(New Point2d(BPnt3d.X + B, BPnt3d.Y + A - (C - vp)))
                Else
                    Pnts.Add(New Point2d(BPnt3d.X + B - a3, BPnt3d.Y + A - (C - (vp - vp3))))
                    Pnts.Add(New Point2d(BPnt3d.X + B, BPnt3d.Y + A - (C - (vp + c3))))
                End If
                Pnts.Add(New Point2d(BPnt3d.X + B, BPnt3d.Y + A))
                Pnts.Add(New Point2d(BPnt3d.X, BPnt3d.Y + A))
                ' Placement works as for the angle: BL keeps the pick as the bottom-left corner,
                ' and any other choice shifts GetTargetPoint's result by B/2.
                If RadioButtonBL.Checked = True Then
                    TargetPnt = BPnt3d
                Else
                    TargetPnt = Me.GetTargetPoint(BPnt3d, B, A)
                    TargetPnt = New Point3d(TargetPnt.X + B / 2.0, TargetPnt.Y, TargetPnt.Z)
                End If
                LineObj = New ObjectId()
                If E > 0 Or F > 0 Then
                    Dim DblColl As DoubleCollection = New DoubleCollection()
                    ' One bulge value serves every channel arc, and the sign of SetRad2 gives the
                    ' direction.
                    Dim setRad As Double = Math.Tan(0.370882466048795)
                    Dim meancount As Integer = 0
                    Dim SetRad2 As Double = 1
                    If E > 0 Then
                        ' meancount is the last vertex index: 11 with both roundings (12
                        ' vertices), and 9 with either one alone (10 vertices).
                        If F > 0 Then meancount = 11 Else meancount = 9
                    Else
                        meancount = 9
                    End If

                    For count As Integer = 0 To meancount
                        Dim flag As Boolean = False
                        SetRad2 = 1
                        Select Case meancount
                            Case 11
                                ' With both roundings, the toe arcs are at 2 and 8 and the fillets
                                ' at 4 and 6 are negative; with only E the fillets sit at 3 and 5,
                                ' and with only F the toes sit at 2 and 6.
                                If count = 2 Or count = 4 Or count = 6 Or count = 8 Then flag = True
                                If count = 4 Or count = 6 Then SetRad2 = -1
                            Case 9
                                If E > 0 Then
                                    If count = 3 Or count = 5 Then flag = True : SetRad2 = -1
                                Else
                                    If count = 2 Or count = 6 Then flag = True
                                End If
                        End Select
                        If flag Then
                            DblColl.Add(setRad * SetRad2)
                        Else
                            DblColl.Add(0)
                        End If
                    Next
                    LineObj = SolneviaLibrary.SolneviaLibrary.SolneviaAddPolyline(Pnts, DblColl, True, lyrname, Nothing, "", 1, LineWeight.ByLayer, False, 0, 1)
                Else
                    LineObj = SolneviaLibrary.SolneviaLibrary.SolneviaAddPolyline(Pnts, True, lyrname, Nothing, "", 1, LineWeight.ByLayer, False, 0, 1)
                End If
                adds.Tools.EntMove(LineObj, TargetPnt, BPnt3d)
                ' The rotation is about the pick after the move, as in the other sections.
                Dim angle As Double = CDbl(TextBoxRotate.Text)
                If angle <> 0 Then
                    adds.Tools.EntRotate(LineObj, BPnt3d, angle / 180 * Math.PI)
                End If
            End If
        End While

    End Sub
    '基準点位置の取得
    Private Function GetTargetPoint(ByVal BPnt3d As Point3d, ByVal Width As Double, ByVal Height As Double) As Point3d
        ' Returns the chosen reference point of a Width by Height box whose bottom center is
        ' BPnt3d; for example, W=100, H=200 with MR gives (X+50, Y+100). When none of the nine
        ' buttons is checked, the result is the origin.
        Dim Pnt3d As New Point3d
        Dim tPnt As New Point3d
        If RadioButtonTL.Checked = True Then
            '左上
            tPnt = New Point3d(BPnt3d.X - Width / 2.0, BPnt3d.Y + Height, BPnt3d.Z)
        ElseIf RadioButtonTC.Checked = True Then
            '上中
            tPnt = New Point3d(BPnt3d.X, BPnt3d.Y + Height, BPnt3d.Z)
        ElseIf RadioButtonTR.Checked = True Then
            '右上
            tPnt = New Point3d(BPnt3d.X + Width / 2.0, BPnt3d.Y + Height, BPnt3d.Z)
        ElseIf RadioButtonML.Checked = True Then
            '左中
            tPnt = New Point3d(BPnt3d.X - Width / 2.0, BPnt3d.Y + Height / 2.0, BPnt3d.Z)
        ElseIf RadioButtonMC.Checked = True Then
            '中央
            tPnt = New Point3d(BPnt3d.X, BPnt3d.Y + Height / 2.0, BPnt3d.Z)
        ElseIf RadioButtonMR.Checked = True Then
            '右中
            tPnt = New Point3d(BPnt3d.X + Width / 2.0, BPnt3d.Y + Height / 2.0, BPnt3d.Z)
        ElseIf RadioButtonBL.Checked = True Then
            '左下
            tPnt = New Point3d(BPnt3d.X - Width / 2.0, BPnt3d.Y, BPnt3d.Z)
        ElseIf RadioButtonBC.Checked = True Then
            '中下
            tPnt = BPnt3d
        ElseIf RadioButtonBR.Checked = True Then
            '右下
            tPnt = New Point3d(BPnt3d.X + Width / 2.0, BPnt3d.Y, BPnt3d.Z)
        End If
        Pnt3d = tPnt
        Return Pnt3d

    End Function
    '鋼材側面図作図
    Private Sub DrawingSteelSide()
        Try
            Dim Layer, LayerH As String
            Dim Index As Integer = Me.TabControl1.SelectedIndex
            ' The side view takes P1 as its total height: the H height, the pipe's outer diameter,
            ' the angle's A or the channel's A.
            Dim viewRad As Double = CDbl(TextBoxP1.Text)
            Layer = Me.ComboBoxLyr.Text
            LayerH = Me.ComboBoxLyr2.Text

            Dim Pnt As Point3d
            Dim TargetPnt As Point3d
            Dim Line As ObjectId
            Dim rad As Double
            Dim ObjL As ObjectIdCollection
            Dim Pnt1, Pnt2 As Point3d
            Dim ObjLine As ObjectId


            ' Each pass asks for a start and an end point and draws one member; a failed prompt
            ' returns, and the empty Catch ends the method silently on any other error.
            While (1)
                Pnt1 = New Point3d : Pnt = New Point3d
                If SolneviaPrompt.GetPoint("始点を指示", Pnt1) = False Then
                    SolneviaMessage.ErrMessage("始点の取得に失敗しました。")
                    Return
                End If
                If SolneviaPrompt.GetPointRubberBandArea("終点を指示", Pnt1, Pnt) = False Then
                    SolneviaMessage.ErrMessage("終点の取得に失敗しました。")
                    Return
                End If
                ' Vector2d.Angle gives 0 to 2π counterclockwise from +X; for example, start (0,0)
                ' and end (0,100) give π/2.
                Dim vec As New Vector2d((Pnt.X - Pnt1.X), (Pnt.Y - Pnt1.Y))
                rad = vec.Angle

                ' The lines are drawn horizontally at the picked length and rotated afterwards, so
                ' every Y offset below ends up perpendicular to the member.
                Pnt2 = New Point3d(Pnt1.X + (Pnt1.DistanceTo(Pnt)), Pnt1.Y, Pnt1.Z)

                ObjL = New ObjectIdCollection
                Line = SolneviaLibrary.SolneviaLibrary.SolneviaAddLine(Pnt1, Pnt2, Layer, Nothing, "", 1, LineWeight.ByLayer, False, 1)
                ObjL.Add(Line)

                ' The copy at viewRad is the top edge, on the main layer like the base line.
                TargetPnt = New Point3d(Pnt1.X, Pnt1.Y + viewRad, Pnt1.Z)
                ObjLine = adds.Tools.EntCopy(Line, Pnt1, TargetPnt)
                ObjL.Add(ObjLine)

                Dim viewRadU, viewRadL, viewRadH As Double
                Select Case Index
                    ' H: the flange inner faces at viewRad-P4 and P4 stay on the main layer; for
                    ' example, F=200 and D=8 give lines at 0, 8, 192 and 200.
                    Case 0
                        '始点下H
                        viewRadL = CDbl(TextBoxP4.Text)

                        TargetPnt = New Point3d(Pnt1.X, Pnt1.Y + (viewRad - viewRadL), Pnt1.Z)
                        ObjLine = adds.Tools.EntCopy(Line, Pnt1, TargetPnt)
                        ObjL.Add(ObjLine)

                        TargetPnt = New Point3d(Pnt1.X, Pnt1.Y + viewRadL, Pnt1.Z)
                        ObjLine = adds.Tools.EntCopy(Line, Pnt1, TargetPnt)
                        ObjL.Add(ObjLine)
                    ' Pipe uses its wall P2 and channel its flange thickness P4; both inner lines
                    ' go to the hidden-line layer. For example, O=100 and I=5 give 0 and 100 on
                    ' Layer, and 5 and 95 on LayerH.
                    Case 1, 3
                        '始点上H
                        viewRadU = CDbl(TextBoxP2.Text)
                        If Index = 3 Then viewRadU = CDbl(TextBoxP4.Text)

                        TargetPnt = New Point3d(Pnt1.X, Pnt1.Y + (viewRad - viewRadU), Pnt1.Z)
                        ObjLine = adds.Tools.EntCopy(Line, Pnt1, TargetPnt)
                        adds.Tools.EntLayer(ObjLine, LayerH)
                        ObjL.Add(ObjLine)

                        TargetPnt = New Point3d(Pnt1.X, Pnt1.Y + viewRadU, Pnt1.Z)
                        ObjLine = adds.Tools.EntCopy(Line, Pnt1, TargetPnt)
                        adds.Tools.EntLayer(ObjLine, LayerH)
                        ObjL.Add(ObjLine)

                    ' Angle: one hidden line at the thickness P3.
                    Case 2
                        '両H
                        viewRadH = CDbl(TextBoxP3.Text)

                        TargetPnt = New Point3d(Pnt1.X, Pnt1.Y + viewRadH, Pnt1.Z)
                        ObjLine = adds.Tools.EntCopy(Line, Pnt1, TargetPnt)
                        adds.Tools.EntLayer(ObjLine, LayerH)
                        ObjL.Add(ObjLine)
                End Select

                ' In the side view only the row of the reference button counts: the top row moves
                ' everything down by viewRad, the middle row by half, and the bottom row leaves it
                ' in place.
                Pnt = Pnt1
                Dim TarPnt As New Point3d()
                If RadioButtonTL.Checked = True Or RadioButtonTC.Checked = True Or RadioButtonTR.Checked = True Then
                    TarPnt = New Point3d(Pnt.X, Pnt.Y + viewRad, Pnt.Z)
                ElseIf RadioButtonML.Checked = True Or RadioButtonMC.Checked = True Or RadioButtonMR.Checked = True Then
                    TarPnt = New Point3d(Pnt.X, Pnt.Y + viewRad / 2.0, Pnt.Z)
                ElseIf RadioButtonBL.Checked = True Or RadioButtonBC.Checked = True Or RadioButtonBR.Checked = True Then
                    TarPnt = Pnt
                End If

                For Each ObjLC As ObjectId In ObjL
                    Dim ObjLine2 As ObjectId = CType(ObjLC, ObjectId)
                    adds.Tools.EntMove(ObjLine2, TarPnt, Pnt)  '基準点に合わせて移動
                Next

                ' Rotation about the start point comes after the move, so the chosen edge stays on
                ' the start point.
                If rad <> 0 Then
                    For Each ObjLC As ObjectId In ObjL
                        Dim ObjLine2 As ObjectId = CType(ObjLC, ObjectId)
                        adds.Tools.EntRotate(ObjLine2, Pnt1, rad)
                    Next
                End If
            End While

        Catch ex As Exception

        End Try
    End Sub
    '鋼材平面図作図
    Private Sub DrawingSteelPlan()
        Try
            Dim Layer, LayerH As String
            Dim Index As Integer = Me.TabControl1.SelectedIndex
            Layer = Me.ComboBoxLyr.Text
            LayerH = Me.ComboBoxLyr2.Text

            ' The plan view uses the width: P2 for H, angle and channel, and P1 for the pipe.
            Dim viewRad As Double = CDbl(TextBoxP2.Text)
            If Index = 1 Then viewRad = CDbl(TextBoxP1.Text)

            Dim Pnt As Point3d
            Dim TargetPnt As Point3d
            Dim Line As ObjectId
            Dim rad As Double
            Dim ObjL As ObjectIdCollection
            Dim Pnt1, Pnt2 As Point3d
            Dim ObjLine As ObjectId

            While (1)
                Pnt1 = New Point3d : Pnt = New Point3d
                If SolneviaPrompt.GetPoint("始点を指示", Pnt1) = False Then
                    SolneviaMessage.ErrMessage("始点の取得に失敗しました。")
                    Return
                End If
                If SolneviaPrompt.GetPointRubberBandArea("終点を指示", Pnt1, Pnt) = False Then
                    SolneviaMessage.ErrMessage("終点の取得に失敗しました。")
                    Return
                End If
                Dim vec As New Vector2d((Pnt.X - Pnt1.X), (Pnt.Y - Pnt1.Y))
                rad = vec.Angle

                Pnt2 = New Point3d(Pnt1.X + (Pnt1.DistanceTo(Pnt)), Pnt1.Y, Pnt1.Z)

                ObjL = New ObjectIdCollection
                Line = SolneviaLibrary.SolneviaLibrary.SolneviaAddLine(Pnt1, Pnt2, Layer, Nothing, "", 1, LineWeight.ByLayer, False, 1)
                ObjL.Add(Line)

                TargetPnt = New Point3d(Pnt1.X, Pnt1.Y + viewRad, Pnt1.Z)
                ObjLine = adds.Tools.EntCopy(Line, Pnt1, TargetPnt)
                ObjL.Add(ObjLine)

                Dim viewRadU, viewRadL, viewRadH As Double
                Select Case Index
                    ' H: the web faces are centered in the width; for example, E=100 and C=5.5
                    ' give hidden lines at 47.25 and 52.75.
                    Case 0
                        '始点上H
                        viewRadU = CDbl(TextBoxP3.Text)
                        TargetPnt = New Point3d(Pnt1.X, Pnt1.Y + (viewRad - viewRadU) / 2.0, Pnt1.Z)
                        ObjLine = adds.Tools.EntCopy(Line, Pnt1, TargetPnt)
                        adds.Tools.EntLayer(ObjLine, LayerH)
                        ObjL.Add(ObjLine)

                        TargetPnt = New Point3d(Pnt1.X, Pnt1.Y + (viewRad / 2.0 + viewRadU / 2.0), Pnt1.Z)
                        ObjLine = adds.Tools.EntCopy(Line, Pnt1, TargetPnt)
                        adds.Tools.EntLayer(ObjLine, LayerH)
                        ObjL.Add(ObjLine)
                    ' Pipe: hidden lines at the wall P2 from each edge.
                    Case 1
                        '始点下H
                        viewRadL = CDbl(TextBoxP2.Text)
                        TargetPnt = New Point3d(Pnt1.X, Pnt1.Y + (viewRad - viewRadL), Pnt1.Z)
                        ObjLine = adds.Tools.EntCopy(Line, Pnt1, TargetPnt)
                        adds.Tools.EntLayer(ObjLine, LayerH)
                        ObjL.Add(ObjLine)

                        TargetPnt = New Point3d(Pnt1.X, Pnt1.Y + viewRadL, Pnt1.Z)
                        ObjLine = adds.Tools.EntCopy(Line, Pnt1, TargetPnt)
                        adds.Tools.EntLayer(ObjLine, LayerH)
                        ObjL.Add(ObjLine)
                    ' Angle and channel: one hidden line at P3, the thickness of the angle or the
                    ' channel's web.
                    Case 2, 3
                        '両H
                        viewRadH = CDbl(TextBoxP3.Text)

                        TargetPnt = New Point3d(Pnt1.X, Pnt1.Y + viewRadH, Pnt1.Z)
                        ObjLine = adds.Tools.EntCopy(Line, Pnt1, TargetPnt)
                        adds.Tools.EntLayer(ObjLine, LayerH)
                        ObjL.Add(ObjLine)
                End Select

                Pnt = Pnt1
                Dim TarPnt As New Point3d()
                ' In the plan view only the column of the reference button counts, since the width
                ' lies along the local Y: left moves by the full width, center by half, and right
                ' not at all.
                If RadioButtonTL.Checked = True Or RadioButtonML.Checked = True Or RadioButtonBL.Checked = True Then
                    TarPnt = New Point3d(Pnt.X, Pnt.Y + viewRad, Pnt.Z)
                ElseIf RadioButtonTC.Checked = True Or RadioButtonMC.Checked = True Or RadioButtonBC.Checked = True Then
                    TarPnt = New Point3d(Pnt.X, Pnt.Y + viewRad / 2.0, Pnt.Z)
                ElseIf RadioButtonTR.Checked = True Or RadioButtonMR.Checked = True Or RadioButtonBR.Checked = True Then
                    TarPnt = Pnt
                End If

                For Each ObjLC As ObjectId In ObjL
                    Dim ObjLine2 As ObjectId = CType(ObjLC, ObjectId)
                    adds.Tools.EntMove(ObjLine2, TarPnt, Pnt)  '基準点に合わせて移動
                Next

                If rad <> 0 Then
                    For Each ObjLC As ObjectId In ObjL
                        Dim ObjLine2 As ObjectId = CType(ObjLC, ObjectId)
                        adds.Tools.EntRotate(ObjLine2, Pnt1, rad)
                    Next
                End If
            End While

        Catch ex As Exception

        End Try
    End Sub
    '部材名記入
    Private Sub DrawingText()
        ' Places the member name as text, repeating until either prompt is cancelled.
        Dim MyText As String = ComboBoxName.Text
        Dim txtLayer As String = ComboBoxLyr.Text
        Dim Style As String = ComboBoxTxt.Text
        Dim Pnt(1) As Point3d


        Pnt(0) = New Point3d
        Pnt(1) = New Point3d
        ' Text is made annotative only when DIMANNO is 1.
        Dim annotative As AnnotativeStates = AnnotativeStates.NotApplicable
        If adds.SysVar.SysVarInteger("Dimanno") = 1 Then
            annotative = AnnotativeStates.True
        End If

        While 1
            If SolneviaPrompt.GetPoint("文字列の始点を指定", Pnt(0)) = False Then
                SolneviaMessage.AcadMessage("文字列の始点が指定されませんでした")
                Exit While
            End If

            If SolneviaPrompt.GetPointRubberBandArea("文字列の角度を指定", Pnt(0), Pnt(1)) = False Then
                SolneviaMessage.AcadMessage("文字列の角度が指定されませんでした")
                Exit While
            End If
            Dim Vec As New Vector2d(Pnt(1).X - Pnt(0).X, Pnt(1).Y - Pnt(0).Y)
            Dim Angle As Double = Vec.Angle
            ' The second point only sets the angle, from the start point toward it.
            SolneviaLibrary.SolneviaLibrary.SolneviaAddText(Pnt(0), MyText, 0, Angle, txtLayer, Style, TextVerticalMode.TextBase, TextHorizontalMode.TextLeft, Nothing, annotative, False, LineWeight.ByLayer, Nothing, 1)
        End While
    End Sub
    '部材名引出
    Private Sub DrawingLeader()
        Dim MyText As String = ComboBoxName.Text
        Dim txtLayer As String = ComboBoxLyr.Text
        Dim Style As String = ComboBoxLdr.Text
        Dim Color As Autodesk.AutoCAD.Colors.Color = Nothing

        ' The leader text takes the color of the chosen multileader style when that style is
        ' found; otherwise Color stays Nothing.
        Dim ldrStyle As MLeaderStyle = adds.Tools.getMLeaderStyle2(Style)
        If ldrStyle IsNot Nothing Then Color = ldrStyle.TextColor

        Dim annotative As Boolean = False
        If adds.SysVar.SysVarInteger("Dimanno") = 1 Then
            annotative = True
        End If

        While 1
            ' Each jig places one leader; a null id, returned when the user cancels, ends the
            ' loop.
            Dim objid As ObjectId = adds.Tools.CreateMLeaderJig(MyText, Style, 0, txtLayer, Nothing, Color, "", 1, LineWeight.ByLayer, annotative, adds.Tools.IsPaperSpace())
            If objid.IsNull Then Exit While
        End While

    End Sub
#End Region

#Region "状態変更"
    ''' <summary>
    ''' Resets the overlay to the H layout first, then adjusts it for the selected tab, so switching
    ''' between any two tabs always gives the same layout.
    ''' </summary>
    Private Sub SelectedIndexChanged()
        Dim Layer As String = String.Empty
        Me.TextBoxP3.Visible = True
        Me.TextBoxP4.Visible = True
        Me.TextBoxP5.Visible = True
        Me.TextBoxP6.Visible = True
        Me.TextBox3.Visible = True
        Me.TextBox4.Visible = True
        Me.TextBox5.Visible = True
        Me.TextBox6.Visible = False
        Me.LabelRotate1.Visible = True
        Me.LabelRotate2.Visible = True
        Me.TextBoxRotate.Visible = True

        ' Positions are tuned to each tab's picture so the mirrored values sit beside the
        ' dimensions they show.
        Me.TextBox1.Location = New Point(280, 70)
        Me.TextBox2.Location = New Point(184, 173)
        Me.TextBox2.Size = New Size(56, 19)
        Me.TextBox3.Location = New Point(193, 146)
        Me.TextBox4.Location = New Point(275, 36)
        Me.TextBox5.Location = New Point(235, 45)
        Me.RadioButtonTL.Location = New Point(146, 15)
        Me.RadioButtonML.Location = New Point(146, 70)
        Me.RadioButtonBL.Location = New Point(146, 127)
        Me.RadioButtonTR.Location = New Point(258, 15)
        Me.RadioButtonMR.Location = New Point(258, 70)
        Me.RadioButtonBR.Location = New Point(258, 127)
        Me.ComboBoxName.Size = New Size(305, 20)

        Select Case Me.TabControl1.SelectedIndex
            Case 0
                'H形鋼
                PictureBox1.Image = My.Resources.SteelH
                ' Layer receives the tab's catalog path, which is loaded at the end.
                Layer = TextBoxDfile1.Text

            Case 1
                'STK
                PictureBox1.Image = My.Resources.SteelP
                Layer = TextBoxDfile2.Text
                ' Pipe uses only P1 and P2, and its section is never rotated, so the other boxes
                ' and the rotation controls are hidden.
                Me.TextBoxP3.Visible = False
                Me.TextBoxP4.Visible = False
                Me.TextBoxP5.Visible = False
                Me.TextBoxP6.Visible = False
                Me.TextBox3.Visible = False
                Me.TextBox4.Visible = False
                Me.TextBox5.Visible = False
                Me.TextBox2.Location = New Point(284, 45)
                Me.TextBox2.Size = New Size(36, 19)
                Me.LabelRotate1.Visible = False
                Me.LabelRotate2.Visible = False
                Me.TextBoxRotate.Visible = False

            Case 2
                'L（山形鋼）
                PictureBox1.Image = My.Resources.SteelL
                Layer = TextBoxDfile3.Text
                ' Angle uses five parameters, so P6 is hidden.
                Me.TextBoxP6.Visible = False
                Me.TextBox1.Location = New Point(280, 60)
                Me.TextBox3.Location = New Point(170, 140)
                Me.TextBox4.Location = New Point(185, 85)
                Me.TextBox5.Location = New Point(280, 85)
                Me.ComboBoxName.Size = New Size(180, 20)

            Case 3
                'M（溝形鋼）
                PictureBox1.Image = My.Resources.SteelC
                Layer = TextBoxDfile4.Text
                Me.TextBox1.Location = New Point(285, 75)
                Me.TextBox2.Location = New Point(186, 173)
                Me.TextBox2.Size = New Size(46, 19)
                Me.TextBox3.Location = New Point(190, 140)
                Me.TextBox4.Location = New Point(245, 100)
                Me.TextBox5.Location = New Point(210, 50)
                ' Channel is the only tab that shows the sixth mirror box.
                Me.TextBox6.Visible = True
                Me.TextBox6.Location = New Point(255, 50)
                Me.RadioButtonTL.Location = New Point(172, 15)
                Me.RadioButtonML.Location = New Point(172, 70)
                Me.RadioButtonBL.Location = New Point(172, 127)
                Me.RadioButtonTR.Location = New Point(232, 15)
                Me.RadioButtonMR.Location = New Point(232, 70)
                Me.RadioButtonBR.Location = New Point(232, 127)
        End Select
        ' Reloads the tab's catalog, which resets the name list and the parameters.
        DataFileChanged(Layer)

    End Sub
#End Region

    'データファイル読込
    Private Sub DataFileChanged(ByVal strFname As String)

        Try
            ' Loads a catalog into the shared document and refills the name list; a failed load
            ' leaves the previous list in place.
            _XmlFileName = strFname

            _XmlDoc = _XMLadds.XmlDoc

            If _XMLadds.LoadXMLfile(_XmlFileName) = True Then

                _MainXmlNode = _XMLadds.RootXmlNode

                Dim xNodeList As XmlNodeList
                Dim xNode As XmlNode
                Dim xElement As XmlElement
                Dim sName As String

                'パラーメタ読込
                xNodeList = _XmlDoc.SelectNodes("Sections/Section")
                ' The list is cleared only after a successful load.
                ComboBoxName.Items.Clear()
                For Each xNode In xNodeList
                    xElement = CType(xNode, XmlElement)
                    ' Each Section needs a Name child; a missing one throws and ends up at the
                    ' error message.
                    sName = xElement.GetElementsByTagName("Name")(0).InnerText
                    ComboBoxName.Items.Add(sName)
                Next
                ' Selecting the first name fires NameChanged, which fills the parameters; an empty
                ' catalog throws here and shows the error.
                ComboBoxName.SelectedIndex = 0

            End If

        Catch ex As Exception
            SolneviaMessage.ErrMessage(ex, "データファイルの読込みに失敗しました")
        End Try

    End Sub
    ' The first Section whose Name is the given text, compared exactly; Nothing when there is none.
    Private Function FindSection(ByVal sName As String) As XmlNode
        ' The name must match exactly and with the same letter case, regardless of Option Compare
        ' Text; the first match wins.
        For Each xName As XmlNode In _XmlDoc.SelectNodes("Sections/Section/Name")
            If String.Equals(xName.InnerText, sName) Then Return xName.ParentNode
        Next
        Return Nothing
    End Function
    '鋼材変更
    Private Sub NameChanged(ByVal strName As String)
        Try
            Dim XmlNode As XmlNode = FindSection(strName)
            ' A name that is not in the catalog (the one just deleted, or typed text) leaves the boxes.
            If XmlNode Is Nothing Then Exit Sub
            Dim xElement As XmlElement = CType(XmlNode, XmlElement)
            ' A to F go to P1 to P6, whose TextChanged handlers update the picture overlay. A
            ' Section missing one of these tags throws after the earlier boxes are already filled.
            Me.TextBoxP1.Text = xElement.GetElementsByTagName("A")(0).InnerText
            Me.TextBoxP2.Text = xElement.GetElementsByTagName("B")(0).InnerText
            Me.TextBoxP3.Text = xElement.GetElementsByTagName("C")(0).InnerText
            Me.TextBoxP4.Text = xElement.GetElementsByTagName("D")(0).InnerText
            Me.TextBoxP5.Text = xElement.GetElementsByTagName("E")(0).InnerText
            Me.TextBoxP6.Text = xElement.GetElementsByTagName("F")(0).InnerText

        Catch ex As Exception
            SolneviaMessage.ErrMessage(ex, "パラメータの読込みに失敗しました")
        End Try
    End Sub
    '作図モード変更（コントロールの状態を変更）
    Private Sub ChangeType()

        '操作不能
        Me.ComboBoxTxt.Enabled = False
        ' Everything is disabled first, then only what the checked mode uses is enabled, so each
        ' control's state never depends on the previous mode.
        Me.ComboBoxLdr.Enabled = False
        Me.ComboBoxLyr2.Enabled = False
        ' Rotation is editable only for sections; side and plan views take their angle from the
        ' picked points, so the box is forced to 0 there.
        Me.TextBoxRotate.ReadOnly = True
        If TypeSec.Checked = True Then
            Me.TextBoxRotate.ReadOnly = False
        ElseIf TypeSide.Checked = True Or TypePlan.Checked = True Then
            Me.TextBoxRotate.Text = "0"
            ' Only the side and plan views draw on the hidden-line layer.
            Me.ComboBoxLyr2.Enabled = True
        ElseIf TypeText.Checked = True Then
            Me.ComboBoxTxt.Enabled = True
        ElseIf TypeLeader.Checked = True Then
            Me.ComboBoxLdr.Enabled = True
        End If
    End Sub
    '入力データをレジストリに保存
    Private Sub SaveInputData()
        'タイプ
        Dim strType As String = Me.TabControl1.SelectedIndex.ToString
        ' The tab index is stored as text, for example "2" for the angle tab.
        AcadReg.SetEnvA("SteelTname", strType)
        'データファイル名
        AcadReg.SetEnvA("SteelDname1", Me.TextBoxDfile1.Text)
        AcadReg.SetEnvA("SteelDname2", Me.TextBoxDfile2.Text)
        '部材名
        AcadReg.SetEnvA("SteelName", Me.ComboBoxName.Text)
        '画層
        AcadReg.SetEnvA("SteelLayer", Me.ComboBoxLyr.Text)
        '隠れ線画層
        AcadReg.SetEnvA("SteelLayer2", Me.ComboBoxLyr2.Text)
        '回転角度
        AcadReg.SetEnvA("SteelRotate", Me.TextBoxRotate.Text)
        '基準点
        Dim RP As String = String.Empty
        ' The stored names match the Select Case in Load exactly.
        If RadioButtonTL.Checked = True Then
            RP = "RadioButtonTL"
        ElseIf RadioButtonTC.Checked = True Then
            RP = "RadioButtonTC"
        ElseIf RadioButtonTR.Checked = True Then
            RP = "RadioButtonTR"
        ElseIf RadioButtonML.Checked = True Then
            RP = "RadioButtonML"
        ElseIf RadioButtonMC.Checked = True Then
            RP = "RadioButtonMC"
        ElseIf RadioButtonMR.Checked = True Then
            RP = "RadioButtonMR"
        ElseIf RadioButtonBL.Checked = True Then
            RP = "RadioButtonBL"
        ElseIf RadioButtonBC.Checked = True Then
            RP = "RadioButtonBC"
        ElseIf RadioButtonBR.Checked = True Then
            RP = "RadioButtonBR"
        End If
        AcadReg.SetEnvA("SteelPonit", RP)
        '作図モード
        Dim TP As String = String.Empty
        ' Side and plan mode store an empty string, which Load skips.
        If TypeSec.Checked = True Then
            TP = "TypeSec"
        ElseIf TypeText.Checked = True Then
            TP = "TypeText"
        ElseIf TypeLeader.Checked = True Then
            TP = "TypeLeader"
        End If
        AcadReg.SetEnvA("SteelType", TP)

    End Sub

   
End Class

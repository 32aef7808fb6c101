' Shows the element structure of XML loaded through the XMLadds instance in TreeView1, provides
' helpers that search that tree and append or rebuild elements in XmlDoc, and writes or reads one
' string as an xrecord on a picked line. XmlDoc is taken from XMLadds when the form loads, so
' element-creating calls made before that fail and return Nothing. Button1 and Button2 share the
' key "Asiba" and report the outcome as ○ or × in TextBox2 and TextBox3. Option Compare Text makes
' the Like in getNode and the name test in CheckChildElem case-insensitive.
Option Compare Text

Imports adds
Imports Autodesk.AutoCAD.DatabaseServices

Public Class FrmXrecord
    Friend XmlDoc As System.Xml.XmlDocument
    Friend MainXmlNode As System.Xml.XmlNode
    Private XMLadds As adds.XMLadds = adds.XMLadds.GetInstance

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FrmXrecord_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        XmlDoc = XMLadds.XmlDoc
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Clearing first means a failed load leaves the tree empty rather than showing nodes from
        ' an earlier load.
        Me.TreeView1.Nodes.Clear()
        If XMLadds.LoadXML(TextBox1.Text) Then
            '１．ノードツリーに表示
            DisplayXmlNode(XMLadds.RootXmlNode, Me.TreeView1.Nodes)
        End If
    End Sub

    ''' <summary>
    ''' 再帰コール　該当するノードを探す
    ''' </summary>
    ''' <param name="NodeS"></param>
    ''' <param name="FullPath"></param>
    ''' <param name="RetNode"></param>
    Friend Sub getNode(ByVal NodeS As System.Windows.Forms.TreeNodeCollection, _
                       ByVal FullPath As String, _
                       ByRef RetNode As TreeNode)

        ' The search runs only while RetNode is Nothing, so callers must pass Nothing; the walk is
        ' depth-first, each node before its children, and the first match wins. FullPath is a Like
        ' pattern matched against TreeNode.FullPath, and texts carry the ID suffixes added by
        ' DisplayXmlNode: with the default separator, Item with ID="5" under a Root without an ID
        ' reads "Root\Item:5 ", which the pattern "Root\Item:5*" finds.
        If RetNode Is Nothing Then

            For Each nd As TreeNode In NodeS
                If nd.FullPath Like FullPath Then
                    RetNode = nd

                    Exit Sub
                End If
                Call getNode(nd.Nodes, FullPath, RetNode)
                If RetNode IsNot Nothing Then Exit Sub
            Next nd
        End If
    End Sub

    ''' <summary>
    ''' 再帰コール　TreeViewに表示する
    ''' </summary>
    ''' <param name="XmlNode"></param>
    ''' <param name="Nodes"></param>
    Friend Sub DisplayXmlNode(ByVal XmlNode As System.Xml.XmlNode, _
                                 ByVal Nodes As System.Windows.Forms.TreeNodeCollection)
        Dim CNode As System.Xml.XmlNode
        Dim TreeNode As System.Windows.Forms.TreeNode
        Dim XmlElem As Xml.XmlElement
        Dim XmlAttr As Xml.XmlAttribute

        Dim TagName As String = XmlNode.Name

        ' Only elements whose first child is also an element get a tree node; empty elements,
        ' text-only elements and elements whose first child is text are skipped with everything
        ' below them. For example <Floor ID="2"><Room>A</Room></Floor> gives one node "Floor:2 "
        ' and no children.
        If XmlNode.NodeType = Xml.XmlNodeType.Element And XmlNode.ChildNodes.Count > 0 Then
            CNode = XmlNode.FirstChild
            If CNode.NodeType = Xml.XmlNodeType.Element Then
                TreeNode = Nodes.Add(XmlNode.Name)

                XmlElem = XmlNode
                If XmlElem.HasAttributes Then

                    For Each XmlAttr In XmlNode.Attributes
                        If XmlAttr.Name = "ID" Then
                            TreeNode.Text = TreeNode.Text + ":" + XmlAttr.Value.ToString + " "
                        End If
                    Next XmlAttr
                End If

                CNode = XmlNode.FirstChild
                ' Every sibling is passed down, and non-element nodes are then dropped by the
                ' element check above.
                While Not CNode Is Nothing
                    Call DisplayXmlNode(CNode, TreeNode.Nodes)
                    CNode = CNode.NextSibling
                End While

            End If

        End If
    End Sub

    ''' <summary>
    ''' 再帰コール　XMLの要素追加関数
    ''' </summary>
    ''' <param name="PNode">追加先の親ノード</param>
    ''' <param name="Name">追加する要素</param>
    ''' <param name="Val">追加要素のテキスト設定</param>
    ''' <returns>添加したノード</returns>
    ''' <remarks>エラーの場合はナッシング</remarks>
    Friend Function AddChildElem(ByVal PNode As System.Xml.XmlNode, _
                                    ByVal Name As String, _
                         Optional ByVal Val As String = Nothing) As Xml.XmlNode

        ' Any failure, such as an invalid element name or XmlDoc still being Nothing, is caught
        ' and gives Nothing.
        Try
            Dim cNode As Xml.XmlNode = XmlDoc.CreateElement(Name)
            If Not Val Is Nothing Then
                cNode.InnerText = Val
            End If
            PNode.AppendChild(cNode)
            Return cNode
        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns PNode, its children rebuilt when they did not match Name in count, order and name
    ''' (case-insensitive). On error it returns Nothing.
    ''' </summary>
    Friend Function CheckChildElem(ByRef PNode As System.Xml.XmlNode, _
                                   ByVal Name() As String, _
                                   Optional ByVal AttName As String = Nothing) As Xml.XmlNode
        Dim RetNd As Boolean = True
        Dim ChNode As Xml.XmlNode = Nothing
        Dim XEl As Xml.XmlElement

        Try
            ' The count includes text and comment children, whose names never match an entry, so
            ' they force a rebuild; an empty Name array matches a node without children.
            If PNode.ChildNodes.Count = UBound(Name) + 1 Then
                For m As Integer = 0 To PNode.ChildNodes.Count - 1
                    If PNode.ChildNodes.Item(m).Name <> Name(m) Then
                        RetNd = False
                        Exit For
                    End If
                Next m
            Else
                RetNd = False
            End If

            ' Rebuilding drops the existing children and their values, and each new child holds
            ' one space: children <A/><C/> checked against {"A","B"} become <A> </A><B> </B>.
            If Not RetNd Then
                ' Only the children are cleared, so PNode keeps its attributes.
                PNode.InnerXml = String.Empty
                For m As Integer = 0 To UBound(Name)
                    ChNode = XmlDoc.CreateElement(Name(m))
                    ChNode.InnerText = " "
                    PNode.AppendChild(ChNode)
                Next m

                ' The attribute is added only on a rebuild and only when missing; if PNode is not
                ' an element the cast throws and Nothing is returned, although its children were
                ' already replaced.
                If Not AttName Is Nothing Then
                    XEl = PNode
                    If Not XEl.HasAttribute(AttName) Then
                        XEl.SetAttribute(AttName, "0")
                    End If
                End If
            End If
            Return PNode
        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' 書き込み
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TextBox2.Text = ""
        TextBox3.Text = ""

        ' The filter allows LINE entities only; a null id ends the handler with both status boxes
        ' left blank.
        Dim Os As ObjectId = adds.Tools.SelectOnScreenSingle(New TypedValue() {New TypedValue(DxfCode.Start, "Line")}, "線分を選択：")
        If Os.IsNull Then Exit Sub
        ' On success TextBox1 is cleared, so a later read through Button2 refills it from the
        ' drawing.
        If adds.Xdata.SetXrecord(Os, "Asiba", New String() {TextBox1.Text}) Then
            TextBox2.Text = "○"
            TextBox1.Text = ""
        Else
            TextBox2.Text = "×"
        End If
    End Sub

    ''' <summary>
    ''' 読み込み
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        TextBox2.Text = ""
        TextBox3.Text = ""

        Dim Os As ObjectId = adds.Tools.SelectOnScreenSingle(New TypedValue() {New TypedValue(DxfCode.Start, "Line")}, "線分を選択：")
        If Os.IsNull Then Exit Sub
        Dim Str() As String = Nothing

        ' GetXrecord fills Str, and only its first string is shown.
        If adds.Xdata.GetXrecord(Os, "Asiba", Str) Then
            TextBox3.Text = "○"
            TextBox1.Text = Str(0)
        Else
            TextBox3.Text = "×"
        End If

    End Sub


End Class

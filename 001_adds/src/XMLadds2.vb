Option Compare Text
Option Explicit On
Imports System.Xml
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports IxveNia.SolneviaEditorInput

''' <summary>
''' Class for single DocMng xml file, good best than xmladds(with singleton pattern)
''' which is for Traditional DWG applications
''' </summary>
Public Class XMLadds2
    Implements IDisposable
    Private _rootXmlNode As XmlNode
    Private _xmlDoc As XmlDocument
    Private disposed As Boolean

    ''' <summary>
    ''' Only drops references; repeated calls do nothing more. After this, loads fail on the missing
    ''' document and return False.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            If Not IsNothing(_rootXmlNode) Then _rootXmlNode = Nothing
            If Not IsNothing(_xmlDoc) Then _xmlDoc = Nothing
        End If
        ' can be disposed explicitly or by the GC
        disposed = True
    End Sub

    ''' <summary>
    ''' Implement IDisposable.
    ''' Do not make this method virtual.
    ''' A derived class should not be able to override this method.
    ''' </summary>
    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        System.GC.SuppressFinalize(Me)
    End Sub


    Public Sub New()
        disposed = False
        _xmlDoc = New XmlDocument()
        ' With no resolver, external resources named by the document, such as DTDs or entities,
        ' are not fetched.
        _xmlDoc.XmlResolver = Nothing
    End Sub

    ReadOnly Property RootXmlNode() As XmlNode
        Get
            Return _rootXmlNode
        End Get
    End Property

    ReadOnly Property XmlDoc() As XmlDocument
        Get
            Return _xmlDoc
        End Get
    End Property

    Public Function LoadXMLfile(ByVal FileName As String) As Boolean
        Dim blnret = True
        Try
            _xmlDoc.Load(FileName)
            _rootXmlNode = XmlDoc.DocumentElement
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage(ex, "")
            blnret = False
        End Try
        Return blnret
    End Function

    Public Function LoadXML(ByVal XmlString As String) As Boolean
        Dim blnret = True
        Try
            _xmlDoc.LoadXml(XmlString)
            _rootXmlNode = XmlDoc.DocumentElement
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage(ex, "")
            blnret = False
        End Try
        Return blnret
    End Function

#Region "static methods"
    ''' <summary>
    ''' Val Nothing leaves the element empty. Any failure, such as an invalid name or a parent from
    ''' another document, returns Nothing.
    ''' </summary>
    Public Shared Function AddChildElem(mainXmlDoc As XmlDocument, PNode As XmlNode, Name As String, Optional Val As String = Nothing) As XmlNode
        Dim MyElem As XmlNode
        Try
            MyElem = mainXmlDoc.CreateElement(Name)
            If Val IsNot Nothing Then
                MyElem.InnerText = Val
            End If
            PNode.AppendChild(MyElem)
            Return MyElem
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Checks if Pnode has some child , with name type and add MySubElem if not exist.
    ''' this procedure add child elements if they aren't exist, then AttName is a string
    ''' naming attribute owned by main elements, if not exist will be add.
    ''' Usually Att json element is used to specify the type of attribute of XML element as image, links etc..
    ''' </summary>
    ''' <param name="mainXmlDoc">Xml Document containing the Pnode element passed by reference</param>
    ''' <param name="PNode">Parent Node</param>
    ''' <param name="Name">Array containing child's name needed </param>
    ''' <param name="AttName">Attribute name.This attribute is write by default as "type".
    ''' add a suitable type attribute to specify the type of elements that use this function</param>
    ''' <returns>XmlNode: if error return Nothing. if success return PNode with new elements onboard!</returns>
    ''' <remarks></remarks>
    Public Shared Function CheckChildElem(mainXmlDoc As XmlDocument, ByRef PNode As XmlNode, Name() As String, Optional AttName As String = Nothing) As XmlNode
        Dim swRet As Boolean = True
        Dim i As Integer
        Dim MyElem As XmlNode

        Dim elem As XmlElement

        Try
            ' Names are compared by position, and under Option Compare Text without case. Example:
            ' Name {"A","B"} matches children a,b but not B,A, which triggers a rebuild. An empty
            ' Name matches a node with no children.
            If PNode.ChildNodes.Count = UBound(Name) + 1 Then
                For i = 0 To PNode.ChildNodes.Count - 1
                    If PNode.ChildNodes.Item(i).Name <> Name(i) Then
                        swRet = False
                        Exit For
                    End If
                Next
            Else
                swRet = False
            End If
            If swRet = False Then
                ' Only the children are cleared, so PNode keeps its attributes and an AttName it
                ' already has keeps its value.
                PNode.InnerXml = String.Empty
                For i = 0 To UBound(Name)
                    MyElem = mainXmlDoc.CreateElement(Name(i))
                    ' Fix for "Asset_ not saved in XML file " problem.
                    MyElem.InnerText = " "
                    PNode.AppendChild(MyElem)
                Next
                If AttName IsNot Nothing Then
                    ' If PNode is not an element this conversion fails and the result is Nothing.
                    elem = PNode
                    If Not elem.HasAttribute(AttName) Then
                        elem.SetAttribute(AttName, "0")
                    End If
                End If
            End If
            ' Rebuilt or already matching, PNode is returned.
            Return PNode
        Catch
            Return Nothing
        End Try

    End Function
#End Region

End Class

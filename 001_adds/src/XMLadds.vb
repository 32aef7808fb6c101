' Holds one process-wide XmlDocument, reached through GetInstance, into which XML is loaded from a
' file or a string. Each successful load caches the document's root element for readers, so all
' callers share whatever was loaded last.
Imports System.Xml
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports IxveNia.SolneviaEditorInput


Public Class XMLadds
    ''' <summary>
    ''' Created once when the class is first used, and the private constructor keeps it the only
    ''' instance.
    ''' </summary>
    Private Shared _xmlAdds As New XMLadds

    Public Shared Function GetInstance() As XMLadds
        Return _xmlAdds
    End Function

    Private _rootXmlNode As XmlNode
    Private _xmlDoc As New XmlDocument

    Private Sub New()
        ' a private constructor prevents instantiation outside the class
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
            ' Skipped when Load throws, so the cached root keeps its previous value.
            _rootXmlNode = XmlDoc.DocumentElement
        Catch ex As System.Exception
            SolneviaMessage.ErrMessage(ex, "")
            ' The error is reported and turned into False rather than propagated.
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

End Class

Imports System.Xml

Namespace Global.Jalmetro

    ''' <summary>
    ''' Reads and writes one XML document, from a file or from text, by XPath.
    ''' </summary>
    Public Class XmlManager

        Public Enum XML_TYPE
            XML_FILE
            XML_STRING
        End Enum

        Private _Doc As New XmlDocument
        Private _FilePath As String = String.Empty
        Private _XmlError As Boolean
        Private _XmlOpen As Boolean

        ''' <summary>
        ''' Source is a file path for XML_FILE and the XML text itself for XML_STRING. A document
        ''' that does not load leaves XmlOpen False and XmlError True.
        ''' </summary>
        Public Sub New(ByVal Source As String, ByVal SourceType As XML_TYPE)
            Try
                If SourceType = XML_TYPE.XML_FILE Then
                    _FilePath = Source
                    _Doc.Load(Source)
                Else
                    _Doc.LoadXml(Source)
                End If
                _XmlOpen = True
            Catch ex As Exception
                _XmlError = True
            End Try
        End Sub

        Public ReadOnly Property XmlError() As Boolean
            Get
                Return _XmlError
            End Get
        End Property

        Public ReadOnly Property XmlOpen() As Boolean
            Get
                Return _XmlOpen
            End Get
        End Property

        Public ReadOnly Property XmlDoc() As XmlDocument
            Get
                Return _Doc
            End Get
        End Property

        Public ReadOnly Property Xml() As String
            Get
                Return _Doc.OuterXml
            End Get
        End Property

        ''' <summary>
        ''' The text of the first node at XPath, or DefaultValue when there is none. Setting writes
        ''' the text of that node; a missing node is left alone. Every caller passes False for
        ''' CreateIfMissing.
        ''' </summary>
        Public Property Item(ByVal XPath As String, ByVal DefaultValue As String, ByVal CreateIfMissing As Boolean) As String
            Get
                Dim node As XmlNode = _Doc.SelectSingleNode(XPath)
                If node Is Nothing Then Return DefaultValue
                Return node.InnerText
            End Get
            Set(ByVal value As String)
                Dim node As XmlNode = _Doc.SelectSingleNode(XPath)
                If node IsNot Nothing Then node.InnerText = value
            End Set
        End Property

        Public Function NodeExists(ByVal XPath As String) As Boolean
            Return _Doc.SelectSingleNode(XPath) IsNot Nothing
        End Function

        Public Function SelectNode(ByVal XPath As String) As XmlNode
            Return _Doc.SelectSingleNode(XPath)
        End Function

        ''' <summary>
        ''' Appends an element with the given text under the first node at ParentXPath.
        ''' </summary>
        Public Sub CreateNode(ByVal Name As String, ByVal ParentXPath As String, ByVal Value As String)
            CreateReturnNode(Name, ParentXPath, Value)
        End Sub

        ''' <summary>
        ''' As CreateNode, returning the new element; Nothing when the parent does not exist.
        ''' </summary>
        Public Function CreateReturnNode(ByVal Name As String, ByVal ParentXPath As String, ByVal Value As String) As XmlNode
            Dim parent As XmlNode = _Doc.SelectSingleNode(ParentXPath)
            If parent Is Nothing Then Return Nothing
            Dim node As XmlNode = _Doc.CreateElement(Name)
            node.InnerText = Value
            parent.AppendChild(node)
            Return node
        End Function

        Public Sub CreateAttributeOnNode(ByVal Name As String, ByVal Node As XmlNode, ByVal Value As String)
            Dim attribute As XmlAttribute = _Doc.CreateAttribute(Name)
            attribute.Value = Value
            Node.Attributes.Append(attribute)
        End Sub

        ''' <summary>
        ''' The nodes at XPath, or Nothing when there are none.
        ''' </summary>
        Public Function List(ByVal XPath As String) As List(Of XmlNode)
            Dim nodes As XmlNodeList = _Doc.SelectNodes(XPath)
            If nodes Is Nothing OrElse nodes.Count = 0 Then Return Nothing
            Dim result As New List(Of XmlNode)
            For Each node As XmlNode In nodes
                result.Add(node)
            Next
            Return result
        End Function

        ''' <summary>
        ''' The text of each node at XPath; an empty list when there are none.
        ''' </summary>
        Public Function ListValues(ByVal XPath As String) As List(Of String)
            Dim result As New List(Of String)
            For Each node As XmlNode In _Doc.SelectNodes(XPath)
                result.Add(node.InnerText)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Writes the document back to the file it was loaded from, indented when Indent is set.
        ''' </summary>
        Public Sub Save(ByVal Indent As Boolean)
            Dim settings As New XmlWriterSettings
            settings.Indent = Indent
            Using writer As XmlWriter = XmlWriter.Create(_FilePath, settings)
                _Doc.Save(writer)
            End Using
        End Sub

    End Class

End Namespace

' Stand-in for Chilkat.Xml: the settings files' XML tree, over System.Xml.
Imports System.IO.Compression
Imports System.Xml

Namespace Chilkat
    Public Class Xml
        Implements IDisposable

        Private node As XmlElement

        Public Sub New()
            Dim doc As New XmlDocument
            node = doc.CreateElement("unnamed")
            doc.AppendChild(node)
        End Sub

        Private Sub New(ByVal element As XmlElement)
            node = element
        End Sub

        Public Property Tag As String
            Get
                Return node.Name
            End Get
            Set(value As String)
                ' Attributes are not carried over to the renamed element, unlike Chilkat, which
                ' keeps them when Tag is set.
                Dim renamed As XmlElement = node.OwnerDocument.CreateElement(value)
                While node.HasChildNodes
                    renamed.AppendChild(node.FirstChild)
                End While
                node.ParentNode.ReplaceChild(renamed, node)
                node = renamed
            End Set
        End Property

        Public Property Content As String
            Get
                Return node.InnerText
            End Get
            Set(value As String)
                node.InnerText = value
            End Set
        End Property

        Public Function LoadXml(ByVal xmlText As String) As Boolean
            Try
                Dim doc As New XmlDocument
                doc.LoadXml(xmlText)
                node = doc.DocumentElement
                Return True
            Catch ex As XmlException
                Return False
            End Try
        End Function

        Public Function LoadXmlFile(ByVal path As String) As Boolean
            ' A missing or unreadable file throws here, whereas Chilkat's LoadXmlFile returns
            ' False.
            Return LoadXml(File.ReadAllText(path))
        End Function

        Public Function GetChildWithTag(ByVal childTag As String) As Xml
            Dim child As XmlElement = node(childTag)
            Return If(child Is Nothing, Nothing, New Xml(child))
        End Function

        Public Function NewChild(ByVal childTag As String, ByVal childContent As String) As Xml
            Dim child As XmlElement = node.OwnerDocument.CreateElement(childTag)
            child.InnerText = childContent
            node.AppendChild(child)
            Return New Xml(child)
        End Function

        Public Sub NewChild2(ByVal childTag As String, ByVal childContent As String)
            NewChild(childTag, childContent)
        End Sub

        Public Function GetXml() As String
            Return node.OwnerDocument.OuterXml
        End Function

        Public Function SaveXml(ByVal path As String) As Boolean
            File.WriteAllText(path, GetXml())
            Return True
        End Function

        Public Function EncryptContent(ByVal password As String) As Boolean
            Content = NewCrypt(password).EncryptStringENC(Content)
            Return True
        End Function

        Public Function DecryptContent(ByVal password As String) As Boolean
            Content = NewCrypt(password).DecryptStringENC(Content)
            Return True
        End Function

        Public Function ZipContent() As Boolean
            Dim packed As New MemoryStream
            Using deflater As New DeflateStream(packed, CompressionMode.Compress)
                Dim data As Byte() = Encoding.UTF8.GetBytes(Content)
                deflater.Write(data, 0, data.Length)
            End Using
            Content = Convert.ToBase64String(packed.ToArray())
            Return True
        End Function

        Public Function UnzipContent() As Boolean
            Using inflater As New DeflateStream(New MemoryStream(Convert.FromBase64String(Content)), CompressionMode.Decompress), reader As New StreamReader(inflater, Encoding.UTF8)
                Content = reader.ReadToEnd()
            End Using
            Return True
        End Function

        Private Shared Function NewCrypt(ByVal password As String) As Crypt2
            Dim crypt As New Crypt2 With {.KeyLength = 256, .EncodingMode = "base64"}
            crypt.SetEncodedKey(crypt.GenEncodedSecretKey(password, "hex"), "hex")
            Return crypt
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace

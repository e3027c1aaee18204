' Stand-in for Chilkat.JsonObject: a JSON object, over Newtonsoft.Json.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Chilkat
    Public Class JsonObject
        Implements IDisposable

        Private data As JObject

        Public Sub New()
            data = New JObject()
        End Sub

        Private Sub New(ByVal value As JObject)
            data = value
        End Sub

        Public Function Load(ByVal json As String) As Boolean
            Try
                data = JObject.Parse(json)
                Return True
            Catch ex As JsonReaderException
                Return False
            End Try
        End Function

        ''' <summary>The member's text, or Nothing when there is no such member.</summary>
        Public Function StringOf(ByVal name As String) As String
            ' Only a top-level member name is looked up, whereas Chilkat's StringOf accepts a
            ' dotted path into nested objects.
            Dim value As JToken = data(name)
            Return If(value Is Nothing, Nothing, value.ToString())
        End Function

        Public Function ObjectOf(ByVal name As String) As JsonObject
            Dim value As JObject = TryCast(data(name), JObject)
            Return If(value Is Nothing, Nothing, New JsonObject(value))
        End Function

        Public Function AppendString(ByVal name As String, ByVal value As String) As Boolean
            data.Add(name, value)
            Return True
        End Function

        Public Function AppendObject(ByVal name As String) As JsonObject
            Dim child As New JObject()
            data.Add(name, child)
            Return New JsonObject(child)
        End Function

        Public Function Emit() As String
            Return data.ToString(Formatting.None)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace

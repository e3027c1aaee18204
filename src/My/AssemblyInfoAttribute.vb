Namespace My
    ''' <summary>
    ''' Custom attribute with no fields or properties, so its instances expose no data.
    ''' </summary>
    Friend Class AssemblyInfoAttribute
        Inherits Attribute

        Sub New(ByVal str As String)

        End Sub
    End Class
End Namespace

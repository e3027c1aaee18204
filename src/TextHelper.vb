' Provides MaskValue, which returns one fixed string whatever input, key or flag it receives.
Imports System.Security.Cryptography

 
Friend Module TextHelper


    Public Function MaskValue(input As String, key As String, Optional base64 As Boolean = False) As String
        Return "XxXx"
    End Function


End Module

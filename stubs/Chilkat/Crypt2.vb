' Stand-in for Chilkat.Crypt2: AES encryption and MD5 hashing, over System.Security.Cryptography.
Imports System.Security.Cryptography

Namespace Chilkat
    ''' <summary>
    ''' Only "hex" is treated specially and every other encoding name is read as base64, whereas
    ''' Chilkat supports many more encodings.
    ''' </summary>
    Public Class Crypt2
        Public Property CryptAlgorithm As String = "aes"
        Public Property CipherMode As String = "cbc"
        Public Property KeyLength As Integer = 128
        Public Property EncodingMode As String = "base64"
        Public Property HashAlgorithm As String = "sha1"

        Private key As Byte()

        ''' <summary>The product's unlock code is not known here: nothing is unlocked and no member depends on it.</summary>
        Public Function UnlockComponent(ByVal unlockCode As String) As Boolean
            Return False
        End Function

        ''' <summary>A key of KeyLength bits derived from the password text.</summary>
        Public Function GenEncodedSecretKey(ByVal password As String, ByVal encoding As String) As String
            Using sha As SHA256 = SHA256.Create()
                Dim derived As Byte() = sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(password))
                Array.Resize(derived, KeyLength \ 8)
                Return Encode(derived, encoding)
            End Using
        End Function

        Public Sub SetEncodedKey(ByVal encodedKey As String, ByVal encoding As String)
            key = Decode(encodedKey, encoding)
        End Sub

        Public Function EncryptStringENC(ByVal text As String) As String
            Using aes As Aes = NewAes(), encryptor As ICryptoTransform = aes.CreateEncryptor()
                Dim plain As Byte() = System.Text.Encoding.UTF8.GetBytes(text)
                Return Encode(encryptor.TransformFinalBlock(plain, 0, plain.Length), EncodingMode)
            End Using
        End Function

        ''' <summary>The plain text, or "" when the text does not decrypt with this key.</summary>
        Public Function DecryptStringENC(ByVal encoded As String) As String
            Try
                Using aes As Aes = NewAes(), decryptor As ICryptoTransform = aes.CreateDecryptor()
                    Dim cipher As Byte() = Decode(encoded, EncodingMode)
                    Return System.Text.Encoding.UTF8.GetString(decryptor.TransformFinalBlock(cipher, 0, cipher.Length))
                End Using
            Catch ex As Exception When TypeOf ex Is CryptographicException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is ArgumentException
                Return ""
            End Try
        End Function

        Public Function HashStringENC(ByVal text As String) As String
            Return Hash(System.Text.Encoding.UTF8.GetBytes(text))
        End Function

        ''' <summary>The file's hash, or "" when the file cannot be read.</summary>
        Public Function HashFileENC(ByVal path As String) As String
            If Not File.Exists(path) Then Return ""
            Return Hash(File.ReadAllBytes(path))
        End Function

        Private Function Hash(ByVal data As Byte()) As String
            Using algorithm As HashAlgorithm = CType(CryptoConfig.CreateFromName(HashAlgorithm), HashAlgorithm)
                Return Encode(algorithm.ComputeHash(data), EncodingMode)
            End Using
        End Function

        ''' <summary>
        ''' CryptAlgorithm and CipherMode are never read: this stub always uses Aes.Create's
        ''' defaults (CBC, PKCS7 padding) with a fixed IV, whereas Chilkat honours those properties
        ''' and its own IV settings.
        ''' </summary>
        Private Function NewAes() As Aes
            Dim aes As Aes = Aes.Create()
            aes.Key = key
            aes.IV = New Byte(15) {}
            Return aes
        End Function

        Private Shared Function Encode(ByVal data As Byte(), ByVal encoding As String) As String
            If encoding.ToLower() = "hex" Then Return BitConverter.ToString(data).Replace("-", "")
            Return Convert.ToBase64String(data)
        End Function

        Private Shared Function Decode(ByVal text As String, ByVal encoding As String) As Byte()
            If encoding.ToLower() <> "hex" Then Return Convert.FromBase64String(text)
            Dim data(text.Length \ 2 - 1) As Byte
            For i As Integer = 0 To data.Length - 1
                data(i) = Convert.ToByte(text.Substring(i * 2, 2), 16)
            Next
            Return data
        End Function
    End Class
End Namespace

Imports System.Security.Cryptography
Imports System.Text

Namespace CYBELIO.Trends.Data
    ''' <summary>
    ''' Encrypts stored personal data (SSNs, names, bank accounts) with a key text such as
    ''' GlobalVars.ADPCGUID: AES-256-CBC, key = SHA-256 of the key text, a random IV in front,
    ''' Base64 out (so the result sits safely in a SQL string literal).
    ''' </summary>
    Public NotInheritable Class TrendsEncryption
        Private Sub New()
        End Sub

        Private Shared Function CreateAes(key As String) As Aes
            Dim aes = System.Security.Cryptography.Aes.Create()
            Using sha = SHA256.Create()
                aes.Key = sha.ComputeHash(Encoding.UTF8.GetBytes(If(key, "")))
            End Using
            aes.Mode = CipherMode.CBC
            aes.Padding = PaddingMode.PKCS7
            Return aes
        End Function

        Public Shared Function Encrypt(plainText As String, key As String) As String
            Using aes = CreateAes(key)
                aes.GenerateIV()
                Dim data = Encoding.UTF8.GetBytes(If(plainText, ""))
                Using enc = aes.CreateEncryptor()
                    Dim cipher = enc.TransformFinalBlock(data, 0, data.Length)
                    Return Convert.ToBase64String(aes.IV.Concat(cipher).ToArray())
                End Using
            End Using
        End Function
    End Class
End Namespace

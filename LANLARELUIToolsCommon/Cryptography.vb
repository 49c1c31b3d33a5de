Option Explicit On
Option Strict On

Imports System.Security.Cryptography
Imports System.Text

Namespace Cryptography

  ''' <summary>
  ''' Decrypts the token= value of a dfm:// link (frmMain.FollowCommandLine). The token is Base64 of
  ''' a 16 byte IV followed by AES-CBC (PKCS7) cipher text; the AES key is the SHA-256 hash of the
  ''' UTF-8 key string. The plain text is UTF-8.
  ''' </summary>
  Public Class AES

    Public Shared Function Decrypt(ByVal sKey As String, ByVal sCipherText As String) As String
      Dim abData() As Byte = Convert.FromBase64String(sCipherText)
      Dim abIV(15) As Byte
      Array.Copy(abData, abIV, 16)
      Using oSha As SHA256 = SHA256.Create(), oAes As Global.System.Security.Cryptography.Aes = Global.System.Security.Cryptography.Aes.Create()
        oAes.Key = oSha.ComputeHash(Encoding.UTF8.GetBytes(sKey))
        oAes.IV = abIV
        oAes.Mode = CipherMode.CBC
        oAes.Padding = PaddingMode.PKCS7
        Using oDecryptor As ICryptoTransform = oAes.CreateDecryptor()
          Return Encoding.UTF8.GetString(oDecryptor.TransformFinalBlock(abData, 16, abData.Length - 16))
        End Using
      End Using
    End Function

  End Class

End Namespace

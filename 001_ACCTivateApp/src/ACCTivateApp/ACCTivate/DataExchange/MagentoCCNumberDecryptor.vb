' Decrypts stored card numbers with a store encryption key. The last non-empty key and its
' Blowfish instance are kept between calls and rebuilt only when a different key arrives. A value
' with no colon goes to Blowfish. A value with four colon-separated parts is decrypted with
' Rijndael in CBC mode, using the key's ASCII bytes, the third part as the IV and the fourth part
' as Base64 ciphertext. Any other shape throws.
Imports System.Security.Cryptography
Imports System.Text

Namespace ACCTivateApp.ACCTivate.DataExchange

  Public Class MagentoCCNumberDecryptor

    Private m_Log As Log
    Private m_EncryptionKey As String
    Private m_Blowfish As Blowfish

    Public Sub New(ByVal Log As Log)
      m_Log = Log
    End Sub

    Public Function DecryptCCNumber(ByVal EncryptionKey As String, ByVal Value As String) As String
      EncryptionKey = Trim(EncryptionKey)
      ' An empty key keeps the previous key, and the length warning is logged only when the key
      ' changes.
      If (EncryptionKey <> m_EncryptionKey AndAlso EncryptionKey <> "") Then
        m_Blowfish = New Blowfish(EncryptionKey)
        m_EncryptionKey = EncryptionKey

        If (Len(m_EncryptionKey) <> 32 AndAlso Len(m_EncryptionKey) <> 64) Then
          If (Not m_Log Is Nothing) Then
            m_Log.LogNote("Encryption key is not 32 or 64 characters long.  Attempting to decrypt CC numbers anyway.", Log.EntryType.WarningNote, False, Nothing, False)
          End If
        End If
      End If

      Value = Trim(Value)
      If (Value = "") Then
        Return ""
      End If

      Dim Parts As String() = Split(Value, ":")
      If (UBound(Parts) = 0) Then
        ' If no non-empty key has been seen yet, the result is "".
        If (Not m_Blowfish Is Nothing) Then
          Return m_Blowfish.Decrypt(Value)
        Else
          Return ""
        End If
      ElseIf (UBound(Parts) = 3) Then
        ' Uses the stored key, and the argument only when no key has been stored.
        Dim Key() As Byte = Encoding.ASCII.GetBytes(If(m_EncryptionKey, EncryptionKey))
        Dim Vector() As Byte = Encoding.ASCII.GetBytes(Parts(2))
        Dim Buffer() As Byte = Convert.FromBase64String(Parts(3))

        Using RC As New RijndaelManaged()
          ' Key and block sizes follow the byte lengths, so a 32-character key gives a 256-bit
          ' key. RijndaelManaged throws for sizes it does not support.
          RC.KeySize = Key.Length * 8
          RC.BlockSize = Vector.Length * 8
          RC.Mode = CipherMode.CBC
          ' With no padding mode, trailing NUL characters are trimmed from the text instead.
          RC.Padding = PaddingMode.None

          Using decryptorTransform As ICryptoTransform = RC.CreateDecryptor(Key, Vector)
            Return System.Text.Encoding.Default.GetString(decryptorTransform.TransformFinalBlock(Buffer, 0, Buffer.Length)).TrimEnd(vbNullChar)
          End Using
        End Using
      Else
        Throw New ACCTivateException("The encrypted number is in an unknown format.")
      End If
      Return ""
    End Function

  End Class

End Namespace

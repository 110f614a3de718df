Imports System.Security.Cryptography
Imports System.Text

Namespace ACCTivateApp.ACCTivate
Public Class MD5Crypt
  ''' <summary>
  ''' Draws a random 8-byte salt, builds the key material as salt followed by KeyBytes, XORs Data
  ''' with the derived keystream, and returns Base64 of the salt followed by the ciphertext. For
  ''' example, 5 data bytes give 13 output bytes.
  ''' </summary>
  Shared Function Encrypt(KeyBytes() As Byte, ByVal Data() As Byte) As String

    Dim SaltBytes(7) As Byte
    Dim IVBytes() As Byte

    Using rng As New RNGCryptoServiceProvider
      rng.GetBytes(SaltBytes)
    End Using

    ' The upper bound is 7 + (n - 1) + 1, so the array holds the 8 salt bytes plus all n key
    ' bytes.
    ReDim IVBytes(UBound(SaltBytes) + UBound(KeyBytes) + 1)
    Array.Copy(SaltBytes, IVBytes, 8)
    Array.Copy(KeyBytes, 0, IVBytes, 8, UBound(KeyBytes) + 1)

    Dim XORBytes() As Byte = XORBlock(IVBytes, Data)
    ' This grows the array by 8 and shifts the ciphertext right to make room for the salt prefix;
    ' Array.Copy handles the overlapping ranges. With empty Data the array becomes just the 8 salt
    ' bytes, and the copy is skipped.
    ReDim Preserve XORBytes(UBound(XORBytes) + 8)
    If UBound(XORBytes) > 7 Then Array.Copy(XORBytes, 0, XORBytes, 8, UBound(XORBytes) - 7)
    Array.Copy(SaltBytes, 0, XORBytes, 0, 8)
    Return System.Convert.ToBase64String(XORBytes)

  End Function

  ''' <summary>
  ''' Reverses Encrypt by reading the salt from the first 8 bytes, rebuilding salt + key, and XORing
  ''' the rest. Input under 12 characters, which is the Base64 length of a bare salt, or a decoded
  ''' length of 8 bytes or fewer, yields an empty array.
  ''' </summary>
  Shared Function DecryptAsBinary(KeyBytes() As Byte, ByVal Data As String) As Byte()

    Dim IVBytes() As Byte
    Dim XORBytes() As Byte
    Dim ReturnBytes() As Byte
    Dim EmptyBytes(-1) As Byte

    If Len(Data) < 12 Then Return EmptyBytes

    ReDim IVBytes(UBound(KeyBytes) + 8)
    XORBytes = Convert.FromBase64String(Data)
    Array.Copy(XORBytes, 0, IVBytes, 0, 8)
    Array.Copy(KeyBytes, 0, IVBytes, 8, UBound(KeyBytes) + 1)
    If UBound(XORBytes) <= 7 Then Return EmptyBytes
    ' This shifts the ciphertext left over the salt and then trims the last 8 bytes.
    Array.Copy(XORBytes, 8, XORBytes, 0, UBound(XORBytes) - 7)
    ReDim Preserve XORBytes(UBound(XORBytes) - 8)
    ReturnBytes = XORBlock(IVBytes, XORBytes)
    Return ReturnBytes

  End Function

  ''' <summary>
  ''' The bytes are read with Encoding.Default, so this round-trips text only if the caller encoded
  ''' it the same way before encrypting.
  ''' </summary>
  Shared Function Decrypt(KeyBytes() As Byte, ByVal Data As String) As String

    Return Encoding.Default.GetString(DecryptAsBinary(KeyBytes, Data))

  End Function

  ''' <summary>
  ''' Each 16-byte keystream block is the MD5 hash of a 4-byte block counter, in machine byte order,
  ''' followed by the key. Block 0 covers bytes 0-15 and block 1 covers 16-31; 20 data bytes use one
  ''' full block and 4 bytes of the next. Because XOR undoes itself, the same routine both encrypts
  ''' and decrypts.
  ''' </summary>
  Private Shared Function XORBlock(ByRef key() As Byte, ByVal Data() As Byte) As Byte()
    Dim i As Integer
    Dim j As Integer
    Dim remaining As Integer
    Dim temp(15) As Byte
    Dim tempkey() As Byte
    Dim result() As Byte
    Using md5 As New MD5CryptoServiceProvider

    ' An empty input is returned as is, so callers receive a zero-length array.
    If UBound(Data) = -1 Then Return Data
    ReDim tempkey(UBound(key) + 4)
    ReDim result(UBound(Data))
    Array.Copy(key, 0, tempkey, 4, UBound(key) + 1)

    i = 0
    j = 0
    remaining = UBound(Data) + 1
    Do
      Array.Copy(BitConverter.GetBytes(i), 0, tempkey, 0, 4)
      temp = md5.ComputeHash(tempkey)
      Dim stoppoint As Integer
      If remaining > 16 Then
        stoppoint = 15
      Else
        stoppoint = remaining - 1
      End If
      For x As Integer = 0 To stoppoint
        result(j) = Data(j) Xor temp(x)
        j += 1
        remaining -= 1
      Next x
      i += 1
    Loop Until remaining <= 0
    Return result
    End Using

  End Function

End Class
End Namespace

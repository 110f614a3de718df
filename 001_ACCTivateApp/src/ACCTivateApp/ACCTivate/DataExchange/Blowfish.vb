Imports System.Text
Imports Org.BouncyCastle.Crypto.Engines
Imports Org.BouncyCastle.Crypto.Parameters

Namespace ACCTivateApp.ACCTivate.DataExchange

  ''' <summary>
  ''' Blowfish in ECB mode keyed with the key's text (at most 56 bytes are used); the cipher itself
  ''' is BouncyCastle's. Decrypt takes base64 ciphertext padded with zero bytes and returns the
  ''' text without that padding.
  ''' </summary>
  Public Class Blowfish
    Private m_Key As Byte()

    Public Sub New(ByVal Key As String)
      m_Key = Encoding.ASCII.GetBytes(Key)
      If m_Key.Length > 56 Then ReDim Preserve m_Key(55)
    End Sub

    Public Function Decrypt(ByVal Value As String) As String
      Dim Engine As New BlowfishEngine()
      Engine.Init(False, New KeyParameter(m_Key))
      Dim Data() As Byte = Convert.FromBase64String(Value)
      Dim Result(Data.Length - 1) As Byte
      For Offset As Integer = 0 To Data.Length - 8 Step 8
        Engine.ProcessBlock(Data, Offset, Result, Offset)
      Next
      Return Encoding.Default.GetString(Result).TrimEnd(vbNullChar)
    End Function
  End Class

End Namespace

Imports Org.BouncyCastle.Crypto.Engines
Imports Org.BouncyCastle.Crypto.Parameters

Namespace ACCTivateApp.ACCTivate.DataExchange

  ''' <summary>
  ''' Blowfish in ECB mode under a text key, the form in which Magento stores card numbers: the
  ''' ciphertext in base64, the plain text filled with zero bytes to whole blocks. Keys longer than
  ''' Blowfish's 56 bytes are cut to 56, as Magento's cipher library does.
  ''' </summary>
  Public Class Blowfish

    Private m_Key() As Byte

    Public Sub New(ByVal Key As String)
      m_Key = System.Text.Encoding.UTF8.GetBytes(Key).Take(56).ToArray()
    End Sub

    Public Function Decrypt(ByVal Value As String) As String
      Dim Data() As Byte = Convert.FromBase64String(Value)
      Dim Engine As New BlowfishEngine()
      Engine.Init(False, New KeyParameter(m_Key))
      Dim Output(Data.Length - 1) As Byte
      For i As Integer = 0 To Data.Length - 8 Step 8
        Engine.ProcessBlock(Data, i, Output, i)
      Next
      Return System.Text.Encoding.UTF8.GetString(Output).TrimEnd(vbNullChar)
    End Function

  End Class

End Namespace

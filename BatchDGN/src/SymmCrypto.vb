Option Strict On

''' <summary>
''' Wraps one symmetric algorithm instance and converts strings to Base64 ciphertext and back,
''' deriving key and IV bytes from strings sized to the algorithm.
''' </summary>
Public Class SymmCrypto

  ''' <summary>
  ''' Encrypt and Decrypt share this instance, and each call overwrites its Key and IV before
  ''' creating a transform.
  ''' </summary>
  Private mobjCryptoService As System.Security.Cryptography.SymmetricAlgorithm

  Public Enum SymmProvEnum As Integer
    Des
    Rc2
    Rijndael
    TripleDES
  End Enum

  ''' <summary>
  ''' A value outside the four cases leaves the field Nothing, so later calls would fail.
  ''' </summary>
  Public Sub New(ByVal NetSelected As SymmProvEnum)

    Select Case NetSelected
      Case SymmProvEnum.Des
        mobjCryptoService = New System.Security.Cryptography.DESCryptoServiceProvider
      Case SymmProvEnum.Rc2
        mobjCryptoService = New System.Security.Cryptography.RC2CryptoServiceProvider
      Case SymmProvEnum.Rijndael
        mobjCryptoService = New System.Security.Cryptography.RijndaelManaged
      Case SymmProvEnum.TripleDES
        mobjCryptoService = New System.Security.Cryptography.TripleDESCryptoServiceProvider
    End Select

  End Sub

  Public Sub New(ByVal ServiceProvider As System.Security.Cryptography.SymmetricAlgorithm)

    mobjCryptoService = ServiceProvider

  End Sub

  ''' <summary>
  ''' GenerateKey is used only to learn the default key length, for example 8 bytes for DES. The
  ''' string is then cut or space-padded to that many characters before ASCII encoding, so "abc"
  ''' becomes "abc" plus five spaces.
  ''' </summary>
  Private Function GetLegalKey(ByVal Key As String) As Byte()
    Dim sTemp As String
    Dim bytKey() As Byte
    Dim lLen As Integer

    sTemp = Key
    mobjCryptoService.GenerateKey()
    bytKey = mobjCryptoService.Key
    lLen = bytKey.Length
    If sTemp.Length > lLen Then
      sTemp = sTemp.Substring(0, lLen)
    ElseIf sTemp.Length < lLen Then
      sTemp = sTemp.PadRight(lLen, CChar(" "))
    End If
    Return System.Text.Encoding.ASCII.GetBytes(sTemp)

  End Function

  ''' <summary>
  ''' Applies the same sizing rule as GetLegalKey to a fixed literal, so Encrypt and Decrypt get the
  ''' same IV for a given algorithm.
  ''' </summary>
  Private Function GetLegalIV() As Byte()

    Dim sTemp As String
    Dim bytIV() As Byte
    Dim lLen As Integer

    sTemp = "QƲ�c"
    mobjCryptoService.GenerateIV()
    bytIV = mobjCryptoService.IV
    lLen = bytIV.Length
    If sTemp.Length > lLen Then
      sTemp = sTemp.Substring(0, lLen)
    ElseIf sTemp.Length < lLen Then
      sTemp = sTemp.PadRight(lLen, CChar(" "))
    End If
    Return System.Text.Encoding.ASCII.GetBytes(sTemp)

  End Function

  Public Function Encrypt(ByVal Source As String, ByVal Key As String) As String

    Dim bytIn() As Byte
    Dim bytOut() As Byte
    Dim ms As System.IO.MemoryStream
    Dim cs As System.Security.Cryptography.CryptoStream
    Dim transform As System.Security.Cryptography.ICryptoTransform

    ' StreamReader in Decrypt reads UTF8 by default, which matches this encoding.
    bytIn = System.Text.Encoding.UTF8.GetBytes(Source)
    ms = New System.IO.MemoryStream

    mobjCryptoService.Key = GetLegalKey(Key)
    mobjCryptoService.IV = GetLegalIV()
    transform = mobjCryptoService.CreateEncryptor()

    cs = New System.Security.Cryptography.CryptoStream(ms, transform, _
        System.Security.Cryptography.CryptoStreamMode.Write)

    cs.Write(bytIn, 0, bytIn.Length)
    ' Writes the padded final block; without it ToArray would miss trailing bytes.
    cs.FlushFinalBlock()
    ms.Close()

    ' MemoryStream.ToArray still works after Close.
    bytOut = ms.ToArray

    Return System.Convert.ToBase64String(bytOut)

  End Function

  Public Function Decrypt(ByVal Source As String, ByVal Key As String) As String

    Dim bytIn() As Byte
    Dim ms As System.IO.MemoryStream
    Dim cs As System.Security.Cryptography.CryptoStream
    Dim encrypt As System.Security.Cryptography.ICryptoTransform
    Dim sr As System.IO.StreamReader

    ' Nothing, empty and one-character inputs return an empty string without Base64 decoding.
    If Len(Source) <= 1 Then
      Return ""
    End If

    bytIn = System.Convert.FromBase64String(Source)
    ms = New System.IO.MemoryStream(bytIn, 0, bytIn.Length)

    ' Key and IV must be derived exactly as in Encrypt, or decryption fails or yields garbage.
    mobjCryptoService.Key = GetLegalKey(Key)
    mobjCryptoService.IV = GetLegalIV()
    encrypt = mobjCryptoService.CreateDecryptor()
    cs = New System.Security.Cryptography.CryptoStream(ms, encrypt, System.Security.Cryptography.CryptoStreamMode.Read)
    sr = New System.IO.StreamReader(cs)

    Return sr.ReadToEnd

  End Function

End Class

' Encrypts strings into Base64 ciphertext and decrypts them back, using a key stretched from a
' pass phrase. Every function derives the key with Rfc2898DeriveBytes (PBKDF2) from the pass
' phrase, the ASCII bytes of the salt and the iteration count. It takes the ASCII bytes of
' initVector as the IV and runs the cipher in CBC mode through a CryptoStream over a MemoryStream.
' Decryption recovers the text only when the pass phrase, salt, iterations, IV and key size all
' equal those used to encrypt.
Imports System
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Namespace Pelvera.Windows.Application.Text

  Public Class Cryptographer

    Public Shared Function AesEncrypt(ByVal plainText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
      ' ASCII turns non-ASCII characters into '?', and the 128-bit AES block needs exactly 16 IV
      ' bytes, so initVector should be 16 ASCII characters or CreateEncryptor throws.
      Dim initVectorBytes As Byte() = Encoding.ASCII.GetBytes(initVector)
      Dim saltBytes As Byte() = Encoding.ASCII.GetBytes(saltValue)
      ' UTF-8 lets any Unicode text round-trip, since the decrypt functions decode with UTF-8 as
      ' well.
      Dim plainTextBytes As Byte() = Encoding.UTF8.GetBytes(plainText)
      Dim password As New Rfc2898DeriveBytes(passPhrase, saltBytes, passwordIterations)
      ' keySize is in bits and the division gives bytes: 256 yields 32 bytes for AES-256 and 128
      ' yields 16; only 128, 192 or 256 give a key length AES accepts.
      Dim keyBytes As Byte() = password.GetBytes(keySize / 8)
      Dim symmetricKey As New AesCryptoServiceProvider
      symmetricKey.Mode = CipherMode.CBC
      Dim encryptor As ICryptoTransform = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes)
      Dim memStream As New MemoryStream()
      Dim cryptStream As New CryptoStream(memStream, encryptor, CryptoStreamMode.Write)
      cryptStream.Write(plainTextBytes, 0, plainTextBytes.Length)
      ' FlushFinalBlock pads and writes the last block, which would otherwise be missing; with the
      ' default PKCS7 padding a 5-byte plaintext becomes 16 cipher bytes, shown as 24 Base64
      ' characters.
      cryptStream.FlushFinalBlock()
      Dim cipherTextBytes As Byte() = memStream.ToArray()
      memStream.Close()
      cryptStream.Close()
      encryptor.Dispose()
      symmetricKey.Dispose()
      Dim cipherText As String = Convert.ToBase64String(cipherTextBytes)
      Return cipherText
    End Function

    Public Shared Function AesDecrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
      Dim initVectorBytes As Byte() = Encoding.ASCII.GetBytes(initVector)
      Dim saltBytes As Byte() = Encoding.ASCII.GetBytes(saltValue)
      ' Throws FormatException when cipherText is not valid Base64.
      Dim cipherTextBytes As Byte() = Convert.FromBase64String(cipherText)
      Dim password As New Rfc2898DeriveBytes(passPhrase, saltBytes, passwordIterations)
      Dim keyBytes As Byte() = password.GetBytes(keySize / 8)
      Dim symmetricKey As New AesCryptoServiceProvider()
      symmetricKey.Mode = CipherMode.CBC
      Dim decryptor As ICryptoTransform = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)
      Dim memStream As New MemoryStream(cipherTextBytes)
      Dim cryptStream As New CryptoStream(memStream, decryptor, CryptoStreamMode.Read)
      ' Padding makes the plaintext shorter than the ciphertext, so a buffer of cipher length
      ' always fits it; the 16 bytes from the example above hold 5 bytes of text.
      Dim plainTextBytes As Byte() = New Byte(cipherTextBytes.Length - 1) {}
      Dim decryptedByteCount As Integer = 0
      ' Read may return fewer bytes than asked, so reading repeats into the rest of the buffer
      ' until it returns 0; a wrong key or IV usually shows up here as a CryptographicException
      ' from the padding check.
      Dim bytesRead As Integer = cryptStream.Read(plainTextBytes, 0, plainTextBytes.Length)
      Do While bytesRead > 0
        decryptedByteCount += bytesRead
        bytesRead = cryptStream.Read(plainTextBytes, decryptedByteCount, plainTextBytes.Length - decryptedByteCount)
      Loop
      memStream.Close()
      cryptStream.Close()
      decryptor.Dispose()
      symmetricKey.Dispose()
      ' Decodes only the bytes actually read, leaving out the unused tail of the buffer.
      Dim plainText As String = Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)
      Return plainText
    End Function

    ''' <summary>
    ''' Same steps as AesEncrypt but with RijndaelManaged, whose default 128-bit block makes it the
    ''' same cipher as AES for these parameters.
    ''' </summary>
    Public Shared Function RijndaelEncrypt(ByVal plainText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
      Dim initVectorBytes As Byte() = Encoding.ASCII.GetBytes(initVector)
      Dim saltBytes As Byte() = Encoding.ASCII.GetBytes(saltValue)
      Dim plainTextBytes As Byte() = Encoding.UTF8.GetBytes(plainText)
      Dim password As New Rfc2898DeriveBytes(passPhrase, saltBytes, passwordIterations)
      Dim keyBytes As Byte() = password.GetBytes(keySize / 8)
      Dim symmetricKey As New RijndaelManaged
      symmetricKey.Mode = CipherMode.CBC
      Dim encryptor As ICryptoTransform = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes)
      Dim memStream As New System.IO.MemoryStream()
      Dim cryptStream As New CryptoStream(memStream, encryptor, CryptoStreamMode.Write)
      cryptStream.Write(plainTextBytes, 0, plainTextBytes.Length)
      cryptStream.FlushFinalBlock()
      Dim cipherTextBytes As Byte() = memStream.ToArray()
      memStream.Close()
      cryptStream.Close()
      Dim cipherText As String = Convert.ToBase64String(cipherTextBytes)
      Return cipherText
    End Function

    Public Shared Function RijndaelDecrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
      Dim initVectorBytes As Byte() = Encoding.ASCII.GetBytes(initVector)
      Dim saltBytes As Byte() = Encoding.ASCII.GetBytes(saltValue)
      Dim cipherTextBytes As Byte() = Convert.FromBase64String(cipherText)
      Dim password As New Rfc2898DeriveBytes(passPhrase, saltBytes, passwordIterations)
      Dim keyBytes As Byte() = password.GetBytes(keySize / 8)
      Dim symmetricKey As New RijndaelManaged
      symmetricKey.Mode = CipherMode.CBC
      Dim decryptor As ICryptoTransform = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)
      Dim memStream As New MemoryStream(cipherTextBytes)
      Dim cryptStream As New CryptoStream(memStream, decryptor, CryptoStreamMode.Read)
      Dim plainTextBytes As Byte() = New Byte(cipherTextBytes.Length - 1) {}
      Dim decryptedByteCount As Integer = 0
      Dim bytesRead As Integer = cryptStream.Read(plainTextBytes, 0, plainTextBytes.Length)
      Do While bytesRead > 0
        decryptedByteCount += bytesRead
        bytesRead = cryptStream.Read(plainTextBytes, decryptedByteCount, plainTextBytes.Length - decryptedByteCount)
      Loop
      memStream.Close()
      cryptStream.Close()
      Dim plainText As String = Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)
      Return plainText
    End Function

  End Class

End Namespace

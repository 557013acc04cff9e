' Encrypts and decrypts strings with Rijndael in CBC mode, using a key derived from a passphrase
' with PBKDF2 (Rfc2898DeriveBytes). Encryption goes from UTF-8 text to cipher bytes to Base64, and
' decryption reverses each step. A round trip only works when both calls get the same passphrase,
' salt, iteration count, IV string and key size. The IV and salt strings are encoded as ASCII. The
' IV must encode to exactly one block (16 bytes at the default 128-bit block size), or creating
' the transform throws.
Imports System
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography

Namespace Pelvera.Office.Application.Text

  Public Class Cryptographer

    Public Shared Function RijndaelEncrypt( _
        ByVal plainText As String, _
        ByVal passPhrase As String, _
        ByVal saltValue As String, _
        ByVal passwordIterations As Integer, _
        ByVal initVector As String, _
        ByVal keySize As Integer) As String

      Dim initVectorBytes As Byte()
      Dim saltValueBytes As Byte()
      Dim plainTextBytes As Byte()

      Dim derivedPassword As Rfc2898DeriveBytes
      Dim keyBytes As Byte()

      Dim symmetricKey As RijndaelManaged
      Dim encryptor As ICryptoTransform

      Dim memoryStream As MemoryStream
      Dim cryptoStream As CryptoStream

      Dim cipherTextBytes As Byte()

      initVectorBytes = Encoding.ASCII.GetBytes(initVector)

      saltValueBytes = Encoding.ASCII.GetBytes(saltValue)
      plainTextBytes = Encoding.UTF8.GetBytes(plainText)

      derivedPassword = New Rfc2898DeriveBytes(passPhrase, _
                                               saltValueBytes, _
                                               passwordIterations)

      ' keySize is in bits, so 256 gives 32 key bytes. Rijndael accepts only 16, 24 or 32 bytes,
      ' so only 128, 192 or 256 work here.
      keyBytes = derivedPassword.GetBytes(CInt(keySize / 8))

      symmetricKey = New RijndaelManaged
      ' Padding keeps the default PKCS7, so output grows to the next whole 16-byte block. A 5-byte
      ' plaintext becomes 16 cipher bytes and 24 Base64 characters, and a 16-byte plaintext
      ' becomes 32 cipher bytes.
      symmetricKey.Mode = CipherMode.CBC

      encryptor = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes)

      memoryStream = New MemoryStream
      cryptoStream = New CryptoStream(memoryStream, _
                                      encryptor, _
                                      CryptoStreamMode.Write)

      cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)
      ' FlushFinalBlock encrypts and writes the padded last block. Without it the final partial
      ' block would never reach memoryStream.
      cryptoStream.FlushFinalBlock()

      cipherTextBytes = memoryStream.ToArray()

      memoryStream.Close()
      cryptoStream.Close()

      Return Convert.ToBase64String(cipherTextBytes)
    End Function

    Public Shared Function RijndaelDecrypt( _
        ByVal cipherText As String, _
        ByVal passPhrase As String, _
        ByVal saltValue As String, _
        ByVal passwordIterations As Integer, _
        ByVal initVector As String, _
        ByVal keySize As Integer) As String

      Dim initVectorBytes As Byte()
      Dim saltValueBytes As Byte()
      Dim cipherTextBytes As Byte()

      Dim derivedPassword As Rfc2898DeriveBytes
      Dim keyBytes As Byte()

      Dim symmetricKey As RijndaelManaged
      Dim decryptor As ICryptoTransform

      Dim memoryStream As MemoryStream
      Dim cryptoStream As CryptoStream

      Dim plainTextBytes As Byte()

      Dim decryptedByteCount As Integer
      Dim plainText As String

      initVectorBytes = Encoding.ASCII.GetBytes(initVector)
      saltValueBytes = Encoding.ASCII.GetBytes(saltValue)

      ' Text that is not valid Base64 throws here, and this method does not catch it.
      cipherTextBytes = Convert.FromBase64String(cipherText)

      derivedPassword = New Rfc2898DeriveBytes(passPhrase, _
                                               saltValueBytes, _
                                               passwordIterations)

      ' The same passphrase, salt, iterations and size give the same key bytes as in
      ' RijndaelEncrypt, which is what makes decryption match.
      keyBytes = derivedPassword.GetBytes(CInt(keySize / 8))

      symmetricKey = New RijndaelManaged
      symmetricKey.Mode = CipherMode.CBC

      decryptor = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)

      memoryStream = New MemoryStream(cipherTextBytes)
      cryptoStream = New CryptoStream(memoryStream, _
                                      decryptor, _
                                      CryptoStreamMode.Read)

      ' Padded plaintext is never longer than the ciphertext, so this buffer is large enough. Read
      ' is called until it returns 0, and only the bytes actually read are decoded.
      ReDim plainTextBytes(cipherTextBytes.Length - 1)
      Dim bytesRead As Integer = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length)
      Do While bytesRead > 0
        decryptedByteCount += bytesRead
        bytesRead = cryptoStream.Read(plainTextBytes, decryptedByteCount, plainTextBytes.Length - decryptedByteCount)
      Loop

      memoryStream.Close()
      cryptoStream.Close()

      ' The decrypting stream strips the PKCS7 padding before returning its last bytes, so
      ' decryptedByteCount counts only real plaintext. Bytes past it in the buffer stay zero and
      ' are not decoded.
      plainText = Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)

      Return plainText
    End Function

  End Class

End Namespace

/*
 * Encrypts and decrypts strings with AES in CBC mode, using a key derived from a pass phrase and
 * salt by PBKDF2 (Rfc2898DeriveBytes). The IV is the ASCII bytes of a string, text is handled as
 * UTF-8 and cipher text travels as Base64. Decrypt reverses Encrypt only when both get the same
 * pass phrase, salt, iteration count, init vector and key size.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace Encryption
{
	public class AesEncryption
	{
		/// <summary>
		/// Encrypts string using Rijndael algorithm.
		/// </summary>
		/// <param name="plainText"></param>
		/// <param name="passPhrase"></param>
		/// <param name="saltValue"></param>
		/// <param name="passwordIterations"></param>
		/// <param name="initVector"></param>
		/// <param name="keySize"></param>
		/// <returns></returns>
		public static string Encrypt(string plainText, string passPhrase, string saltValue, int passwordIterations, string initVector, int keySize)
		{
			// The IV must be exactly 16 bytes, the AES block size, so initVector needs 16 ASCII
			// characters or creating the transform throws.
			byte[] bytes = Encoding.ASCII.GetBytes(initVector);
			byte[] bytes2 = Encoding.ASCII.GetBytes(saltValue);
			byte[] bytes3 = Encoding.UTF8.GetBytes(plainText);
			// keySize is in bits and divided by 8 to get the byte count asked of PBKDF2. For
			// example, 256 gives a 32-byte key; AES accepts only 128, 192 or 256 bits.
			byte[] bytes4 = new Rfc2898DeriveBytes(passPhrase, bytes2, passwordIterations).GetBytes(keySize / 8);
			ICryptoTransform transform = new AesCryptoServiceProvider
			{
				Mode = CipherMode.CBC
			}.CreateEncryptor(bytes4, bytes);
			MemoryStream memoryStream = new MemoryStream();
			CryptoStream cryptoStream = new CryptoStream(memoryStream, transform, CryptoStreamMode.Write);
			cryptoStream.Write(bytes3, 0, bytes3.Length);
			// FlushFinalBlock writes the last, padded block; without it the output lacks its final
			// bytes. With the default PKCS7 padding, 5 plaintext bytes become 16 cipher bytes, or
			// 24 Base64 characters.
			cryptoStream.FlushFinalBlock();
			byte[] inArray = memoryStream.ToArray();
			memoryStream.Close();
			cryptoStream.Close();
			return Convert.ToBase64String(inArray);
		}

		/// <summary>
		/// Decrypts specified ciphertext using Rijndael symmetric key algorithm.
		/// </summary>
		/// <param name="cipherText"></param>
		/// <param name="passPhrase"></param>
		/// <param name="saltValue"></param>
		/// <param name="passwordIterations"></param>
		/// <param name="initVector"></param>
		/// <param name="keySize"></param>
		/// <returns></returns>
		public static string Decrypt(string cipherText, string passPhrase, string saltValue, int passwordIterations, string initVector, int keySize)
		{
			byte[] bytes = Encoding.ASCII.GetBytes(initVector);
			byte[] bytes2 = Encoding.ASCII.GetBytes(saltValue);
			// Text that is not valid Base64 makes this throw, and the exception reaches the
			// caller.
			byte[] array = Convert.FromBase64String(cipherText);
			byte[] bytes3 = new Rfc2898DeriveBytes(passPhrase, bytes2, passwordIterations).GetBytes(keySize / 8);
			ICryptoTransform transform = new AesCryptoServiceProvider
			{
				Mode = CipherMode.CBC
			}.CreateDecryptor(bytes3, bytes);
			MemoryStream memoryStream = new MemoryStream(array);
			CryptoStream cryptoStream = new CryptoStream(memoryStream, transform, CryptoStreamMode.Read);
			// PKCS7 padding adds at least one byte, so the plaintext is always shorter than the
			// cipher text and fits this buffer. Only the count of bytes Read reports is decoded.
			byte[] array2 = new byte[array.Length - 1];
			int count = cryptoStream.Read(array2, 0, array2.Length);
			memoryStream.Close();
			cryptoStream.Close();
			return Encoding.UTF8.GetString(array2, 0, count);
		}
	}
}

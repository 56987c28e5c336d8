Option Explicit On
Option Strict On

Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Module modEncry
	Private passPhrase As String = "<passphrase>"        ' can be any string
	'used to hash your password
	Private saltValue As String = "<salt-value>"        ' can be any string
	'should be at least 7 characters for security
	Private passwordIterations As Integer = 2
	' can be any number
	'specifies the number of iterations to perform during hashing
	Private initVector As String = "<init-vector-16>"
	' must be 16 bytes
	Private keySize As Integer = 256
	' 128 is moderately secure and  can be 128, 192, or 256
	'size of encryption key to produce


	Public Function Encrypt(ByVal plainText As String) As String

		Try

			Dim initVectorBytes As Byte()
			initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector)

			Dim saltValueBytes As Byte()
			saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue)
			'convert our plaintext into a byte array
			'let us assume that plaintext contains UTF8-encoded characters
			Dim plainTextBytes As Byte()
			plainTextBytes = System.Text.Encoding.UTF8.GetBytes(plainText)
			'first, we must create a password, from which the key will be
			'derived
			'this password will be generated from the specified passphrase and
			'salt value
			Dim password As New Rfc2898DeriveBytes(passPhrase, saltValueBytes, passwordIterations)


			'use the password to generate pseudo-random bytes for the encryption
			'key specify the size of the key in bytes (instead of bits)
			Dim keyBytes As Byte()
			keyBytes = password.GetBytes(keySize \ 8)

			'create uninitialized Rijndael encryption object
			Dim symmetricKey As New RijndaelManaged()
			'it is reasonable to set encryption mode to Cipher Block Chaining
			'(CBC)use default options for other symmetric key parameters
			symmetricKey.Mode = CipherMode.CBC
			symmetricKey.Padding = PaddingMode.ISO10126

			'generate encryptor from the existing key bytes and initialization
			'vector
			'key size will be defined based on the number of the key bytes
			Dim encryptor As ICryptoTransform
			encryptor = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes)

			'define memory stream which will be used to hold encrypted data
			Dim memoryStream As New MemoryStream()

			'define cryptographic stream which writes into the memory stream
			Dim cryptoStream As New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)

			'start encrypting
			cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)

			'finish encrypting
			cryptoStream.FlushFinalBlock()

			'convert our encrypted data from a memory stream into a byte array
			Dim cipherTextBytes As Byte()
			cipherTextBytes = memoryStream.ToArray()

			'close both streams
			memoryStream.Close()
			cryptoStream.Close()

			'convert encrypted data into a base64-encoded string
			Dim cipherText As String
			cipherText = Convert.ToBase64String(cipherTextBytes)

			'return encrypted string
			Encrypt = cipherText

		Catch ex As Exception
			Return ""
		End Try

	End Function

	Public Function Decrypt(ByVal cipherText As String) As String
		Try

			Dim initVectorBytes As Byte()
			initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector)

			Dim saltValueBytes As Byte()
			saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue)

			'convert our ciphertext into a byte array
			Dim cipherTextBytes As Byte()
			cipherTextBytes = Convert.FromBase64String(cipherText)

			'first, we must create a password, from which the key will be derived
			'this password will be generated from the specified passphrase and
			'salt value
			Dim password As New Rfc2898DeriveBytes(passPhrase, saltValueBytes, passwordIterations)


			'use the password to generate pseudo-random bytes for the encryption
			'key specify the size of the key in bytes (instead of bits)
			Dim keyBytes As Byte()
			keyBytes = password.GetBytes(keySize \ 8)

			'create uninitialized Rijndael encryption object
			Dim symmetricKey As New RijndaelManaged()
			'it is reasonable to set encryption mode to Cipher Block Chaining
			'(CBC)use default options for other symmetric key parameters
			symmetricKey.Mode = CipherMode.CBC
			symmetricKey.Padding = PaddingMode.ISO10126

			'generate decryptor from the existing key bytes and initialization
			'vector
			' key size will be defined based on the number of the key bytes
			Dim decryptor As ICryptoTransform
			decryptor = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)

			'define memory stream which holds the encrypted data
			Dim memoryStream As New MemoryStream(cipherTextBytes)

			'define cryptographic stream which reads from the memory stream
			Dim cryptoStream As New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)

			'since at this point we don't know what the size of decrypted data
			'will be allocate the buffer long enough to hold ciphertext
			'plaintext is never longer than ciphertext
			'start decrypting
			Dim plainTextBytes As Byte()
			ReDim plainTextBytes(cipherTextBytes.Length - 1)
			Dim decryptedByteCount As Integer
			decryptedByteCount = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length)

			'close both streams
			memoryStream.Close()
			cryptoStream.Close()

			'convert decrypted data into a string   
			'let us assume that the original plaintext string was UTF8-encoded
			Decrypt = System.Text.Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)
		Catch ex As Exception
			Return ""
		End Try
	End Function
End Module

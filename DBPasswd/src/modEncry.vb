''' <summary>
''' Encrypts and decrypts strings with Rijndael in CBC mode using ISO10126 padding. The key is
''' derived through Rfc2898DeriveBytes from the module's passphrase, salt and iteration count.
''' Encrypt turns UTF-8 bytes into Base64 ciphertext, and Decrypt reverses each step. Both methods
''' build the key and IV from the same fields, so text from Encrypt decrypts only while those fields
''' stay unchanged. Props uses Decrypt to read its password file.
''' </summary>
Module modEncry
	Private passPhrase As String = "<passphrase>"            ' can be any string
	Private saltValue As String = "<salt-placeholder>"        ' can be any string
	Private passwordIterations As Integer = 2                  ' can be any number
	Private initVector As String = "@1B2c3D4e5F6g7H8" ' must be 16 bytes
	Private keySize As Integer = 256                ' can be 192 or 128

	Public Function Encrypt(ByVal plainText As String) As String
		Dim initVectorBytes As Byte() = Text.Encoding.ASCII.GetBytes(initVector)
		Dim saltValueBytes As Byte() = Text.Encoding.ASCII.GetBytes(saltValue)

		Dim plainTextBytes As Byte() = System.Text.UTF8Encoding.UTF8.GetBytes(plainText)

		Dim password As New System.Security.Cryptography.Rfc2898DeriveBytes(passPhrase, saltValueBytes, passwordIterations)

		' Bits become bytes here: 256 gives a 32-byte key, and 128 gives 16.
		Dim keyBytes As Byte() = password.GetBytes(keySize \ 8)

		Dim symmetricKey As New System.Security.Cryptography.RijndaelManaged
		symmetricKey.Mode = System.Security.Cryptography.CipherMode.CBC
		symmetricKey.Padding = System.Security.Cryptography.PaddingMode.ISO10126

		Dim encryptor As System.Security.Cryptography.ICryptoTransform = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes)

		Dim memoryStream As System.IO.MemoryStream = New System.IO.MemoryStream
		Dim cryptoStream As New System.Security.Cryptography.CryptoStream(memoryStream, encryptor, System.Security.Cryptography.CryptoStreamMode.Write)

		cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)
		' FlushFinalBlock writes the last padded block. With 16-byte blocks, 5 plaintext bytes
		' become 16 ciphertext bytes, and 16 become 32.
		cryptoStream.FlushFinalBlock()

		Dim cipherTextBytes As Byte() = memoryStream.ToArray()

		memoryStream.Close()
		cryptoStream.Close()

		Dim cipherText As String = Convert.ToBase64String(cipherTextBytes)

		Return cipherText
	End Function

	Public Function Decrypt(ByVal cipherText As String) As String
		Dim initVectorBytes As Byte() = Text.Encoding.ASCII.GetBytes(initVector)
		Dim saltValueBytes As Byte() = Text.Encoding.ASCII.GetBytes(saltValue)

		' Input that is not valid Base64 throws a FormatException.
		Dim cipherTextBytes As Byte() = Convert.FromBase64String(cipherText)

		Dim password As New System.Security.Cryptography.Rfc2898DeriveBytes(passPhrase, saltValueBytes, passwordIterations)

		Dim keyBytes As Byte() = password.GetBytes(keySize \ 8)

		Dim symmetricKey As New System.Security.Cryptography.RijndaelManaged
		symmetricKey.Mode = System.Security.Cryptography.CipherMode.CBC
		symmetricKey.Padding = System.Security.Cryptography.PaddingMode.ISO10126

		Dim decryptor As System.Security.Cryptography.ICryptoTransform = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)

		Dim memoryStream As System.IO.MemoryStream = New System.IO.MemoryStream(cipherTextBytes)

		Dim cryptoStream As New System.Security.Cryptography.CryptoStream(memoryStream, decryptor, System.Security.Cryptography.CryptoStreamMode.Read)

		' A buffer as long as the ciphertext is enough, because removing the padding leaves fewer
		' plaintext bytes.
		Dim plainTextBytes(cipherTextBytes.Length - 1) As Byte

		Dim decryptedByteCount As Integer = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length)

		memoryStream.Close()
		cryptoStream.Close()

		' Only the first decryptedByteCount bytes are decoded, so the unused tail of the buffer is
		' ignored.
		Dim plainText As String = System.Text.UTF8Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)

		Return plainText
	End Function
End Module

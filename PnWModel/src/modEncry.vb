Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Public Module modEncry
    Private passPhrase As String = "PASSPHRASE_PLACEHOLDER"
    Private saltValue As String = "SALT_PLACEHOLDER"
    Private passwordIterations As Integer = 2
    Private initVector As String =
          "IV_PLACEHOLDER16" ' must be 16 bytes
    Private keySize As Integer = 256                ' can be 192 or 128

    Public Function Encrypt(ByVal plainText As String) As String
        'Encrypts a string. Returns an empty string if the plainText is Nothing.
        Dim initVectorBytes As Byte()
        Dim saltValueBytes As Byte()
        Dim plainTextBytes As Byte()

        Try


            ' convert strings into byte arrays
            ' let us assume that strings only contain ASCII codes (if
            ' strings contain unicode characters, use Unicode class)
            initVectorBytes = Encoding.ASCII.GetBytes(initVector)

            saltValueBytes = Encoding.ASCII.GetBytes(saltValue)

            ' convert our plain text into a byte array
            ' let us assume that plain text contains UTF8-encoded characters
            plainTextBytes = Encoding.UTF8.GetBytes(plainText)

            ' first, we must create a password, from which the key will be
            ' derived. this password will be generated from the specified
            ' passphrase and salt value. password creation can be done in
            ' several iterations.
            Dim password As New Rfc2898DeriveBytes(passPhrase,
            saltValueBytes,
            passwordIterations)

            ' use the password to generate pseudo-random bytes for the encryption
            ' key. specify the size of the key in bytes (instead of bits)
            Dim keyBytes As Byte() = password.GetBytes(keySize \ 8)

            ' create uninitialized Rijndael encryption object
            Dim symmetricKey As New RijndaelManaged()

            ' it is reasonable to set encryption mode to Cipher Block Chaining
            ' (CBC). Use default options for other symmetric key parameters
            symmetricKey.Mode = CipherMode.CBC
            symmetricKey.Padding = PaddingMode.ISO10126

            ' generate encryptor from the existing key bytes and initialization
            ' vector. key size will be defined based on the number of the key
            ' bytes
            Dim encryptor As ICryptoTransform = symmetricKey.CreateEncryptor(keyBytes,
            initVectorBytes)

            ' define memory stream which will be used to hold encrypted data
            Dim memoryStream As New MemoryStream()

            ' define cryptographic stream which will be used to encrypt data
            Dim cryptoStream As New CryptoStream(memoryStream,
            encryptor,
            CryptoStreamMode.Write)

            ' start encrypting
            cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)

            ' finish encrypting
            cryptoStream.FlushFinalBlock()

            ' convert our encrypted data from a memory stream into a byte array
            Dim cipherTextBytes As Byte() = memoryStream.ToArray()

            ' close both streams
            memoryStream.Close()
            cryptoStream.Close()


            ' convert encrypted data into a base64-encoded string
            Dim CIPHERTEXT As String = Convert.ToBase64String(cipherTextBytes)

            ' return encrypted string
            Encrypt = CIPHERTEXT
        Catch ex As Exception
            Encrypt = ""
        End Try
    End Function


    Public Function Decrypt(ByVal cipherText As String) As String
        'Decrypts a string. Returns an empty string if the cipherText is Nothing.
        Dim initVectorBytes As Byte()
        Dim saltValueBytes As Byte()
        Dim cipherTextBytes As Byte()


        Try

            ' convert strings defining encryption key characteristics into byte
            ' arrays. let us assume that strings only contain ASCII codes.
            ' if strings include unicode characters, use Unicode encoding
            initVectorBytes = Encoding.ASCII.GetBytes(initVector)

            saltValueBytes = Encoding.ASCII.GetBytes(saltValue)

            ' convert our ciphertext into a byte array
            cipherTextBytes = Convert.FromBase64String(cipherText)

            ' first, we must create a password, from which the key will be 
            ' derive. this password will be generated from the specified 
            ' passphrase and salt value. password creation can be done in 
            ' several iterations.
            Dim password As New Rfc2898DeriveBytes(passPhrase,
            saltValueBytes,
            passwordIterations)

            ' use the password to generate pseudo-random bytes for the encryption
            ' key. specify the size of the key in bytes (instead of bits)
            Dim keyBytes As Byte() = password.GetBytes(keySize \ 8)

            ' create uninitialized Rijndael encryption object
            Dim symmetricKey As New RijndaelManaged()

            ' it is reasonable to set encryption mode to Cipher Block Chaining
            ' (CBC). Use default options for other symmetric key parameters.
            symmetricKey.Mode = CipherMode.CBC
            symmetricKey.Padding = PaddingMode.ISO10126


            ' generate decryptor from the existing key bytes and initialization 
            ' vector. key size will be defined based on the number of the key 
            ' bytes
            Dim decryptor As ICryptoTransform = symmetricKey.CreateDecryptor(keyBytes,
            initVectorBytes)

            ' define memory stream which will be used to hold encrypted data
            Dim memoryStream As New MemoryStream(cipherTextBytes)

            ' define cryptographic stream which will be used to decrypt data
            Dim cryptoStream As New CryptoStream(memoryStream,
            decryptor,
            CryptoStreamMode.Read)

            ' since at this point we don't know what the size of decrypted data
            ' will be, allocate the buffer long enough to hold ciphertext;
            ' plaintext is never longer than ciphertext
            Dim plainTextBytes As Byte() = New Byte(cipherTextBytes.Length - 1) {}

            ' start decrypting
            Dim decryptedByteCount As Integer = cryptoStream.Read(plainTextBytes,
            0,
            plainTextBytes.Length)

            ' close both streams
            memoryStream.Close()
            cryptoStream.Close()

            ' convert decrypted data into a string 
            Dim PLAINTEXT As String = Encoding.UTF8.GetString(plainTextBytes,
            0,
            decryptedByteCount)

            Decrypt = PLAINTEXT
        Catch ex As Exception
            Decrypt = ""
        End Try
    End Function

End Module

' Turns short strings into Base64 ciphertext and back. Each PropertyType has its own passphrase,
' and the key and IV are derived from that passphrase. Encrypt appends a fixed suffix and encodes
' the text as UTF-16. It then derives a 32-byte key and a 16-byte IV with PasswordDeriveBytes,
' using the passphrase's UTF-8 bytes as the salt, and runs Rijndael. Decrypt repeats the same
' derivation, in the same order, and then strips the suffix. The byte-array overloads do only the
' stream work and can be called directly with any key and IV.
Option Explicit On
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

Namespace utility
    Friend Class PropertyProtector
        Private Shared mPassDatCustomerData As String = "<customer-data-passphrase>"
        Private Shared mPassDatProxyPassword As String = "<proxy-password-passphrase>"
        ''' <summary>
        ''' Decrypt removes exactly this many characters from the end, so changing it makes older
        ''' ciphertext come back with the wrong tail.
        ''' </summary>
        Private Shared mAppendedText As String = "AngehängterText"

        Public Enum PropertyType
            CustomerData = 1
            ProxyPassword = 2
        End Enum


        Public Shared Function Encrypt(ByVal clearText As String, ByRef uPropertyType As PropertyType) As String

            ' Example: "abc" plus the 15-character suffix is 18 UTF-16 characters, or 36 bytes.
            ' PKCS7 padding takes that to 48 bytes, three 16-byte blocks, which encode as 64
            ' Base64 characters.
            clearText += mAppendedText
            Dim clearBytes As Byte() = Encoding.Unicode.GetBytes(clearText)
            Dim saltBytes As Byte() = New Byte(13) {}
            Dim utf8 As New UTF8Encoding()

            saltBytes = utf8.GetBytes(mixPass(getPass(uPropertyType)))
            Dim encryptedData As Byte()
            Dim pdb As New PasswordDeriveBytes(mixPass(getPass(uPropertyType)), saltBytes)
            ' Two GetBytes calls on one PasswordDeriveBytes return successive output: the first 32
            ' bytes become the key and the next 16 the IV. Decrypt must ask for them in the same
            ' order and sizes.
            encryptedData = Encrypt(clearBytes, pdb.GetBytes(32), pdb.GetBytes(16))

            Return Convert.ToBase64String(encryptedData)
        End Function

        Private Shared Function mixPass(ByVal uPass As String) As String
            Return uPass
        End Function

        Public Shared Function Encrypt(ByVal clearData As Byte(), ByVal Key As Byte(), ByVal IV As Byte()) As Byte()
            Dim ms As New MemoryStream()
            Dim alg As Rijndael = Rijndael.Create()
            alg.Key = Key
            alg.IV = IV
            ' Closing the CryptoStream writes the final padded block. Reading ms before Close
            ' would miss it. MemoryStream.ToArray still works after the stream is closed.
            Dim cs As New CryptoStream(ms, alg.CreateEncryptor(), CryptoStreamMode.Write)
            cs.Write(clearData, 0, clearData.Length)
            cs.Close()
            Dim encryptedData As Byte() = ms.ToArray()
            Return encryptedData
        End Function

        Public Shared Function Decrypt(ByVal cipherText As String, ByVal uPropertyType As PropertyType) As String
            ' An empty input returns an empty string before Base64 decoding is attempted.
            ' Non-Base64 text throws FormatException.
            If cipherText = "" Then
                Return ""
            End If
            Dim cipherBytes As Byte() = Convert.FromBase64String(cipherText)
            Dim saltBytes As Byte() = New Byte(13) {}
            Dim utf8 As New UTF8Encoding()

            ' The salt here comes from getPass, while Encrypt uses mixPass(getPass(...)). mixPass
            ' returns its input unchanged, so both give the same bytes only as long as it stays
            ' that way.
            saltBytes = utf8.GetBytes(getPass(uPropertyType))
            Dim decryptedData As Byte()
            Dim pdb As New PasswordDeriveBytes(mixPass(getPass(uPropertyType)), saltBytes)
            decryptedData = Decrypt(cipherBytes, pdb.GetBytes(32), pdb.GetBytes(16))

            Dim text As String = Encoding.Unicode.GetString(decryptedData)
            ' If the decrypted text is shorter than the suffix, Substring throws
            ' ArgumentOutOfRangeException. A wrong key usually fails earlier, with a padding
            ' CryptographicException when the stream closes.
            text = text.Substring(0, text.Length - mAppendedText.Length)
            Return text
        End Function

        Private Shared Function getPass(ByVal uPropertyType As PropertyType) As String
            Select Case uPropertyType
                Case PropertyType.CustomerData
                    Return mPassDatCustomerData
                Case PropertyType.ProxyPassword
                    Return mPassDatProxyPassword
                Case Else
                    Return ""
            End Select
        End Function


        Public Shared Function Decrypt(ByVal cipherData As Byte(), ByVal Key As Byte(), ByVal IV As Byte()) As Byte()
            Dim ms As New MemoryStream()
            Dim alg As Rijndael = Rijndael.Create()
            alg.Key = Key
            alg.IV = IV
            Dim cs As New CryptoStream(ms, alg.CreateDecryptor(), CryptoStreamMode.Write)
            cs.Write(cipherData, 0, cipherData.Length)
            cs.Close()
            Dim decryptedData As Byte() = ms.ToArray()
            Return decryptedData
        End Function

    End Class

End Namespace

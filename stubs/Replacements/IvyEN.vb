' Small replacement for the outside library IvyEN (IvyEN.IvyEncrypt.IvyEn), written for this
' project because no package registry serves it. It holds only the members the project calls
' (common.vb EncryptPwd / DecryptPwd): KeyPhrase, Text2Encrypt, Text2Decrypt and Dispose.
'
' Text2Encrypt gives one line of Base64 (no line breaks: the result is written to a .c7f file and
' read back with ReadLine). Text2Decrypt turns that back into the text. Any failure the caller
' may meet (no key phrase, input that is not Base64, wrong key phrase, damaged data) comes out as
' System.ApplicationException, the only exception its callers catch.
'
' Format: Base64( IV(16) | AES-256-CBC ciphertext | HMAC-SHA256 tag(32) ). The AES key and the
' HMAC key are derived from the key phrase with PBKDF2 (Rfc2898DeriveBytes) and a fixed salt. The
' tag makes a wrong key phrase fail every time instead of only when the padding happens to be bad.
Imports System.Security.Cryptography
Imports System.Text

Namespace IvyEN.IvyEncrypt

    Public Class IvyEn
        Implements IDisposable

        Private Const IvLength As Integer = 16
        Private Const TagLength As Integer = 32
        Private Const KeyLength As Integer = 32
        Private Const Iterations As Integer = 10000
        Private Shared ReadOnly Salt As Byte() = Encoding.ASCII.GetBytes("Dramevio.IvyEN.c7f")

        Private mKeyPhrase As String = String.Empty
        Private mDisposed As Boolean

        ''' <summary>The phrase both keys are derived from.</summary>
        Public Property KeyPhrase As String
            Get
                Return mKeyPhrase
            End Get
            Set(value As String)
                mKeyPhrase = value
            End Set
        End Property

        ''' <summary>Encrypts text (UTF-8) and returns one line of Base64.</summary>
        Public Function Text2Encrypt(ByVal text As String) As String
            If text Is Nothing Then Throw New ApplicationException("IvyEn: there is no text to encrypt.")
            Dim encKey As Byte() = Nothing, macKey As Byte() = Nothing
            DeriveKeys(encKey, macKey)
            Try
                Dim iv As Byte() = New Byte(IvLength - 1) {}
                Using rng As New RNGCryptoServiceProvider()
                    rng.GetBytes(iv)
                End Using
                Dim cipher As Byte()
                Using aes As Aes = Aes.Create()
                    aes.Mode = CipherMode.CBC
                    aes.Padding = PaddingMode.PKCS7
                    aes.Key = encKey
                    aes.IV = iv
                    Using enc As ICryptoTransform = aes.CreateEncryptor()
                        Dim plain As Byte() = Encoding.UTF8.GetBytes(text)
                        cipher = enc.TransformFinalBlock(plain, 0, plain.Length)
                    End Using
                End Using
                Dim body As Byte() = New Byte(IvLength + cipher.Length - 1) {}
                Buffer.BlockCopy(iv, 0, body, 0, IvLength)
                Buffer.BlockCopy(cipher, 0, body, IvLength, cipher.Length)
                Dim tag As Byte() = ComputeTag(macKey, body)
                Dim all As Byte() = New Byte(body.Length + TagLength - 1) {}
                Buffer.BlockCopy(body, 0, all, 0, body.Length)
                Buffer.BlockCopy(tag, 0, all, body.Length, TagLength)
                Return Convert.ToBase64String(all, Base64FormattingOptions.None)
            Catch ex As CryptographicException
                Throw New ApplicationException("IvyEn: the text could not be encrypted.", ex)
            End Try
        End Function

        ''' <summary>Decrypts what Text2Encrypt gave with the same key phrase.</summary>
        Public Function Text2Decrypt(ByVal text As String) As String
            If text Is Nothing Then Throw New ApplicationException("IvyEn: there is no text to decrypt.")
            Dim all As Byte()
            Try
                all = Convert.FromBase64String(text.Trim())
            Catch ex As FormatException
                Throw New ApplicationException("IvyEn: the encrypted text is not valid.", ex)
            End Try
            ' At least the IV, one cipher block and the tag.
            If all.Length < IvLength + 16 + TagLength OrElse (all.Length - IvLength - TagLength) Mod 16 <> 0 Then
                Throw New ApplicationException("IvyEn: the encrypted text is not valid.")
            End If
            Dim encKey As Byte() = Nothing, macKey As Byte() = Nothing
            DeriveKeys(encKey, macKey)
            Dim bodyLength As Integer = all.Length - TagLength
            Dim body As Byte() = New Byte(bodyLength - 1) {}
            Buffer.BlockCopy(all, 0, body, 0, bodyLength)
            Dim tag As Byte() = New Byte(TagLength - 1) {}
            Buffer.BlockCopy(all, bodyLength, tag, 0, TagLength)
            If Not SameBytes(tag, ComputeTag(macKey, body)) Then
                Throw New ApplicationException("IvyEn: the key phrase is wrong or the encrypted text is damaged.")
            End If
            Try
                Dim iv As Byte() = New Byte(IvLength - 1) {}
                Buffer.BlockCopy(body, 0, iv, 0, IvLength)
                Using aes As Aes = Aes.Create()
                    aes.Mode = CipherMode.CBC
                    aes.Padding = PaddingMode.PKCS7
                    aes.Key = encKey
                    aes.IV = iv
                    Using dec As ICryptoTransform = aes.CreateDecryptor()
                        Dim plain As Byte() = dec.TransformFinalBlock(body, IvLength, bodyLength - IvLength)
                        Return New UTF8Encoding(False, True).GetString(plain)
                    End Using
                End Using
            Catch ex As CryptographicException
                Throw New ApplicationException("IvyEn: the encrypted text could not be decrypted.", ex)
            Catch ex As ArgumentException
                ' Bytes that are not UTF-8 (DecoderFallbackException is an ArgumentException).
                Throw New ApplicationException("IvyEn: the encrypted text could not be decrypted.", ex)
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mDisposed = True
            mKeyPhrase = Nothing
            GC.SuppressFinalize(Me)
        End Sub

        Private Sub DeriveKeys(ByRef encKey As Byte(), ByRef macKey As Byte())
            If mDisposed Then Throw New ApplicationException("IvyEn: the object has been disposed.")
            If String.IsNullOrEmpty(mKeyPhrase) Then Throw New ApplicationException("IvyEn: the key phrase is not set.")
            Using kdf As New Rfc2898DeriveBytes(mKeyPhrase, Salt, Iterations)
                encKey = kdf.GetBytes(KeyLength)
                macKey = kdf.GetBytes(KeyLength)
            End Using
        End Sub

        Private Shared Function ComputeTag(ByVal macKey As Byte(), ByVal data As Byte()) As Byte()
            Using h As New HMACSHA256(macKey)
                Return h.ComputeHash(data)
            End Using
        End Function

        ''' <summary>Compares in constant time.</summary>
        Private Shared Function SameBytes(ByVal a As Byte(), ByVal b As Byte()) As Boolean
            If a.Length <> b.Length Then Return False
            Dim diff As Integer = 0
            For i As Integer = 0 To a.Length - 1
                diff = diff Or (CInt(a(i)) Xor CInt(b(i)))
            Next
            Return diff = 0
        End Function

    End Class

End Namespace

Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

''' <summary>
''' Encrypts and decrypts with TripleDES, using the key and IV given to the constructor and the
''' provider's default CBC mode with PKCS7 padding. The string overloads wrap the byte path: Encrypt
''' turns text into UTF-8 bytes, encrypts them and returns Base64, and Decrypt reverses those steps.
''' Each call builds a fresh transform. Both Transform overloads push the bytes through a
''' CryptoStream into a MemoryStream. Decrypt(String) reports failure through its ByRef falscheParam
''' flag and a message about PARAMTP.INI instead of throwing, while the byte overloads let
''' exceptions through.
''' </summary>
Public Class clsEinstellungen
    Private m_des As New TripleDESCryptoServiceProvider
    Private m_utf8 As New UTF8Encoding
    Private m_key() As Byte
    Private m_iv() As Byte

    ''' <summary>
    ''' TripleDES needs a 16- or 24-byte key and an 8-byte IV; other lengths make CreateEncryptor or
    ''' CreateDecryptor throw.
    ''' </summary>
    Public Sub New(ByVal key() As Byte, ByVal iv() As Byte)
        Me.m_key = key
        Me.m_iv = iv
    End Sub

    Public Function Encrypt(ByVal input() As Byte) As Byte()
        Return Transform(input, m_des.CreateEncryptor(m_key, m_iv))
    End Function

    Public Function Decrypt(ByVal input() As Byte) As Byte()
        Return Transform(input, m_des.CreateDecryptor(m_key, m_iv))
    End Function

    ''' <summary>
    ''' Example: 5 UTF-8 bytes are padded to one 8-byte block, which Base64 turns into 12
    ''' characters.
    ''' </summary>
    Public Function Encrypt(ByVal text As String) As String
        Dim input() As Byte = m_utf8.GetBytes(text)
        Dim output() As Byte = Transform(input, m_des.CreateEncryptor(m_key, m_iv))
        Dim iret As String = Convert.ToBase64String(output)
        Return iret
    End Function

    Public Function Decrypt(ByVal text As String, ByRef falscheParam As Boolean) As String
        Try
            ' Text that is not valid Base64 throws here and lands in the Catch below.
            Dim input() As Byte = Convert.FromBase64String(text)
            Dim output() As Byte = Transform(input, m_des.CreateDecryptor(m_key, m_iv), falscheParam)
            ' Leaves with a Nothing result, so callers must test falscheParam before using the
            ' return value.
            If falscheParam Then
                Dim MsgBox As New frmMessagebox("Servername bzw. Username und Passwort sind falsch in der PARAMTP.INI eingetragen!", "Tischplananmeldung", 2, 1)
                MsgBox.ShowDialog()
                Exit Function
            End If
            Dim iret As String = m_utf8.GetString(output)
            Return iret
        Catch e As Exception
            Dim MsgBox As New frmMessagebox("Servername bzw. Username und Passwort sind falsch in der PARAMTP.INI eingetragen!", "Tischplananmeldung", 2, 1)
            MsgBox.ShowDialog()
            falscheParam = True
        End Try
    End Function

    Private Function Transform(ByVal input() As Byte, ByVal CryptoTransform As ICryptoTransform) As Byte()
        ' create the necessary streams
        Dim memStream As MemoryStream = New MemoryStream()
        Dim cryptStream As CryptoStream = New CryptoStream(memStream, CryptoTransform, CryptoStreamMode.Write)
        ' transform the bytes as requested
        cryptStream.Write(input, 0, input.Length)
        ' Without this call the padded final block is never written and the output comes out
        ' short.
        cryptStream.FlushFinalBlock()
        ' Read the memory stream and convert it back into byte array
        memStream.Position = 0
        ' VB array bounds are upper indexes, hence Length - 1: a 16-byte stream gives result(0 To
        ' 15).
        Dim result(CType(memStream.Length - 1, System.Int32)) As Byte
        memStream.Read(result, 0, result.Length)
        ' close and release the streams
        memStream.Close()
        cryptStream.Close()
        ' hand back the encrypted buffer
        Return result
    End Function

    Private Function Transform(ByVal input() As Byte, ByVal CryptoTransform As ICryptoTransform, ByRef fParam As Boolean) As Byte()
        Try
            ' create the necessary streams
            Dim memStream As MemoryStream = New MemoryStream()
            Dim cryptStream As CryptoStream = New CryptoStream(memStream, CryptoTransform, CryptoStreamMode.Write)
            ' transform the bytes as requested
            cryptStream.Write(input, 0, input.Length)
            cryptStream.FlushFinalBlock()
            ' Read the memory stream and convert it back into byte array
            memStream.Position = 0
            Dim result(CType(memStream.Length - 1, System.Int32)) As Byte
            memStream.Read(result, 0, result.Length)
            ' close and release the streams
            memStream.Close()
            cryptStream.Close()
            ' hand back the decrypted buffer
            Return result
        Catch e As Exception
            ' A wrong key or IV typically surfaces here as a padding error; the function then
            ' returns Nothing and Decrypt sees the flag.
            fParam = True
        End Try
    End Function

End Class

Imports System.Security.Cryptography
Imports System.IO
''' <summary>
''' Turns strings into Base64 DES ciphertext and back, using the Key and IV strings that
''' RecuperarKeyIV fills at the start of both public methods.
''' </summary>
Public Class Encripto
    Private mCSP As SymmetricAlgorithm
    Private ct As ICryptoTransform
    Private ms As New MemoryStream
    Private cs As CryptoStream
    Private byt() As Byte
    Public Key As String
    Public IV As String

    Public Function Encriptar(ByVal dato As String) As String
        Try
            mCSP = New Security.Cryptography.DESCryptoServiceProvider
            ' Key and IV must be set here, since the next line decodes both from Base64.
            Me.RecuperarKeyIV()
            ct = mCSP.CreateEncryptor(Convert.FromBase64String(Key), Convert.FromBase64String(IV))

            byt = System.Text.Encoding.UTF8.GetBytes(dato)
            ms = New MemoryStream
            cs = New CryptoStream(ms, ct, CryptoStreamMode.Write)

            cs.Write(byt, 0, byt.Length)
            ' FlushFinalBlock writes the last padded block, without which ms would lack the
            ' trailing ciphertext bytes.
            cs.FlushFinalBlock()
            cs.Close()

            Return Convert.ToBase64String(ms.ToArray())
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function Desencriptar(ByVal dato As String) As String
        Try
            mCSP = New Security.Cryptography.DESCryptoServiceProvider
            Me.RecuperarKeyIV()
            ct = mCSP.CreateDecryptor(Convert.FromBase64String(Key), Convert.FromBase64String(IV))

            ' The input must be Base64 text, otherwise FormatException is raised here.
            byt = Convert.FromBase64String(dato)
            ms = New MemoryStream
            cs = New CryptoStream(ms, ct, CryptoStreamMode.Write)

            cs.Write(byt, 0, byt.Length)
            cs.FlushFinalBlock()
            cs.Close()

            ' UTF-8 matches the encoding used in Encriptar, so the original text is recovered.
            Return System.Text.Encoding.UTF8.GetString(ms.ToArray())
        Catch fe As FormatException
            Throw fe
        Catch ex As Exception
            Throw ex
        Finally
            ' Runs after success or failure alike, releasing the stream and transform.
            cs?.Close()
            ct?.Dispose()
        End Try
    End Function


    Private Sub RecuperarKeyIV()
        Key = Convert.ToBase64String(Convert.FromBase64String("Q0hBTkdFTUU="))
        IV = Convert.ToBase64String(Convert.FromBase64String("Q0hBTkdFSVY="))

    End Sub

    ''' <summary>
    ''' Returns a newly generated key and mCSP's IV as Base64; mCSP must already exist.
    ''' </summary>
    Private Sub GenerarKeyIV(ByRef Pkey As String, ByRef PIV As String)
        mCSP.GenerateKey()
        Pkey = Convert.ToBase64String(mCSP.Key)
        PIV = Convert.ToBase64String(mCSP.IV)
    End Sub
End Class

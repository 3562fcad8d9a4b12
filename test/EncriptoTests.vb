Imports ClsEncriptar
Imports Xunit

' Expected values come from openssl des-cbc under the key and IV that RecuperarKeyIV sets.
Public Class EncriptoTests
    <Fact>
    Public Sub EncriptarGivesDesCbcBase64()
        Assert.Equal("7MIPtrYI10R+InV+NDJyEQ==", New Encripto().Encriptar("hola mundo"))
    End Sub

    <Fact>
    Public Sub DesencriptarGivesUtf8TextBack()
        Assert.Equal("ñandú 123", New Encripto().Desencriptar("QoTxic8NkpwVbbkb1HmkXQ=="))
    End Sub

    <Fact>
    Public Sub DesencriptarRethrowsFormatExceptionOnNonBase64()
        Assert.Throws(Of FormatException)(Function() New Encripto().Desencriptar("no es base64!"))
    End Sub
End Class

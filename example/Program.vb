Imports ClsEncriptar

Module Program
    ' Usage: encriptar <text> | desencriptar <base64>
    Sub Main(args As String())
        Dim encripto As New Encripto()
        ' Any first argument other than exactly "encriptar", in any casing, takes the decrypt
        ' branch.
        If args(0) = "encriptar" Then
            Console.WriteLine(encripto.Encriptar(args(1)))
        Else
            ' Non-base64 input makes Desencriptar throw FormatException, as the tests show.
            Console.WriteLine(encripto.Desencriptar(args(1)))
        End If
    End Sub
End Module

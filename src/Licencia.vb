Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The licence check. How a valid licence is told is not known here, so every licence is
''' refused.
''' </summary>
Public Class Licencia

    Public Function VerificaLicencia(ByVal licencia As String, ByVal numSerie As String) As String
        If String.IsNullOrEmpty(licencia) Or String.IsNullOrEmpty(numSerie) Then
            Return "Falta el número de serie o la licencia. Genere el número de serie y solicite su licencia."
        End If
        Return "La licencia no corresponde a este número de serie."
    End Function

    Public Function validarEmail(ByVal email As String) As Boolean
        Return Regex.IsMatch(email, "^[^@\s]+@[^@\s]+\.[A-Za-z]{2,}$")
    End Function

    ''' <summary>
    ''' Four groups of four hexadecimal digits taken from the name and e-mail.
    ''' </summary>
    Public Function GeneraNumSerie(ByVal nombre As String, ByVal email As String) As String
        Dim resumen As Byte()
        Using sha As SHA1 = SHA1.Create()
            resumen = sha.ComputeHash(Encoding.UTF8.GetBytes(nombre.Trim().ToUpperInvariant() & "|" & email.Trim().ToLowerInvariant()))
        End Using
        Dim hex As String = BitConverter.ToString(resumen, 0, 8).Replace("-", "")
        Return hex.Substring(0, 4) & "-" & hex.Substring(4, 4) & "-" & hex.Substring(8, 4) & "-" & hex.Substring(12, 4)
    End Function

End Class

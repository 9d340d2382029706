Imports Macrofotografia
Imports Microsoft.Win32

''' <summary>
''' The start (1) and the licence dialog (2). The check refuses every licence.
''' </summary>
Public Class LicenciaTests

    <Fact>
    Public Sub ElArranqueBorraLosTemporalesYAbreElDialogoDeLicencia()
        Dim titulo As String = Nothing
        EnVentana(Sub() titulo = New frmLicencia().Text)
        Dim sobrante As String = Path.Combine(Path.GetTempPath(), "MacroTmp987654.jpg")
        File.WriteAllBytes(sobrante, New Byte() {1})
        Dim inicio As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Macrofotografia.exe") & """")
        inicio.UseShellExecute = False
        inicio.EnvironmentVariables("HOME") = CarpetaNueva("inicio")
        Dim programa As Process = Process.Start(inicio)
        Try
            Dim reloj As Stopwatch = Stopwatch.StartNew()
            Do Until Ventanas().Contains("""" & titulo & """")
                Assert.False(programa.HasExited)
                Assert.True(reloj.Elapsed.TotalSeconds < 60, "No se abrió el diálogo de licencia")
                Threading.Thread.Sleep(250)
            Loop
        Finally
            programa.Kill()
        End Try
        Assert.False(File.Exists(sobrante))
    End Sub

    Private Shared Function Ventanas() As String
        Dim info As New ProcessStartInfo("xwininfo", "-root -tree")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using p As Process = Process.Start(info)
            Dim salida As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return salida
        End Using
    End Function

    <Fact>
    Public Sub LaLicenciaSiempreSeRechaza()
        Dim lic As New Licencia
        Dim serie As String = lic.GeneraNumSerie("Ana García", "ana@ejemplo.es")
        Assert.NotEqual("Licencia correcta", lic.VerificaLicencia("", serie))
        Assert.NotEqual("Licencia correcta", lic.VerificaLicencia("ABCD-1234", serie))
        Assert.NotEqual(lic.VerificaLicencia("", serie), lic.VerificaLicencia("ABCD-1234", serie))
        Assert.NotEqual("Licencia correcta", lic.VerificaLicencia(serie, serie))
    End Sub

    <Fact>
    Public Sub ElNumeroDeSerieSaleDelNombreYElCorreo()
        EnVentana(Sub()
                      Configuracion(CarpetaNueva("licencia"))
                      Dim serie As String = Generar("Ana García", "ana@ejemplo.es")
                      Assert.Matches("^[0-9A-F]{4}(-[0-9A-F]{4}){3}$", serie)
                      Assert.Equal(serie, Generar("Ana García", "ana@ejemplo.es"))
                      Assert.NotEqual(serie, Generar("Ana García", "ana@ejemplo.com"))
                      Assert.NotEqual(serie, Generar("Ana Garcés", "ana@ejemplo.es"))
                      ' Campos de cuatro letras o menos, o un correo mal formado: nada cambia
                      Assert.Equal("", Generar("Ana", "ana@ejemplo.es"))
                      Assert.Equal("", Generar("Ana García", "a@b."))
                      Assert.Equal("", Generar("Ana García", "ana.ejemplo.es"))
                      Assert.Equal("", Generar("Ana García", "ana@ejemplo"))
                  End Sub)
    End Sub

    ''' <summary>
    ''' The serial the dialog shows after its button; the button stays usable only without one.
    ''' </summary>
    Private Shared Function Generar(ByVal nombre As String, ByVal correo As String) As String
        Dim dialogo As New frmLicencia
        dialogo.edNombre.Text = nombre
        dialogo.edEmail.Text = correo
        Llamar(dialogo, "btGeneraNumSerie_Click")
        Assert.Equal(dialogo.edNumSerie.Text = "", dialogo.btGeneraNumSerie.Enabled)
        Return dialogo.edNumSerie.Text
    End Function

    <Fact>
    Public Sub CerrarElDialogoGuardaLosCampos()
        EnVentana(Sub()
                      Configuracion(CarpetaNueva("licencia"))
                      Dim dialogo As New frmLicencia
                      dialogo.Show()
                      dialogo.edNombre.Text = "Ana García"
                      dialogo.edEmail.Text = "ana@ejemplo.es"
                      Llamar(dialogo, "btGeneraNumSerie_Click")
                      dialogo.edLicencia.Text = "ABCD-1234"
                      Dim serie As String = dialogo.edNumSerie.Text
                      dialogo.Close()
                      Dim clave As RegistryKey = Registry.CurrentUser.OpenSubKey(ClavePruebas)
                      Assert.Equal("Ana García", clave.GetValue("Usuario"))
                      Assert.Equal("ana@ejemplo.es", clave.GetValue("Email"))
                      Assert.Equal(serie, clave.GetValue("NumSerie"))
                      Assert.Equal("ABCD-1234", clave.GetValue("Licencia"))
                      ' Al abrirse de nuevo muestra lo guardado y ya no genera otro número
                      Dim otro As New frmLicencia
                      otro.Show()
                      Assert.Equal(serie, otro.edNumSerie.Text)
                      Assert.False(otro.btGeneraNumSerie.Enabled)
                      otro.Close()
                  End Sub)
    End Sub

End Class

Imports Macrofotografia
Imports Microsoft.Win32

''' <summary>
''' The start (1) and the licence dialog (2). The check refuses every licence.
''' </summary>
Public Class LicenciaTests

    <Fact>
    Public Sub ElArranqueBorraLosTemporalesYTrasElRechazoTerminaLimpio()
        Dim titulo As String = Nothing
        EnVentana(Sub() titulo = New frmLicencia().Text)
        Dim sobrante As String = Path.Combine(Path.GetTempPath(), "MacroTmp987654.jpg")
        File.WriteAllBytes(sobrante, New Byte() {1})
        Dim inicio As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Macrofotografia.exe") & """")
        inicio.UseShellExecute = False
        inicio.RedirectStandardError = True
        inicio.EnvironmentVariables("HOME") = CarpetaNueva("inicio")
        Dim programa As Process = Process.Start(inicio)
        Dim errores As Threading.Tasks.Task(Of String) = programa.StandardError.ReadToEndAsync()
        Try
            ' Sin licencia guardada: el diálogo y su mensaje al verificar, el rechazo, otra vez el
            ' diálogo y el cierre
            Pulsar("Verificar licencia", programa)
            Pulsar("OK", programa)
            CerrarVentana(titulo, programa)
            CerrarVentana("Macrofotografia", programa)
            CerrarVentana(titulo, programa)
            Assert.True(programa.WaitForExit(60000), "El programa no terminó")
        Finally
            If Not programa.HasExited Then programa.Kill()
        End Try
        Assert.False(File.Exists(sobrante))
        ' Mono's own keyboard set-up writes this line in some starts, whatever the program does.
        Assert.Equal("", errores.Result.Replace("Could not set X locale modifiers" & vbLf, ""))
        Assert.Equal(0, programa.ExitCode)
    End Sub

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal nombre As IntPtr) As IntPtr
    Private Declare Function XInternAtom Lib "libX11.so.6" (ByVal pantalla As IntPtr, ByVal nombre As String, ByVal soloSiExiste As Integer) As Long
    Private Declare Function XSendEvent Lib "libX11.so.6" (ByVal pantalla As IntPtr, ByVal ventana As Long, ByVal propagar As Integer, ByVal mascara As Long, ByVal evento() As Long) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal pantalla As IntPtr) As Integer

    Private Shared ReadOnly usadas As New HashSet(Of Long)

    ''' <summary>
    ''' The program's window with that name, once it shows, that was not used before; with
    ''' interior, the window inside it, which gets a button's mouse.
    ''' </summary>
    Private Shared Function Buscar(ByVal nombre As String, ByVal programa As Process, ByVal interior As Boolean) As Long
        Dim reloj As Stopwatch = Stopwatch.StartNew()
        Do
            Dim lineas As String() = Ventanas().Split(ControlChars.Lf).Select(Function(l) l.Trim()).ToArray()
            For i As Integer = 0 To lineas.Length - 3
                If lineas(i).StartsWith("0x") AndAlso lineas(i).Contains("""" & nombre & """") Then
                    Dim ventana As Long = Convert.ToInt64(lineas(If(interior, i + 2, i)).Split(" "c)(0), 16)
                    If usadas.Add(ventana) Then Return ventana
                End If
            Next
            Assert.False(programa.HasExited, "El programa terminó antes de mostrar " & nombre)
            Assert.True(reloj.Elapsed.TotalSeconds < 60, "No se abrió la ventana " & nombre)
            Threading.Thread.Sleep(250)
        Loop
    End Function

    ''' <summary>
    ''' Closes the program's window with that title, once it shows, as its close box does: Xvfb
    ''' has no window manager, so the window gets the WM_DELETE_WINDOW message itself.
    ''' </summary>
    Private Shared Sub CerrarVentana(ByVal titulo As String, ByVal programa As Process)
        Dim ventana As Long = Buscar(titulo, programa, False)
        Dim pantalla As IntPtr = XOpenDisplay(IntPtr.Zero)
        Dim evento(23) As Long
        evento(0) = 33 ' ClientMessage
        evento(3) = pantalla.ToInt64()
        evento(4) = ventana
        evento(5) = XInternAtom(pantalla, "WM_PROTOCOLS", 0)
        evento(6) = 32
        evento(7) = XInternAtom(pantalla, "WM_DELETE_WINDOW", 0)
        XSendEvent(pantalla, ventana, 0, 0, evento)
        XCloseDisplay(pantalla)
    End Sub

    ''' <summary>
    ''' Clicks the program's button with that text, once it shows: the left button pressed and
    ''' released.
    ''' </summary>
    Private Shared Sub Pulsar(ByVal texto As String, ByVal programa As Process)
        Dim ventana As Long = Buscar(texto, programa, True)
        Dim pantalla As IntPtr = XOpenDisplay(IntPtr.Zero)
        For Each tipo As Long In {4L, 5L} ' ButtonPress, ButtonRelease
            Dim evento(23) As Long
            evento(0) = tipo
            evento(3) = pantalla.ToInt64()
            evento(4) = ventana
            evento(8) = 5L Or (5L << 32) ' x, y
            evento(10) = If(tipo = 5L, 256L, 0L) Or (1L << 32) ' state (button 1 down on release), button 1
            evento(11) = 1 ' same_screen
            XSendEvent(pantalla, ventana, 0, 0, evento)
        Next
        XCloseDisplay(pantalla)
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

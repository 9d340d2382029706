Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.Threading
Imports Microsoft.Win32
Imports Macrofotografia

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: one window thread (the default instances of My.Forms belong to the thread
''' that makes them), a registry key and a photo folder of their own, and the main window started
''' behind the licence check, with what frmPrincipal_Load sets before it.
''' </summary>
Public Module Apoyo

    Public Const ClavePruebas As String = "Software\MacrofotografiaCanonPruebas"

    Private ReadOnly trabajos As New BlockingCollection(Of Action)
    Private hilo As Thread

    ''' <summary>
    ''' Runs the work on the window thread and passes back what it threw.
    ''' </summary>
    Public Sub EnVentana(ByVal accion As Action)
        If hilo Is Nothing Then
            hilo = New Thread(Sub()
                                  For Each t As Action In trabajos.GetConsumingEnumerable()
                                      t()
                                  Next
                              End Sub)
            hilo.IsBackground = True
            hilo.SetApartmentState(ApartmentState.STA)
            hilo.Start()
        End If
        Dim fallo As Exception = Nothing
        Dim hecho As New ManualResetEventSlim
        trabajos.Add(Sub()
                         Try
                             accion()
                         Catch ex As Exception
                             fallo = ex
                         End Try
                         hecho.Set()
                     End Sub)
        If Not hecho.Wait(TimeSpan.FromMinutes(4)) Then Throw New TimeoutException("La prueba no terminó")
        If fallo IsNot Nothing Then Throw New Exception(fallo.ToString(), fallo)
    End Sub

    ''' <summary>
    ''' Pumps the window messages until the condition holds.
    ''' </summary>
    Public Sub Esperar(ByVal condicion As Func(Of Boolean), Optional ByVal segundos As Integer = 30)
        Dim reloj As Stopwatch = Stopwatch.StartNew()
        Do Until condicion()
            If reloj.Elapsed.TotalSeconds > segundos Then Throw New TimeoutException("Condición no alcanzada")
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

    Public Function Campo(ByVal objeto As Object, ByVal nombre As String) As Object
        Return objeto.GetType().GetField(nombre, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(objeto)
    End Function

    Public Sub PonerCampo(ByVal objeto As Object, ByVal nombre As String, ByVal valor As Object)
        objeto.GetType().GetField(nombre, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(objeto, valor)
    End Sub

    ''' <summary>
    ''' Calls a method by name, private ones too; a handler gets (objeto, EventArgs.Empty).
    ''' </summary>
    Public Function Llamar(ByVal objeto As Object, ByVal nombre As String, ParamArray argumentos() As Object) As Object
        Dim metodo As MethodInfo = objeto.GetType().GetMethod(nombre, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If argumentos.Length = 0 AndAlso metodo.GetParameters().Length = 2 Then argumentos = New Object() {objeto, EventArgs.Empty}
        Try
            Return metodo.Invoke(objeto, argumentos)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    ''' <summary>
    ''' A new empty folder under the temp folder.
    ''' </summary>
    Public Function CarpetaNueva(ByVal nombre As String) As String
        Dim carpeta As String = Path.Combine(Path.GetTempPath(), "macro_pruebas", nombre)
        If Directory.Exists(carpeta) Then Directory.Delete(carpeta, True)
        Directory.CreateDirectory(carpeta)
        Return carpeta
    End Function

    ''' <summary>
    ''' A JPEG with a grey level and, where enfocado is True, a sharp chessboard in the given area.
    ''' </summary>
    Public Sub EscribirFoto(ByVal fichero As String, ByVal ancho As Integer, ByVal alto As Integer, ByVal gris As Integer, Optional ByVal zonaNitida As Rectangle = Nothing)
        Using bmp As New Bitmap(ancho, alto)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.FromArgb(gris, gris, gris))
                For x As Integer = zonaNitida.Left To zonaNitida.Right - 4 Step 4
                    For y As Integer = zonaNitida.Top To zonaNitida.Bottom - 4 Step 4
                        If ((x + y) \ 4) Mod 2 = 0 Then g.FillRectangle(Brushes.White, x, y, 4, 4) Else g.FillRectangle(Brushes.Black, x, y, 4, 4)
                    Next
                Next
            End Using
            Using salida As Stream = File.Create(fichero)
                bmp.Save(salida, Imaging.ImageFormat.Jpeg)
            End Using
        End Using
    End Sub

    Public Function LeerFoto(ByVal fichero As String) As Bitmap
        Return New Bitmap(New MemoryStream(File.ReadAllBytes(fichero)))
    End Function

    ''' <summary>
    ''' Settings of the tests' own registry key, read back as the program reads them.
    ''' </summary>
    Public Function Configuracion(ByVal carpetaFotos As String) As Registro
        Registry.CurrentUser.DeleteSubKeyTree(ClavePruebas, False)
        Dim cfg As Registro = frmPrincipal.cfg
        cfg.KeyPath = ClavePruebas
        cfg.LeerConfiguracion()
        cfg.PathFotos = carpetaFotos
        cfg.LiveViewModo = 1
        cfg.NumFoto = 1
        cfg.EngineType = 1
        cfg.TiempoEstabilizacion = 0
        Return cfg
    End Function

    ''' <summary>
    ''' A new main window (the default instance), shown without its Load handler: the licence check
    ''' there refuses every licence. What Load sets before that check and the jobs need is set
    ''' here; the motor counts as opened, as abrirUSB leaves it once its check has passed.
    ''' </summary>
    Public Function Principal(ByVal carpetaFotos As String) As frmPrincipal
        Cerrar()
        Dim cfg As Registro = Configuracion(carpetaFotos)
        Dim f As frmPrincipal = Global.Macrofotografia.My.MyProject.Forms.frmPrincipal
        GetType(Form).GetEvent("Load").RemoveEventHandler(f, [Delegate].CreateDelegate(GetType(EventHandler), f, "frmPrincipal_Load"))
        Dim conf As frmConfiguracion = Global.Macrofotografia.My.MyProject.Forms.frmConfiguracion
        conf.listaPasos.SelectedIndex = cfg.PasosMotor
        conf.edRecorridoVarilla.Text = cfg.PasosHusillo.ToString
        conf.edDientesRueda.Text = cfg.DientesRueda.ToString
        conf.edTEstabilizacion.Text = cfg.TiempoEstabilizacion.ToString
        conf.edTamSalida.Text = cfg.TamSalida
        conf.edPathFotos.Text = cfg.PathFotos
        conf.edNumFoto.Text = cfg.NumFoto.ToString
        conf.rbLiveViewAuto.Checked = True
        f.WindowState = FormWindowState.Normal
        f.Size = New Size(1280, 900)
        f.Show()
        f.InicializalistaPasos()
        f.listaGrados.SelectedIndex = cfg.Grados
        f.edFotogramas.Text = cfg.Fotogramas.ToString
        PonerCampo(f, "mIndice", 1)
        PonerCampo(f, "USBOpen", True)
        If File.Exists(D2XX_Unit_NET.FicheroLogMotor) Then File.Delete(D2XX_Unit_NET.FicheroLogMotor)
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Closes the camera session, if any, forgets the run's last one, and drops the main window.
    ''' </summary>
    Public Sub Cerrar()
        If frmPrincipal.controller IsNot Nothing Then frmPrincipal.controller.actionPerformed("close")
        frmPrincipal.controller = Nothing
        frmPrincipal.model = Nothing
        CameraModel.anterior = Nothing
        frmPrincipal.m_cmbTbl.Clear()
        EDSDK.SinCamara = False
        EDSDK.Ocupada = 0
        EDSDK.Antigua = False
        D2XX_Unit_NET.Desconectado = False
        Global.Macrofotografia.My.MyProject.Forms.frmPrincipal = Nothing
        Global.Macrofotografia.My.MyProject.Forms.frmConfiguracion = Nothing
    End Sub

    ''' <summary>
    ''' The lines of bytes the motor stand-in received.
    ''' </summary>
    Public Function BytesMotor() As String()
        If Not File.Exists(D2XX_Unit_NET.FicheroLogMotor) Then Return New String() {}
        Return File.ReadAllLines(D2XX_Unit_NET.FicheroLogMotor)
    End Function

    ''' <summary>
    ''' Runs the work answering each message box the program shows with the given button, or with
    ''' OK where the box has no such button (an error message); gives back how many it answered.
    ''' </summary>
    Public Function ResponderMensajes(ByVal respuesta As DialogResult, ByVal accion As Action) As Integer
        Dim reloj As New Windows.Forms.Timer With {.Interval = 100}
        Dim respondidos As Integer = 0
        AddHandler reloj.Tick, Sub()
                                   For Each ventana As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                       If ventana.GetType().Name = "MessageBoxForm" Then
                                           ventana.Controls.OfType(Of Button).First(Function(b) b.Text = respuesta.ToString() OrElse b.Text = "OK").PerformClick()
                                           respondidos += 1
                                       End If
                                   Next
                               End Sub
        reloj.Start()
        Try
            accion()
        Finally
            reloj.Dispose()
        End Try
        Return respondidos
    End Function

    ''' <summary>
    ''' Closes every dialog of the form as soon as it shows.
    ''' </summary>
    Public Sub CerrarAlMostrar(ByVal dialogo As Form)
        AddHandler dialogo.Shown, Sub() dialogo.BeginInvoke(New Action(AddressOf dialogo.Close))
    End Sub

End Module

' Runs the main window's startup, shutdown, resizing, logging and USB motor link. Load reads the
' saved settings, clears leftover temporary images, and copies each setting into this form and
' into frmConfiguracion. It then verifies the licence and only after that shows the window and
' connects to the camera. FormClosed does the reverse: it closes the motor and the camera SDK,
' reads the same controls back into cfg and saves them. abrirUSB and cerrarUSB share FT_Handle and
' the USBOpen flag, so closing does nothing unless opening fully succeeded.
Imports System.IO

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Settings must be loaded first, because everything below reads cfg. The window stays hidden
    ''' until the licence check passes.
    ''' </summary>
    Private Sub frmPrincipal_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        RM.IgnoreCase = True
        cfg.LeerConfiguracion()

        ' Each run starts a fresh log file.
        File.Delete(ficheroLog)
        ' Log writes only when cfg.ModoDebug is set, so this line has to come after
        ' LeerConfiguracion.
        Log("Inicio Macrofotografía Canon. Versión " & Application.ProductVersion)

        Log("Borra imagenes temporales usadas en el modo previo si las hubiese")
        Imagen.Image = Nothing

        Dim sFiles As String()
        Dim sNombre As String

        Try
            ' A failure while listing or deleting is ignored, so a locked temporary file does not
            ' stop startup.
            sFiles = Directory.GetFiles(Path.GetTempPath(), "MacroTmp*.jpg")
            For Each sNombre In sFiles
                File.Delete(sNombre)
            Next
        Catch
        End Try

        Log("Borra imagenes temporales usadas en el apilamiento si las hubiese")
        Try
            sFiles = Directory.GetFiles(Path.GetTempPath(), RM.GetString("String02") & "*.jpg")
            For Each sNombre In sFiles
                File.Delete(sNombre)
            Next
        Catch
        End Try

        ' The window stays hidden until the licence check at the Res test; on failure it is never
        ' shown.
        Me.Hide()

        mIndice = 1
        Me.Text = RM.GetString("String03") & " " & Application.ProductVersion
        lbEstado.Text = ""

        ' An empty serial or licence opens the licence dialog before Res is computed below, so the
        ' values entered there are the ones verified.
        If cfg.NumSerie = "" Or cfg.mLicencia = "" Then
            frmLic.ShowDialog()
        End If

        ' These controls are read back one for one in FormClosed, so a setting added here needs
        ' its matching line there.
        frmConfiguracion.listaPasos.SelectedIndex = cfg.PasosMotor
        frmConfiguracion.edRecorridoVarilla.Text = cfg.PasosHusillo.ToString
        frmConfiguracion.edDientesRueda.Text = cfg.DientesRueda.ToString
        frmConfiguracion.edTEstabilizacion.Text = cfg.TiempoEstabilizacion.ToString

        frmConfiguracion.edPathFotos.Text = cfg.PathFotos
        frmConfiguracion.edNumFoto.Text = cfg.NumFoto.ToString
        ' The saved mode maps onto two radio buttons. On close, Auto is saved as 1 and anything
        ' else as 2.
        If cfg.LiveViewModo = frmCompartido.LiveViewMode.Magnifier Then
            frmConfiguracion.rbLiveViewAuto.Checked = True
            frmConfiguracion.rbLiveViewSemi.Checked = False
        Else
            frmConfiguracion.rbLiveViewAuto.Checked = False
            frmConfiguracion.rbLiveViewSemi.Checked = True
        End If

        btApilado.Checked = cfg.Apilamiento
        rbApiladoHelicon.Checked = cfg.HeliconActivo
        rbApiladoZerene.Checked = cfg.ZereneActivo
        rbApiladoCombineZP.Checked = cfg.CombineZPActivo
        frmConfiguracion.edDirHelicon.Text = cfg.HeliconDir

        ' Method 1 selects A, 2 selects B, and any other stored value selects C. On close they are
        ' written back as 1, 2 and 3.
        If cfg.HeliconMetodo = 1 Then
            frmConfiguracion.rbHeliconMetodoA.Checked = True
            frmConfiguracion.rbHeliconMetodoB.Checked = False
            frmConfiguracion.rbHeliconMetodoC.Checked = False
        ElseIf cfg.HeliconMetodo = 2 Then
            frmConfiguracion.rbHeliconMetodoA.Checked = False
            frmConfiguracion.rbHeliconMetodoB.Checked = True
            frmConfiguracion.rbHeliconMetodoC.Checked = False
        Else
            frmConfiguracion.rbHeliconMetodoA.Checked = False
            frmConfiguracion.rbHeliconMetodoB.Checked = False
            frmConfiguracion.rbHeliconMetodoC.Checked = True
        End If

        frmConfiguracion.edHeliconRadio.Value = cfg.HeliconRadio
        frmConfiguracion.edHeliconSuavizado.Value = cfg.HeliconSuavizado

        frmConfiguracion.edDirCombineZP.Text = cfg.CombineZPDir
        frmConfiguracion.edCombineZPMetodo.Text = cfg.CombineZPMetodo

        frmConfiguracion.edDirZerene.Text = cfg.ZereneDir
        frmConfiguracion.edZereneMetodo.Text = cfg.ZereneMetodo

        frmConfiguracion.btDebug.Checked = cfg.ModoDebug

        frmConfiguracion.btInvertirImagenes.Checked = cfg.InvertirImagenes
        frmConfiguracion.edTamSalida.Text = cfg.TamSalida

        ' The result is computed here but checked only after the controls are filled.
        Dim Res As String = Lic.VerificaLicencia(cfg.mLicencia, cfg.NumSerie)

        ' This must follow the listaPasos assignment above, because the step size is taken from
        ' that index. listaGrados must be filled before cfg.Grados selects an entry in it.
        InicializalistaPasos()
        listaGrados.SelectedIndex = cfg.Grados

        edFotogramas.Text = cfg.Fotogramas.ToString
        btAntihorario.Checked = cfg.Giro
        btFotografia.Checked = cfg.Fotografia
        btBloqueoEspejo.Checked = cfg.Bloqueo

        ' Restores the window position saved on the last close.
        Dim mP As Point
        mP.X = cfg.VentanaX
        mP.Y = cfg.VentanaY
        Me.Location = mP

        btCancelar.Enabled = False
        btIrIni.Enabled = False
        btIrFin.Enabled = False
        btSetFin.Enabled = False
        btPosReset.Enabled = False
        btAtras.Enabled = False
        btUsarValores.Enabled = False
        TakeBtn.Enabled = False
        btFoto.Enabled = False
        btLiveView.Enabled = False
        SubStack = False

        ' Only the exact text "Licencia correcta" counts as valid; any other text is shown as an
        ' error.
        If Not (Res = "Licencia correcta") Then
            MsgBox(Res, MsgBoxStyle.Critical)
            frmLic.ShowDialog()
            ' The close waits for the message loop: closed inside Load, the form is disposed
            ' while Application.Run is still showing it.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            ' Leaves before Show and before the camera connection, so neither happens without a
            ' valid licence.
            Exit Sub
        End If

        Me.Show()

        ' The counter starts at zero out of the requested frame count.
        lbTotal.Text = "0/" & edFotogramas.Text & " " & RM.GetString("String04")

        ' The whole text is built even when debug logging is off; Log then discards it.
        Dim LogConfiguracion As String = "Lee la configuración:" & vbCrLf &
            "PasosMotor: " & cfg.PasosMotor & vbCrLf &
            "PasosHusillo: " & cfg.PasosHusillo & vbCrLf &
            "DientesRueda: " & cfg.DientesRueda & vbCrLf &
            "PathFotos: " & cfg.PathFotos & vbCrLf &
            "NumFoto: " & cfg.NumFoto & vbCrLf &
            "LiveViewModo: " & cfg.LiveViewModo & vbCrLf &
            "Apilamiento: " & cfg.Apilamiento & vbCrLf &
            "HeliconActivo: " & cfg.HeliconActivo & vbCrLf &
            "HeliconDir: " & cfg.HeliconDir & vbCrLf &
            "HeliconMetodo: " & cfg.HeliconMetodo & vbCrLf &
            "HeliconRadio: " & cfg.HeliconRadio & vbCrLf &
            "HeliconSuavizado: " & cfg.HeliconSuavizado & vbCrLf &
            "CombineZPActivo: " & cfg.CombineZPActivo & vbCrLf &
            "CombineZPDir: " & cfg.CombineZPDir & vbCrLf &
            "CombineZPMetodo: " & cfg.CombineZPMetodo & vbCrLf &
            "ZereneActivo: " & cfg.ZereneActivo & vbCrLf &
            "ZereneDir: " & cfg.ZereneDir & vbCrLf &
            "ZereneMetodo: " & cfg.ZereneMetodo & vbCrLf &
            "Grados: " & cfg.Grados & vbCrLf &
            "Fotogramas: " & cfg.Fotogramas & vbCrLf &
            "Giro: " & cfg.Giro & vbCrLf &
            "AvanceRapido: " & cfg.AvanceRapido & vbCrLf &
            "AvanceRapidoValor: " & cfg.AvanceRapidoValor.ToString & vbCrLf &
            "Fotografia: " & cfg.Fotografia & vbCrLf &
            "Segundos: " & cfg.Segundos.ToString & vbCrLf &
            "Bloqueo: " & cfg.Bloqueo & vbCrLf &
            "VentanaX: " & cfg.VentanaX & vbCrLf &
            "VentanaY: " & cfg.VentanaY

        Log(LogConfiguracion)
        Log("Licencia correcta")

        ' Runs the connect button's handler directly, so startup and a manual click share one
        ' path.
        btConectarCamara_Click(Me, New System.EventArgs())
        Log("Iniciada comunicación con SDK Canon")

        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)

        ToolTip.SetToolTip(Me.btSubStackHelicon, RM.GetString("String185"))
        ToolTip.SetToolTip(Me.btSubStackCombineZP, RM.GetString("String185"))
        ToolTip.SetToolTip(Me.btSubStackZerene, RM.GetString("String185"))

        PresentaFotoAjustada(cfg.PathFotos & "\Image_000476.jpg")

    End Sub

    ''' <summary>
    ''' Every step sits in one Try with an empty Catch. An exception in any step silently skips all
    ''' later steps, including the settings save.
    ''' </summary>
    Private Sub frmPrincipal_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Salir = True

            Log("Cerrado USB")
            ' Does nothing unless abrirUSB set USBOpen.
            cerrarUSB()

            ' The controller is closed and the camera object released before the SDK is
            ' terminated.
            If Not IsNothing(controller) Then
                controller.actionPerformed("close")
            End If

            If Not IsNothing(model) Then
                If Not IsNothing(model.getCameraObject) Then
                    EDSDK.EdsRelease(model.getCameraObject)
                End If
            End If

            ''NO penso que sea necesario el terminate después del release de la cámara, ya
            ''     - que ambos son necesarios y no se deben usar el uno sin el otro...
            EDSDK.EdsTerminateSDK()
            Log("Finalizada comunicación con SDK Canon")

            cfg.PasosMotor = frmConfiguracion.listaPasos.SelectedIndex
            ' A text box that holds no number keeps the value saved before, so the other settings
            ' are still saved.
            If IsNumeric(frmConfiguracion.edRecorridoVarilla.Text) Then cfg.PasosHusillo = frmConfiguracion.edRecorridoVarilla.Text
            If IsNumeric(frmConfiguracion.edDientesRueda.Text) Then cfg.DientesRueda = frmConfiguracion.edDientesRueda.Text

            If IsNumeric(frmConfiguracion.edTEstabilizacion.Text) Then cfg.TiempoEstabilizacion = frmConfiguracion.edTEstabilizacion.Text

            cfg.Grados = listaGrados.SelectedIndex
            If IsNumeric(edFotogramas.Text) Then cfg.Fotogramas = edFotogramas.Text
            cfg.Giro = btAntihorario.Checked
            cfg.Fotografia = btFotografia.Checked

            cfg.PathFotos = frmConfiguracion.edPathFotos.Text
            ' Keeps the larger of the next number after the last image and the user's value. For
            ' example, numImagenFin 120 and field 100 save 121. A field that holds no number counts
            ' as the value saved before.
            If Not IsNumeric(frmConfiguracion.edNumFoto.Text) Then
                ' With a non-numeric field, an example of numImagenFin 120 and saved 130 keeps
                ' 130.
                cfg.NumFoto = Math.Max(numImagenFin + 1, cfg.NumFoto)
            ElseIf numImagenFin + 1 > CInt(frmConfiguracion.edNumFoto.Text) Then
                cfg.NumFoto = numImagenFin + 1
            Else
                cfg.NumFoto = frmConfiguracion.edNumFoto.Text
            End If


            ' Auto is written as 1 and Semi as 2, matching the mapping read at Load.
            cfg.LiveViewModo = IIf(frmConfiguracion.rbLiveViewAuto.Checked, 1, 2)

            cfg.Bloqueo = btBloqueoEspejo.Checked

            cfg.Apilamiento = btApilado.Checked
            cfg.HeliconActivo = rbApiladoHelicon.Checked
            cfg.CombineZPActivo = rbApiladoCombineZP.Checked
            cfg.ZereneActivo = rbApiladoZerene.Checked

            cfg.HeliconDir = frmConfiguracion.edDirHelicon.Text
            cfg.HeliconMetodo = IIf(frmConfiguracion.rbHeliconMetodoA.Checked, 1, IIf(frmConfiguracion.rbHeliconMetodoB.Checked, 2, 3))
            cfg.HeliconRadio = frmConfiguracion.edHeliconRadio.Value
            cfg.HeliconSuavizado = frmConfiguracion.edHeliconSuavizado.Value

            cfg.CombineZPDir = frmConfiguracion.edDirCombineZP.Text
            cfg.CombineZPMetodo = frmConfiguracion.edCombineZPMetodo.Text

            cfg.ZereneDir = frmConfiguracion.edDirZerene.Text
            cfg.ZereneMetodo = frmConfiguracion.edZereneMetodo.Text

            cfg.ModoDebug = frmConfiguracion.btDebug.Checked
            cfg.InvertirImagenes = frmConfiguracion.btInvertirImagenes.Checked
            cfg.TamSalida = frmConfiguracion.edTamSalida.Text

            cfg.VentanaX = Me.Location.X
            cfg.VentanaY = Me.Location.Y

            cfg.GuardarConfiguracion()
            Log("Guardada configuración actual")

            Log("Fin Macrofotografía Canon.")

            ' Removes the tmp folder under the photo path together with its contents; an empty
            ' path skips this.
            If Not cfg.PathFotos = "" Then
                Dim tmpDir As String = cfg.PathFotos & "\tmp"
                If Directory.Exists(tmpDir) Then
                    Directory.Delete(tmpDir, True)
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The sender is the form itself. The preview fills the client size minus fixed margins of 441
    ''' by 106 pixels, and the labels and buttons below are kept a fixed distance above the bottom
    ''' edge.
    ''' </summary>
    Private Sub frmPrincipal_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        Dim PB As Control = DirectCast(sender, Control)

        Imagen.Width = PB.Size.Width - 441
        Imagen.Height = PB.Size.Height - 106

        lbTotal.Top = PB.Size.Height - 100
        DespFotograma.Top = PB.Size.Height - 87

        lbDespMin.Top = PB.Size.Height - 59
        lbDespAct.Top = PB.Size.Height - 59
        lbDespMax.Top = PB.Size.Height - 59
        lbDespMaxmm.Top = PB.Size.Height - 59

        lbEstado.Top = PB.Size.Height - 95

        btConfigurar.Top = PB.Size.Height - 76
        btCancelar.Top = PB.Size.Height - 76
        btEnviar.Top = PB.Size.Height - 76

        Try

            If LiveViewRunning Then
                Imagen.SizeMode = PictureBoxSizeMode.StretchImage
                ''hay que redimensionar la imagen manualmente, para que el redimensionado no sea demasiado lento (ver resto del código)
            Else
                Imagen.SizeMode = PictureBoxSizeMode.StretchImage
            End If

            ' The photo is reloaded from nomFotoActual on every resize and disposed after drawing,
            ' so the file must still exist. A window with no room left for the preview skips it.
            If Not IsNothing(ImagenOriginal.Image) And Not nomFotoActual = "" And Not Me.WindowState = FormWindowState.Minimized And Me.Width > 441 And Me.Height > 106 Then

                ''la version anterior (a la siguiente línea), esta dando errores de 'out of memory' en redimensionados agresivos de la ventana
                ''    no se debe a desbordamiento de memoria, seguramente se deban a exceder el tiempo de espera...

                ImagenOriginal.Image = New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(nomFotoActual)))

                ' The previous preview bitmap is released before a new one is created for the new
                ' size.
                If Not IsNothing(Imagen.Image) Then Imagen.Image.Dispose()
                Imagen.Image = Nothing
                Dim nuevoAnchoVentana As Integer = Me.Width - 441
                Dim nuevoAltoVentana As Integer = Me.Height - 106

                Dim nuevoAnchoImagen As Integer = ImagenOriginal.Image.Width
                Dim nuevoAltoImagen As Integer = ImagenOriginal.Image.Height

                ' The photo is scaled only when it is larger than the area in some dimension. The
                ' smaller of the two ratios is used, so the whole photo fits.
                If (ImagenOriginal.Image.Width > nuevoAnchoVentana Or ImagenOriginal.Image.Height > nuevoAltoVentana) And nuevoAnchoVentana > 0 And nuevoAltoVentana > 0 Then
                    Dim mZoom As Double = 0
                    If nuevoAltoVentana / ImagenOriginal.Image.Height < nuevoAnchoVentana / ImagenOriginal.Image.Width Then
                        mZoom = IIf(nuevoAltoVentana / ImagenOriginal.Image.Height > 1, ImagenOriginal.Image.Height / nuevoAltoVentana, nuevoAltoVentana / ImagenOriginal.Image.Height)
                    Else
                        mZoom = IIf(nuevoAnchoVentana / ImagenOriginal.Image.Width > 1, ImagenOriginal.Image.Width / nuevoAnchoVentana, nuevoAnchoVentana / ImagenOriginal.Image.Width)
                    End If

                    ' Example: an area of 1000 by 600 and a photo of 4000 by 3000 give ratios 0.25
                    ' and 0.2. The height ratio 0.2 wins, so the photo is drawn at 800 by 600 and
                    ' offset 100 and 0 to centre it.
                    nuevoAnchoImagen = ImagenOriginal.Image.Width * mZoom
                    nuevoAltoImagen = ImagenOriginal.Image.Height * mZoom

                End If

                Dim nuevoIX As Integer = (nuevoAnchoVentana - nuevoAnchoImagen) / 2
                Dim nuevoIY As Integer = (nuevoAltoVentana - nuevoAltoImagen) / 2

                ' The bitmap always matches the full area; the borders around the centred photo
                ' are filled black below.
                Imagen.Image = New Bitmap(nuevoAnchoVentana, nuevoAltoVentana, Imaging.PixelFormat.Format24bppRgb)
                Dim g As Graphics = Graphics.FromImage(Imagen.Image)

                ''invertido de tal manera que se pueda mostrar el  macro con el
                '     punto de interes abajo la izquierda (cuando la imagen se a tomado en vertical)
                If cfg.InvertirImagenes Then

                    ' With the default prepend order, the shift is applied before the 180-degree
                    ' rotation. A point (x, y) therefore lands on (w-1-x, h-1-y), so the flipped
                    ' drawing stays inside the bitmap.
                    g.RotateTransform(180)
                    g.TranslateTransform(-nuevoAnchoVentana + 1, -nuevoAltoVentana + 1)

                End If

                g.FillRectangle(Brushes.Black, 0, 0, nuevoAnchoVentana, nuevoAltoVentana)
                g.DrawImage(ImagenOriginal.Image, nuevoIX, nuevoIY, nuevoAnchoImagen, nuevoAltoImagen)
                g.Dispose()
                ' Disposing does not clear ImagenOriginal.Image, so the next resize still passes
                ' the Nothing test and reloads the photo from disk.
                ImagenOriginal.Image.Dispose()

            End If

        Catch ex As Exception
            ' A drawing failure is reported and the window keeps working.
            MsgBox(RM.GetString("String05") & " " & ex.Message.ToString, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Writes a timestamped line only in debug mode. A write error is swallowed so logging can
    ''' never stop the program.
    ''' </summary>
    Public Sub Log(ByVal msg As String)
        If cfg.ModoDebug = False Then
            Exit Sub
        End If

        Try
            File.AppendAllText(ficheroLog, DateTime.Now & "-> " & msg & vbCrLf)
        Catch ex As Exception
        End Try


    End Sub


    Private Sub btConfigurar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btConfigurar.Click

        ' The licence is checked again before opening settings. On failure the licence dialog is
        ' shown and the form is closed.
        Dim Res As String = Lic.VerificaLicencia(cfg.mLicencia, cfg.NumSerie)
        If Not (Res = "Licencia correcta") Then
            frmLic.ShowDialog()
            Me.Close()
            Exit Sub
        End If

        frmConfiguracion.ShowDialog()

        ' After the dialog, the live view button is enabled only in the mode mapped to the Auto
        ' radio, and only once the SDK is loaded.
        If isSDKLoaded Then
            btLiveView.Enabled = cfg.LiveViewModo = frmCompartido.LiveViewMode.Magnifier
        End If

    End Sub

    ''' <summary>
    ''' Sets mPaso from the chosen motor step index; index 3 and any unlisted index use 1.8. Angles
    ''' are added in steps of mPaso until the total reaches 3600, then in steps of 180 until it
    ''' reaches 7200. Example: with index 0 (7.5), there are 480 entries up to 3600, then 20 more up
    ''' to 7200.
    ''' </summary>
    Sub InicializalistaPasos()

        Select Case frmConfiguracion.listaPasos.SelectedIndex
            Case 0
                mPaso = 7.5
            Case 1
                mPaso = 3.75
            Case 2
                mPaso = 3.6
            Case 4
                mPaso = 0.9
            Case 5
                mPaso = 0.6
            Case 6
                mPaso = 0.45
            Case Else
                mPaso = 1.8
        End Select

        Dim mGrados As Double = 0
        listaGrados.Items.Clear()
        Do While mGrados < 3600
            mGrados += mPaso
            listaGrados.Items.Add(mGrados)
        Loop

        Do While mGrados < 7200
            mGrados += 180
            listaGrados.Items.Add(mGrados)
        Loop

    End Sub

#Region "Motor USB"

    ''' <summary>
    ''' Returns OK on success and NOTOK on any failure. No return type is declared, so the result
    ''' is an Object.
    ''' </summary>
    Private Function abrirUSB()

        ' The name buffer only satisfies the call's signature; its content is not used afterwards.
        Dim ftdiDeviceCount As Int32
        Dim strDeviceName As String = "" & vbNullChar

        ' Determinamos el número de dispositivos conectados
        FT_Status = FT_GetNumberOfDevices(ftdiDeviceCount, strDeviceName, &H80000000)
        If (Not FT_Status = D2XX_TYPES.FT_OK) Then
            Return NOTOK
        End If

        ' Si no hay ningún dispositivo conectado lo avisamos y sale del programa
        If (ftdiDeviceCount = 0) Then
            ' With no device, the message is shown and End stops the whole program at once.
            MessageBox.Show(RM.GetString("String06"))
            End
        End If


        Application.DoEvents()

        ' Opens device index 0. The open is tried up to three times, pumping UI messages before
        ' each retry, and the user is told only after the third failure.
        FT_Status = FT_OpenByIndex(0, FT_Handle) ' Abrimos el motor USB

        If Not (FT_Status = D2XX_TYPES.FT_OK) Then
            Application.DoEvents()
            FT_Status = FT_OpenByIndex(0, FT_Handle) ' Abrimos el motor USB, 2ª intentona en caso de no poder acceder

            If Not (FT_Status = D2XX_TYPES.FT_OK) Then
                Application.DoEvents()
                FT_Status = FT_OpenByIndex(0, FT_Handle) ' Abrimos el motor USB,  3ª intentona en caso de no poder acceder

                If Not (FT_Status = D2XX_TYPES.FT_OK) Then
                    MsgBox(RM.GetString("String07"))
                    Return NOTOK
                End If
            End If
        End If

        ' The bit mode and baud rate depend on the motor model. In this branch only the status of
        ' the last call is tested.
        If cfg.EngineType = frmCompartido.StackShotModel.StackShot Then
            FT_Status = FT_SetBitMode(FT_Handle, &HFF, &H20)
            FT_Status = FT_SetBaudRate(FT_Handle, 38400)
            If Not (FT_Status = D2XX_TYPES.FT_OK) Then
                Return NOTOK
            End If
        Else
            'Set Asynchronous bit bang mode
            FT_Status = FT_SetBitMode(FT_Handle, &HF, &H1)
            If Not FT_Status = D2XX_TYPES.FT_OK Then
                Return NOTOK
            End If

            FT_Status = FT_SetBaudRate(FT_Handle, 38400)

            If Not (FT_Status = D2XX_TYPES.FT_OK) Then
                Return NOTOK
            End If
        End If

        ' USBOpen stays False on a licence failure, so cerrarUSB will not try to close the handle.
        Dim Res As String = Lic.VerificaLicencia(cfg.mLicencia, cfg.NumSerie)
        If Not (Res = "Licencia correcta") Then
            frmLic.ShowDialog()
            Me.Close()
            Return NOTOK
        End If

        USBOpen = True

        Return OK
    End Function

    ''' <summary>
    ''' The close is skipped unless abrirUSB completed. A failed close is ignored.
    ''' </summary>
    Private Sub cerrarUSB()
        If Not USBOpen Then
            Exit Sub
        End If

        ' Cerramos el motor USB
        If cfg.EngineType = frmCompartido.StackShotModel.StackShot Then FT_SetBitMode(FT_Handle, &HF0, &H20)
        FT_Status = FT_Close(FT_Handle)

        If Not (FT_Status = D2XX_TYPES.FT_OK) Then
            Exit Sub
        End If

    End Sub

#End Region

    Private Sub UP01_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UP01.ValueChanged
        ' The position is the negated sum of all eight controls. For example, UP01 = 3 and UP05 =
        ' 2 with the rest at zero give -5, which is compared with dbPosIni.
        Dim mTotal As Double = 0 - UP01.Value - _
                             UP05.Value - _
                             UP10.Value - _
                             UP20.Value - _
                             UP50.Value - _
                             UP100.Value - _
                             UP200.Value - _
                             UP500.Value

        ' Solo continuamos si volvemos a estar en modo reposo
        If Busy Then Exit Sub

        ' Setting the end point is allowed only away from the start position, and only while
        ' btIrIni is enabled.
        If Not mTotal = dbPosIni And btIrIni.Enabled Then
            btSetFin.Enabled = True
        Else
            btSetFin.Enabled = False
        End If

        ' The move is kept only when CalculaPosicionActual returns OK. UP01Ant records the accepted
        ' value so a later refusal can restore it.
        If CalculaPosicionActual() = OK Then
            UP01Ant = CInt(UP01.Value)
            PausaMS(250)
            ' In mode 2 with live view off, each accepted move takes a preview shot, flagged by
            ' bFotoPrevia. The argument depends on whether mirror lock-up is checked.
            If cfg.LiveViewModo = 2 And Not LiveViewRunning Then
                bFotoPrevia = True
                controller.actionPerformed("takepicture", IIf(btBloqueoEspejo.Checked, 3, 0))
            End If
        Else
            ' Restoring the last accepted value also recomputes mTotal, so the btSetFin state
            ' matches the restored position.
            UP01.Value = UP01Ant
            mTotal = 0 - UP01.Value - _
                    UP05.Value - _
                    UP10.Value - _
                    UP20.Value - _
                    UP50.Value - _
                    UP100.Value - _
                    UP200.Value - _
                    UP500.Value

            If mTotal <> dbPosIni And btIrIni.Enabled Then
                btSetFin.Enabled = True
            Else
                btSetFin.Enabled = False
            End If
        End If

    End Sub

End Class

' Runs one capture-and-stack session from the main form. For each frame it can fire the camera,
' then moves the focus motor by the angle chosen in listaGrados, and updates the step counter, the
' displacement label and the progress bar. When stacking is on, the captured range
' numImagenIni..numImagenFin is either passed to a sub-stacking form, or copied into a tmp folder
' under cfg.PathFotos (resized or cropped) and handed to an external stacking program that Shell
' runs and waits for. Each stacked result becomes a frmResumen.Apilados entry in
' frmRsm.colApilados, and frmRsm is then shown modally. Afterwards the file named by
' fichUltimoApilado, if it exists, is fitted into the viewer on a black background, while
' mCancelar is polled throughout and Estado is reset in Finally.
Imports System.IO
Imports System.Xml
Imports System.Threading

Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form
    Implements Observer

    ' Captura y apila la secuencia de imágenes
    Private Sub btEnviar_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles btEnviar.Click
        ' The outer Try wraps the whole session, so any exception from capture, file copying,
        ' image processing or the external programs ends up in the single catch-all handler below.
        Try
            ' Refuses the run before anything moves or any state changes when rbApiladoHelicon is
            ' selected without sub-stacking and more than 255 frames are requested. A non-numeric
            ' frame count throws here and is reported by the outer handler.
            If rbApiladoHelicon.Checked And Not btSubStackHelicon.Checked And Convert.ToInt32(edFotogramas.Text) > 255 Then
                MessageBox.Show(RM.GetString("String187")) : Exit Sub
            End If

            ' The value from TiempoCamara is added to the wait after each shot, so it is treated
            ' as a time in milliseconds.
            Dim tiempoExposicion As Integer = TiempoCamara(TvCmb.Text)
            ' Estado marks the capture phase. The Finally block puts it back to Esperando on every
            ' exit, including each Exit Sub and each exception.
            Estado = Macro.Procesando
            ' Forces a full collection before the capture loop starts, so memory left over from
            ' earlier previews is released first.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            '---------------------------------------------------------------------------------
            ' Selecciono el desplazamiento
            Dim listaVeces() As Integer = {3, 6, 12, 9}
            ' Only listaPasosE0, listaPasos and listaPasosAnti are used below. Each is indexed
            ' with mIndice - 1, so mIndice must stay within 1..maxIndice.
            Dim listaVecesAnti() As Integer = {6, 3, 9, 12}
            Dim listaPasosE0() As Integer = {10, 12, 5, 3}
            Dim listaPasos() As Integer = {12, 15}
            Dim listaPasosAnti() As Integer = {6, 7}
            ' maxIndice matches the length of the table in use: 4 entries for listaPasosE0, and 2
            ' for the EngineType 3 tables.
            Dim maxIndice As Integer = 4
            If cfg.EngineType = 3 Then maxIndice = 2
            Dim desplazamiento As Double = 0

            ' Live view is switched off first, so the camera is free to take pictures during the
            ' sequence.
            If LiveViewRunning Then btLiveView.Checked = False
            ' Clears the cancel flag for this run. It is checked before each frame, around each
            ' shot, before each motor step and after each copied image, and every Exit Sub still
            ' runs the Finally block.
            mCancelar = False
            bFotoPrevia = False
            btCancelar.Enabled = True
            Dim numFram As Integer = Convert.ToInt32(edFotogramas.Text)

            ' Steps per frame are the selected angle divided by mPaso, rounded by Convert.ToInt32
            ' (banker's rounding). For example, 1.8 degrees with mPaso 0.9 gives 2 steps, and an
            ' exact .5 result rounds to the even neighbour.
            Dim pasosFot As Integer = Convert.ToInt32(listaGrados.SelectedItem / mPaso)

            ' mIndice is a field and is kept between runs, so a new sequence resumes the motor
            ' table where the last one stopped. Only a zero value is replaced: with maxIndice when
            ' turning anticlockwise, with 1 otherwise.
            If btAntihorario.Checked And mIndice = 0 Then
                mIndice = maxIndice
            Else
                If mIndice = 0 Then mIndice = 1
            End If

            ' The first image number of this run comes from the model's photo counter when a model
            ' exists. With no model, numbering starts at 1.
            If IsNothing(model) Then
                numImagenIni = 1
            Else
                numImagenIni = model.numFoto
            End If

            ' Resets the progress bar and the displacement label. Later the bar's Value is set to
            ' the frame number, so its Maximum has to cover numFram.
            DespFotograma.Minimum = 0
            DespFotograma.Value = 0
            lbDespMin.Text = Format(0, "##,##0.0000000")
            ' Waits the configured stabilisation time once, before the first frame.
            PausaMS(cfg.TiempoEstabilizacion)

            ' Realizo las capturas con los desplazamientos
            For f As Integer = 1 To numFram
                ' Cancelling here leaves the frames taken so far on disk and skips stacking
                ' entirely.
                If mCancelar Then Exit Sub
                ' Fotografía del fotograma, con la espera de la exposición (y del espejo)
                If btFotografia.Checked Then
                    ' Order per frame: a 400 ms settle, the shot, then a wait covering the
                    ' exposure. With a 1000 ms exposure and mirror lock-up on, the wait is 600 +
                    ' 1000 + 2000 = 3600 ms before the motor moves.
                    PausaMS(400)
                    If mCancelar Then Exit Sub
                    ' The second argument is 1 when mirror lock-up is checked and 0 otherwise.
                    controller.actionPerformed("takepicture", IIf(btBloqueoEspejo.Checked, 1, 0))
                    PausaMS(600 + tiempoExposicion + IIf(btBloqueoEspejo.Checked, 2000, 0))
                    If mCancelar Then Exit Sub
                End If
                ' The red LED marks the time the motor is moving. It is swapped back to green
                ' after the move, and DoEvents lets the swap paint during the blocking work.
                LedVerde.Hide() : LedRojo.Show()
                LedVerde.Refresh() : System.Windows.Forms.Application.DoEvents()
                ' Desplazamiento del foco
                If cfg.EngineType = frmCompartido.StackShotModel.StackShot Then
                    StackShot_Move(pasosFot, movAvanza)
                    edPasos.Text = Format(f * pasosFot, "00000000") : edPasos.Refresh()
                Else
                    ' Other engines are driven one step at a time, with a cancel check before each
                    ' step.
                    For p As Integer = 1 To pasosFot
                        If mCancelar Then Exit Sub

                        Select Case cfg.EngineType
                            ' EngineType 1 sends nothing in this loop, but mIndice and the counter
                            ' still advance.
                            Case 1  ' Archivo XML
                            Case 2  ' Desplazamiento directo
                                ' EngineType 2 sends the listaPasosE0 value at the current table
                                ' position.
                                outUSBDirecto(listaPasosE0(mIndice - 1))
                            Case 3   ' Tres motores
                                ' EngineType 3 sends two values per step: a listaPasos value
                                ' followed by 8 when btAntihorario is checked, otherwise a
                                ' listaPasosAnti value followed by 2.
                                If btAntihorario.Checked Then
                                    outUSBDirecto(listaPasos(mIndice - 1))
                                    outUSBDirecto(8)
                                Else
                                    outUSBDirecto(listaPasosAnti(mIndice - 1))
                                    outUSBDirecto(2)
                                End If
                        End Select

                        ' Walks the table position in the chosen direction and wraps. With
                        ' maxIndice 4, anticlockwise goes 1 to 0 and wraps to 4, while clockwise
                        ' goes 4 to 5 and wraps to 1.
                        If btAntihorario.Checked Then
                            mIndice = mIndice - 1
                            If mIndice <= 0 Then mIndice = maxIndice
                        Else
                            mIndice = mIndice + 1
                            If mIndice > maxIndice Then mIndice = 1
                        End If

                        ' Actualizo pasos dados en esta fotografía
                        edPasos.Text = Format((f - 1) * pasosFot + p, "00000000") : edPasos.Refresh()
                    Next
                End If

                ' Actualizo
                LedRojo.Hide() : LedVerde.Show()
                ' Repaints the LEDs and progress labels before the next frame, since the loop runs
                ' on the UI thread.
                System.Windows.Forms.Application.DoEvents()
                lbTotal.Text = f & "/" & edFotogramas.Text & " " & RM.GetString("String04")
                lbTotal.Refresh()
                ' Displacement after f frames = (PasosHusillo / DientesRueda / 360) * selected
                ' angle * f, computed in Double. With PasosHusillo 1, DientesRueda 10, 36 degrees
                ' and f = 2, this gives (0.1 / 360) * 36 * 2 = 0.02.
                desplazamiento = ((Convert.ToDouble(cfg.PasosHusillo) / Convert.ToDouble(cfg.DientesRueda)) / 360) * listaGrados.SelectedItem * f
                lbDespAct.Text = Format(desplazamiento, "##,##0.0000000")
                lbDespAct.Refresh()
                ' Sets the bar to the number of frames completed.
                DespFotograma.Value = f : DespFotograma.Refresh()
                System.Windows.Forms.Application.DoEvents()
            Next

            btAtras.Enabled = True

            ' The last image number is one less than the model's counter after the run. Without a
            ' model it equals numFram, matching the start number of 1.
            If IsNothing(model) Then
                numImagenFin = numFram
            Else
                numImagenFin = model.numFoto - 1
            End If

            ' Apilo las imágenes. Inicializo array
            frmRsm.Inicializar()
            frmRsm.colApilados.Clear()
            frmRsm.SetValores(edDesplazamiento.Text, edDesplazamientoTotal.Text, rbApiladoHelicon.Checked, rbApiladoCombineZP.Checked, rbApiladoZerene.Checked)

            ' Stacking only happens when both stacking and photography are enabled. Otherwise
            ' there are no new frames to combine, and only the crop state is passed on to frmRsm.
            If btApilado.Checked And btFotografia.Checked Then

                ' Si está activado Substack
                If rbApiladoHelicon.Checked And btSubStackHelicon.Checked Then
                    ' With sub-stacking on, the chosen sub-stacking form handles the whole frame
                    ' range, and the direct path below is skipped for that program.
                    frmSubApiladoHelicon.SubApilado(numImagenIni, numImagenFin, False)
                End If
                If rbApiladoCombineZP.Checked And btSubStackCombineZP.Checked Then
                    frmSubApiladoCombineZP.SubApilado(numImagenIni, numImagenFin, False)
                End If
                If rbApiladoZerene.Checked And btSubStackZerene.Checked Then
                    frmSubApiladoZerene.SubApilado(numImagenIni, numImagenFin, False)
                End If

                ' Si no está activa la estabilización
                If (rbApiladoHelicon.Checked And
                    Not btSubStackHelicon.Checked) Or
                    (rbApiladoCombineZP.Checked And
                     Not btSubStackCombineZP.Checked) Or
                    (rbApiladoZerene.Checked And
                     Not btSubStackZerene.Checked) Then

                    ' Copio fotografías a temporal
                    lbEstado.Text = RM.GetString("String12") & " " & RM.GetString("String01") & Format(numImagenIni, "000000") & ".jpg " & RM.GetString("String13") & " " & RM.GetString("String01") & Format(numImagenFin, "000000") & ".jpg"
                    lbEstado.Refresh() : System.Windows.Forms.Application.DoEvents()
                    ' Estado switches to the stacking phase for the copy and the external run.
                    ' Finally still returns it to Esperando.
                    Estado = Macro.Apilando


                    ' Directorio temporal 
                    Dim DirTmpApilado As String = cfg.PathFotos & "\tmp"
                    If Directory.Exists(DirTmpApilado) Then
                        Directory.Delete(DirTmpApilado, True)
                    End If
                    PausaMS(250)
                    Directory.CreateDirectory(DirTmpApilado)
                    PausaMS(250)

                    lbEstado.Text = RM.GetString("String14") : lbEstado.Refresh()
                    System.Windows.Forms.Application.DoEvents()


                    ' Each frame in the captured range is written into the tmp folder under its
                    ' original name. The file is either copied, resized or cropped.
                    For i As Integer = numImagenIni To numImagenFin

                        ' Recorte de el último apilado
                        If Not RealizarRecorte Then
                            If cfg.TamSalida = RM.GetString("String184") Then
                                File.Copy(cfg.PathFotos & "\" & RM.GetString("String01") & Format(i, "000000") & ".jpg", DirTmpApilado & "\" & RM.GetString("String01") & Format(i, "000000") & ".jpg")
                            Else
                                ' Modifico resolución antes de procesarlas. Mover el archivo
                                ' al equivalente en disco temporal 
                                Dim pathTmpFichero As String = System.IO.Path.GetTempPath() & "Tmp_" & RM.GetString("String01") & Format(i, "000000") & ".jpg"
                                If System.IO.File.Exists(pathTmpFichero) Then File.Delete(pathTmpFichero)
                                File.Copy(cfg.PathFotos & "\" & RM.GetString("String01") & Format(i, "000000") & ".jpg", pathTmpFichero)
                                Dim imagenPrev As Bitmap = New Bitmap(pathTmpFichero)
                                Dim WidthMonitor, HeightMonitor As Integer

                                WidthMonitor = imagenPrev.Width
                                HeightMonitor = imagenPrev.Height

                                ' Posiciones para un tamaño menor
                                Dim iniX As Integer = 0
                                Dim iniY As Integer = 0


                                Dim centroX As Integer = Convert.ToInt32((WidthMonitor - iniX) / 2)
                                Dim centroY As Integer = Convert.ToInt32((HeightMonitor - iniY) / 2)

                                ' The target size is the frame size divided by the output
                                ' fraction. A 6000x4000 frame at "1/4" gives 1500x1000. A value
                                ' other than these fractions keeps the full size.
                                If cfg.TamSalida = "1/2" Then
                                    WidthMonitor = Convert.ToInt32(WidthMonitor / 2)
                                    HeightMonitor = Convert.ToInt32(HeightMonitor / 2)
                                ElseIf cfg.TamSalida = "1/4" Then
                                    WidthMonitor = Convert.ToInt32(WidthMonitor / 4)
                                    HeightMonitor = Convert.ToInt32(HeightMonitor / 4)
                                ElseIf cfg.TamSalida = "1/8" Then
                                    WidthMonitor = Convert.ToInt32(WidthMonitor / 8)
                                    HeightMonitor = Convert.ToInt32(HeightMonitor / 8)
                                End If

                                Dim factor As Double = 0

                                If imagenPrev.Width > WidthMonitor Or imagenPrev.Height > HeightMonitor Then
                                    If (HeightMonitor / imagenPrev.Height) < (WidthMonitor / imagenPrev.Width) Then
                                        factor = IIf(HeightMonitor / imagenPrev.Height > 1, imagenPrev.Height / HeightMonitor, HeightMonitor / imagenPrev.Height)
                                    Else
                                        factor = IIf(WidthMonitor / imagenPrev.Width > 1, imagenPrev.Width / WidthMonitor, WidthMonitor / imagenPrev.Width)
                                    End If
                                End If

                                Dim anchoPrev As Integer = Convert.ToInt32(imagenPrev.Width * factor)
                                Dim altoPrev As Integer = Convert.ToInt32(imagenPrev.Height * factor)

                                iniX = (WidthMonitor - anchoPrev) / 2
                                iniY = (HeightMonitor - altoPrev) / 2

                                ' The source rectangle is the whole frame and the destination is
                                ' the reduced size, so DrawImage scales the entire picture into
                                ' the smaller bitmap.
                                Dim sourceRectangle As New Rectangle(0, 0, imagenPrev.Width, imagenPrev.Height)
                                Dim destRectangle As New Rectangle(0, 0, WidthMonitor, HeightMonitor)

                                ' Invierte la imagen
                                If cfg.InvertirImagenes = True Then
                                    sourceRectangle.X = imagenPrev.Width - sourceRectangle.X - sourceRectangle.Width
                                    sourceRectangle.Y = imagenPrev.Height - sourceRectangle.Y - sourceRectangle.Height
                                End If

                                ' The reduced copy is 24 bits per pixel and is saved into the tmp
                                ' folder under the frame's own name, with 100 passed as the JPEG
                                ' setting.
                                Dim imgReducida As New System.Drawing.Bitmap(WidthMonitor, HeightMonitor, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                                Dim grfReducida As Graphics = Graphics.FromImage(imgReducida)
                                grfReducida.DrawImage(imagenPrev, destRectangle, sourceRectangle, GraphicsUnit.Pixel)
                                SaveJpegWithCompressionSetting(imgReducida, DirTmpApilado & "\" & RM.GetString("String01") & Format(i, "000000") & ".jpg", 100)
                                ' Libero recursos
                                imagenPrev.Dispose()
                                imgReducida.Dispose()
                                grfReducida.Dispose()
                                GC.Collect()
                                GC.WaitForPendingFinalizers()
                            End If
                        Else
                            ' Modifico resolución antes de procesarlas. Mover el archivo
                            ' al equivalente en disco temporal 
                            Dim pathTmpFichero As String = System.IO.Path.GetTempPath() & "Tmp_" & RM.GetString("String01") & Format(i, "000000") & ".jpg"
                            If System.IO.File.Exists(pathTmpFichero) Then File.Delete(pathTmpFichero)
                            File.Copy(cfg.PathFotos & "\" & RM.GetString("String01") & Format(i, "000000") & ".jpg", pathTmpFichero)

                            Dim imagenPrev As Bitmap = New Bitmap(pathTmpFichero)

                            ' A crop is applied only when RectRecorte has a positive width and
                            ' height. Otherwise the frame is re-saved whole.
                            If RectRecorte.Width > 0 And RectRecorte.Height > 0 Then

                                Dim WidthMonitor, HeightMonitor As Integer

                                ' The viewer area is the form size minus fixed margins. The same
                                ' formula is used when the result is shown, so RectRecorte, which
                                ' is in viewer coordinates, can be mapped back to image pixels.
                                WidthMonitor = Me.Width - 441
                                HeightMonitor = Me.Height - 106

                                ' Posiciones para un tamaño menor
                                Dim iniX As Integer = 0
                                Dim iniY As Integer = 0


                                Dim centroX As Integer = Convert.ToInt32((WidthMonitor - iniX) / 2)
                                Dim centroY As Integer = Convert.ToInt32((HeightMonitor - iniY) / 2)

                                ' The factor starts at 1, so a frame that fits the viewer maps one
                                ' viewer pixel to one image pixel. A larger frame takes the
                                ' smaller of its height and width ratios, which is how it was
                                ' fitted on screen.
                                Dim factor As Double = 1

                                If imagenPrev.Width > WidthMonitor Or imagenPrev.Height > HeightMonitor Then
                                    If (HeightMonitor / imagenPrev.Height) < (WidthMonitor / imagenPrev.Width) Then
                                        factor = IIf(HeightMonitor / imagenPrev.Height > 1, imagenPrev.Height / HeightMonitor, HeightMonitor / imagenPrev.Height)
                                    Else
                                        factor = IIf(WidthMonitor / imagenPrev.Width > 1, imagenPrev.Width / WidthMonitor, WidthMonitor / imagenPrev.Width)
                                    End If
                                End If

                                ' The displayed size and centring offsets follow from the factor.
                                ' For a 6000x4000 frame in a 1000x700 viewer, the factor is 1/6,
                                ' the display is 1000x667, iniX is 0 and iniY is 16.
                                Dim anchoPrev As Integer = Convert.ToInt32(imagenPrev.Width * factor)
                                Dim altoPrev As Integer = Convert.ToInt32(imagenPrev.Height * factor)

                                iniX = (WidthMonitor - anchoPrev) / 2
                                iniY = (HeightMonitor - altoPrev) / 2

                                ' These ratios give how many crop widths and heights fit in the
                                ' displayed image. They turn the crop size from screen pixels into
                                ' image pixels.
                                Dim factorAncho As Double = anchoPrev / RectRecorte.Width
                                Dim factorAlto As Double = altoPrev / RectRecorte.Height

                                'Calcular el rect (x,y,width, height) máximo
                                Dim rectEntrada As Rectangle = New Rectangle(Convert.ToInt32((RectRecorte.Left - iniX) / factor),
                                                                             Convert.ToInt32((RectRecorte.Top - iniY) / factor),
                                                                             Convert.ToInt32(imagenPrev.Width / factorAncho),
                                                                             Convert.ToInt32(imagenPrev.Height / factorAlto))


                                ' Invierte la imagen
                                If cfg.InvertirImagenes = True Then
                                    rectEntrada.X = imagenPrev.Width - rectEntrada.X - rectEntrada.Width
                                    rectEntrada.Y = imagenPrev.Height - rectEntrada.Y - rectEntrada.Height
                                End If

                                ' Guardo la thumbnail
                                Dim rectSalida As Rectangle = New Rectangle(0, 0, rectEntrada.Width, rectEntrada.Height)
                                Dim thumbRec As New System.Drawing.Bitmap(rectSalida.Width, rectSalida.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                                Dim grapRec As Graphics = Graphics.FromImage(thumbRec)
                                grapRec.DrawImage(imagenPrev, rectSalida, rectEntrada, GraphicsUnit.Pixel)
                                ' Guarda los cambios
                                SaveJpegWithCompressionSetting(thumbRec, DirTmpApilado & "\" & RM.GetString("String01") & Format(i, "000000") & ".jpg", 100)
                                ' Libero recursos
                                thumbRec.Dispose()
                                grapRec.Dispose()
                                GC.Collect()
                                GC.WaitForPendingFinalizers()
                            Else
                                ' With no crop rectangle, the frame is re-saved at full size into
                                ' the tmp folder.
                                SaveJpegWithCompressionSetting(imagenPrev, DirTmpApilado & "\" & RM.GetString("String01") & Format(i, "000000") & ".jpg", 100)
                            End If

                            ' Libero recursos
                            imagenPrev.Dispose()
                            GC.Collect()
                            GC.WaitForPendingFinalizers()
                        End If

                        ' Actualizo
                        lbEstado.Text = RM.GetString("String14") & " (" & i.ToString & "/" & numImagenFin.ToString & ")" : lbEstado.Refresh()
                        System.Windows.Forms.Application.DoEvents()
                        ' Cancelling here stops before any external program runs. The tmp folder
                        ' keeps the frames copied so far.
                        If mCancelar Then
                            Exit Sub
                        End If
                    Next

                    GC.Collect()
                    GC.WaitForPendingFinalizers()

                    ' Realizo llamadas en función de la licencia cargada
                    Dim resultado As String = Lic.VerificaLicencia(cfg.mLicencia, cfg.NumSerie)
                    If Not resultado = "Licencia correcta" Then
                        frmLic.ShowDialog()
                        Close()
                        Exit Sub
                    End If

                    ' resultadoString collects a readable summary of the chosen program's settings
                    ' for the results list.
                    Dim resultadoString As String = ""
                    ' Helicon
                    If rbApiladoHelicon.Checked And
                        Not btSubStackHelicon.Checked Then
                        lbEstado.Text = RM.GetString("String15") & " Helicon. " & RM.GetString("String16")
                        lbEstado.Refresh()
                        System.Windows.Forms.Application.DoEvents()

                        ' Guardando imagen
                        Dim fichApilado As String = cfg.PathFotos & "\" & RM.GetString("String02") & "H" & Format(numImagenIni, "000000") & ".jpg"

                        ' Crea cronómetro
                        Dim tiempo As New Stopwatch
                        tiempo.Start()
                        ' The command line quotes the program path taken from the configuration
                        ' folder, the tmp folder and the output path. The method becomes 0, 1 or 2
                        ' from the radio buttons, and radius and smoothing come from the
                        ' configuration controls.
                        Dim cmdLine As String = """" & frmConfiguracion.edDirHelicon.Text & "\HeliconFocus.exe"" """ & DirTmpApilado & """ -silent -mp:" &
                            IIf(frmConfiguracion.rbHeliconMetodoA.Checked, "0", IIf(frmConfiguracion.rbHeliconMetodoB.Checked, "1", "2")) &
                            " -rp:" & frmConfiguracion.edHeliconRadio.Value.ToString & " -sp:" & frmConfiguracion.edHeliconSuavizado.Value.ToString & " -save:""" & fichApilado & """ -j:12"
                        ' Shell with Wait set to True blocks until the external program exits. The
                        ' UI thread does not process messages during that time.
                        Shell(cmdLine, AppWinStyle.MinimizedNoFocus, True)

                        ' The summary maps the same method radio buttons to the letters A, B and
                        ' C.
                        resultadoString = RM.GetString("String17") & " " & IIf(frmConfiguracion.rbHeliconMetodoA.Checked, "A", IIf(frmConfiguracion.rbHeliconMetodoB.Checked, "B", "C")) & ", " & RM.GetString("String18") & " " & frmConfiguracion.edHeliconRadio.Value.ToString & ", " & RM.GetString("String19") & " " & frmConfiguracion.edHeliconSuavizado.Value.ToString

                        ' Compruebo si se ha generado la imagen
                        If Not System.IO.File.Exists(fichApilado) Then MessageBox.Show(RM.GetString("String22")) : Exit Sub

                        ' Detengo cronómetro
                        tiempo.Stop()

                        Dim resApilado As String = ""
                        Dim InfoApilado As String = ""

                        ' The elapsed time covers launching the program and stacking. It is shown
                        ' as hh:mm:ss plus hundredths, so 83.456 s appears as 00:01:23.45.
                        Dim tiempoTrans As TimeSpan = tiempo.Elapsed
                        ' resApilado holds eight label lines, and InfoApilado below holds eight
                        ' value lines in the same order, so each label pairs with the value on the
                        ' same line.
                        resApilado = RM.GetString("String23") & " " & vbCrLf &
                                        RM.GetString("String24") & " " & vbCrLf &
                                        RM.GetString("String25") & " " & vbCrLf &
                                        RM.GetString("String26") & " " & vbCrLf &
                                        RM.GetString("String27") & " " & vbCrLf &
                                        RM.GetString("String28") & " " & vbCrLf &
                                        RM.GetString("String29") & " " & vbCrLf &
                                        RM.GetString("String30") & " "

                        InfoApilado = edFotogramas.Text & vbCrLf &
                                        edDesplazamiento.Text & " mm" & vbCrLf &
                                        edDesplazamientoTotal.Text & " mm" & vbCrLf &
                                        cfg.PathFotos & vbCrLf &
                                        RM.GetString("String01") & Format(numImagenIni, "000000") & ".jpg " & RM.GetString("String13") & " " & RM.GetString("String01") & Format(numImagenFin, "000000") & ".jpg" & vbCrLf &
                                        resultadoString & vbCrLf &
                                        RM.GetString("String02") & "H" & Format(numImagenIni, "000000") & ".jpg" & vbCrLf &
                                        String.Format("{0:00}:{1:00}:{2:00}.{3:00}",
                                                      tiempoTrans.Hours, tiempoTrans.Minutes,
                                                      tiempoTrans.Seconds, tiempoTrans.Milliseconds \ 10)

                        ' Añado a frmResumen
                        Dim apilado As New frmResumen.Apilados
                        ' fichApilado stores only the file name. The folder is PathFotos, which
                        ' also appears in InfoApilado.
                        apilado.lbApilado = resApilado
                        apilado.edApilado = InfoApilado
                        apilado.fichApilado = RM.GetString("String02") & "H" & Format(numImagenIni, "000000") & ".jpg"


                        ' When a crop was applied, its rectangle is handed to frmRsm and the entry
                        ' is marked as cropped before stacking, which enables that button in the
                        ' summary.
                        If RealizarRecorte Then
                            frmRsm.RectRecorteAntes = RectRecorte
                            apilado.RecortarAntes = True
                            frmRsm.btRecortarAntes.Enabled = True
                        Else
                            frmRsm.btRecortarAntes.Enabled = False
                        End If
                        apilado.TamSalida = cfg.TamSalida

                        ' Entries are added in program order, so the summary lists them in the
                        ' order the stacks were made.
                        frmRsm.colApilados.Add(apilado)

                    End If
                    ' CombineZP
                    If rbApiladoCombineZP.Checked And
                        Not btSubStackCombineZP.Checked Then
                        ' This program takes its arguments by position: the input folder, the
                        ' method text from the configuration, then the output file, followed by
                        ' fixed switches.
                        lbEstado.Text = RM.GetString("String15") & " CombineZP. " & RM.GetString("String16")
                        lbEstado.Refresh()
                        System.Windows.Forms.Application.DoEvents()

                        ' Guardando imagen
                        Dim fichApilado As String = cfg.PathFotos & "\" & RM.GetString("String02") & "C" & Format(numImagenIni, "000000") & ".jpg"

                        ' Crea cronómetro
                        Dim tiempo As New Stopwatch
                        tiempo.Start()
                        ' Ejecuta CombineZP
                        Dim cmdLine As String = """" & frmConfiguracion.edDirCombineZP.Text & "\CombineZP.exe"" """ & DirTmpApilado & """ """ & frmConfiguracion.edCombineZPMetodo.Text & """ """ & fichApilado & """ -c -q"
                        Shell(cmdLine, AppWinStyle.MinimizedNoFocus, True)

                        ' The settings summary records the method text exactly as it was passed on
                        ' the command line.
                        resultadoString = RM.GetString("String20") & " " & frmConfiguracion.edCombineZPMetodo.Text

                        ' Compruebo si se ha generado la imagen
                        If Not System.IO.File.Exists(fichApilado) Then MessageBox.Show(RM.GetString("String22")) : Exit Sub

                        ' Detengo cronómetro
                        tiempo.Stop()

                        Dim resApilado As String = ""
                        Dim InfoApilado As String = ""

                        Dim tiempoTrans As TimeSpan = tiempo.Elapsed
                        resApilado = RM.GetString("String23") & " " & vbCrLf &
                                        RM.GetString("String24") & " " & vbCrLf &
                                        RM.GetString("String25") & " " & vbCrLf &
                                        RM.GetString("String26") & " " & vbCrLf &
                                        RM.GetString("String27") & " " & vbCrLf &
                                        RM.GetString("String28") & " " & vbCrLf &
                                        RM.GetString("String29") & " " & vbCrLf &
                                        RM.GetString("String30") & " "

                        InfoApilado = edFotogramas.Text & vbCrLf &
                                        edDesplazamiento.Text & " mm" & vbCrLf &
                                        edDesplazamientoTotal.Text & " mm" & vbCrLf &
                                        cfg.PathFotos & vbCrLf &
                                        RM.GetString("String01") & Format(numImagenIni, "000000") & ".jpg " & RM.GetString("String13") & " " & RM.GetString("String01") & Format(numImagenFin, "000000") & ".jpg" & vbCrLf &
                                        resultadoString & vbCrLf &
                                        RM.GetString("String02") & "C" & Format(numImagenIni, "000000") & ".jpg" & vbCrLf &
                                        String.Format("{0:00}:{1:00}:{2:00}.{3:00}",
                                                      tiempoTrans.Hours, tiempoTrans.Minutes,
                                                      tiempoTrans.Seconds, tiempoTrans.Milliseconds \ 10)

                        ' Añado a frmResumen
                        Dim apilado As New frmResumen.Apilados
                        apilado.lbApilado = resApilado
                        apilado.edApilado = InfoApilado
                        ' The same naming rule as the output path, with the letter C, so the
                        ' summary entry points to the file just checked.
                        apilado.fichApilado = RM.GetString("String02") & "C" & Format(numImagenIni, "000000") & ".jpg"

                        If RealizarRecorte Then
                            frmRsm.RectRecorteAntes = RectRecorte
                            apilado.RecortarAntes = True
                            frmRsm.btRecortarAntes.Enabled = True
                        Else
                            frmRsm.btRecortarAntes.Enabled = False
                        End If

                        apilado.TamSalida = cfg.TamSalida

                        frmRsm.colApilados.Add(apilado)
                    End If
                    ' Zerene
                    If rbApiladoZerene.Checked And
                        Not btSubStackZerene.Checked Then
                        ' This program is started from its own stored launch command plus a
                        ' generated batch script written to the temp folder.
                        lbEstado.Text = RM.GetString("String15") & " Zerene Stacker. " & RM.GetString("String16")
                        lbEstado.Refresh()
                        System.Windows.Forms.Application.DoEvents()

                        ' Guardando imagen
                        Dim fichApilado As String = cfg.PathFotos & "\" & RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & ".jpg"

                        ' Crea cronómetro
                        Dim tiempo As New Stopwatch
                        tiempo.Start()

                        ' Preparo Zerene
                        Dim documento As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ZereneStacker\zerenstk.launchcmd"

                        Dim cmdZerene As String = ""
                        Dim s As String
                        Using sr As StreamReader = File.OpenText(documento)
                            Do
                                s = sr.ReadLine()
                                If Not s Is Nothing Then cmdZerene &= s
                            Loop Until s Is Nothing
                        End Using

                        ' 39 is the length of the main-class marker text, so the command is kept
                        ' up to and including that marker and any arguments after it are dropped.
                        Dim quitaCmd As String = cmdZerene.Substring(0, cmdZerene.IndexOf("com.zerenesystems.stacker.gui.MainFrame") + 39)
                        ' Ejecuto script
                        Dim cmdLine As String = quitaCmd & " -noSplashScreen" &
                            " -exitOnBatchScriptCompletion" &
                            " -runMinimized" &
                            " -batchScript """ & System.IO.Path.GetTempPath() & "ZereneStacker.xml"" """ &
                            DirTmpApilado & """"

                        ' Elimina el fichero xml previamente
                        Try
                            File.Delete(System.IO.Path.GetTempPath() & "ZereneStacker.xml")
                            PausaMS(100)
                        Catch

                        End Try

                        ' The script template uses three placeholders that are replaced below:
                        ' 11111111 for the task code, 22222222 for the output folder and 33333333
                        ' for the output name.
                        Dim xmlZerene As String = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & "?>" & vbCrLf &
                            "<ZereneStackerBatchScript>" & vbCrLf &
                            "  <BatchQueue>" & vbCrLf &
                            "    <Batches length=" & Chr(34) & "1" & Chr(34) & ">" & vbCrLf &
                            "      <Batch>" & vbCrLf &
                            "        <Sources length=" & Chr(34) & "1" & Chr(34) & ">" & vbCrLf &
                            "          <Source value=" & Chr(34) & "%CurrentProject%" & Chr(34) & " />" & vbCrLf &
                            "        </Sources>" & vbCrLf &
                            "        <ProjectDispositionCode value=" & Chr(34) & "101" & Chr(34) & " />" & vbCrLf &
                            "        <Tasks length=" & Chr(34) & "1" & Chr(34) & ">" & vbCrLf &
                            "          <Task>" & vbCrLf &
                            "            <OutputImageDispositionCode value=" & Chr(34) & "5" & Chr(34) & " />" & vbCrLf &
                            "            <OutputImagesDesignatedFolder value=" & Chr(34) & "22222222" & Chr(34) & " />" & vbCrLf &
                            "            <Preferences>" & vbCrLf &
                            "              <OutputImageNaming.Template value=" & Chr(34) & "33333333" & Chr(34) & " />" & vbCrLf &
                            "            </Preferences>" & vbCrLf &
                            "            <TaskIndicatorCode value=" & Chr(34) & "11111111" & Chr(34) & " />" & vbCrLf &
                            "          </Task>" & vbCrLf &
                            "        </Tasks>" & vbCrLf &
                            "      </Batch>" & vbCrLf &
                            "    </Batches>" & vbCrLf &
                            "  </BatchQueue>" & vbCrLf &
                            "</ZereneStackerBatchScript>" & vbCrLf

                        ' The naming template gets the name without an extension. The full path
                        ' with .jpg is rebuilt after the run for the existence check.
                        fichApilado = RM.GetString("String02") & "Z" & Format(numImagenIni, "000000")

                        ' The task code is the selected method index plus 1. The folder path is
                        ' XML-escaped so characters such as & or < stay valid inside the
                        ' attribute.
                        File.AppendAllText(System.IO.Path.GetTempPath() & "ZereneStacker.xml",
                                           xmlZerene.Replace("11111111", (frmConfiguracion.edZereneMetodo.SelectedIndex + 1).ToString).Replace("22222222", Security.SecurityElement.Escape(cfg.PathFotos)).Replace("33333333", fichApilado))

                        ' Apilar
                        Shell(cmdLine, AppWinStyle.MinimizedNoFocus, True)

                        fichApilado = cfg.PathFotos & "\" & RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & ".jpg"

                        resultadoString = RM.GetString("String21") & " " & frmConfiguracion.edZereneMetodo.Text

                        ' Compruebo si se ha generado la imagen
                        If Not System.IO.File.Exists(fichApilado) Then MessageBox.Show(RM.GetString("String22")) : Exit Sub

                        ' Detengo cronómetro
                        tiempo.Stop()

                        Dim resApilado As String = ""
                        Dim InfoApilado As String = ""

                        Dim tiempoTrans As TimeSpan = tiempo.Elapsed
                        resApilado = RM.GetString("String23") & " " & vbCrLf &
                                        RM.GetString("String24") & " " & vbCrLf &
                                        RM.GetString("String25") & " " & vbCrLf &
                                        RM.GetString("String26") & " " & vbCrLf &
                                        RM.GetString("String27") & " " & vbCrLf &
                                        RM.GetString("String28") & " " & vbCrLf &
                                        RM.GetString("String29") & " " & vbCrLf &
                                        RM.GetString("String30") & " "

                        InfoApilado = edFotogramas.Text & vbCrLf &
                                        edDesplazamiento.Text & " mm" & vbCrLf &
                                        edDesplazamientoTotal.Text & " mm" & vbCrLf &
                                        cfg.PathFotos & vbCrLf &
                                        RM.GetString("String01") & Format(numImagenIni, "000000") & ".jpg " & RM.GetString("String13") & " " & RM.GetString("String01") & Format(numImagenFin, "000000") & ".jpg" & vbCrLf &
                                        resultadoString & vbCrLf &
                                        RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & ".jpg" & vbCrLf &
                                        String.Format("{0:00}:{1:00}:{2:00}.{3:00}",
                                                      tiempoTrans.Hours, tiempoTrans.Minutes,
                                                      tiempoTrans.Seconds, tiempoTrans.Milliseconds \ 10)

                        ' Añado a frmResumen
                        Dim apilado As New frmResumen.Apilados
                        apilado.lbApilado = resApilado
                        apilado.edApilado = InfoApilado
                        ' The recorded file name matches the .jpg path checked above.
                        apilado.fichApilado = RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & ".jpg"

                        If RealizarRecorte Then
                            frmRsm.RectRecorteAntes = RectRecorte
                            apilado.RecortarAntes = True
                            frmRsm.btRecortarAntes.Enabled = True
                        Else
                            frmRsm.btRecortarAntes.Enabled = False
                        End If
                        apilado.TamSalida = cfg.TamSalida

                        frmRsm.colApilados.Add(apilado)
                    End If


                Else
                    ' Without stacking, the summary still gets the current crop state, so its
                    ' crop-before button reflects whether a crop is active.
                    If RealizarRecorte Then
                        frmRsm.RectRecorteAntes = RectRecorte
                        frmRsm.btRecortarAntes.Enabled = True
                    Else
                        frmRsm.btRecortarAntes.Enabled = False
                    End If
                End If

            End If

            ' Visualiza resultados
            frmRsm.ShowDialog()

            ' Carga la última imagen en el frmPrincipal
            If System.IO.File.Exists(fichUltimoApilado) Then
                lbEstado.Text = RM.GetString("String31") & " " & fichUltimoApilado : lbEstado.Refresh()
                System.Windows.Forms.Application.DoEvents()

                Try
                    ' The file is read into memory and decoded from a MemoryStream, so the image
                    ' file on disk is not locked while it is displayed.
                    ImagenOriginal.Image = New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(fichUltimoApilado)))

                    Dim WidthMonitor, HeightMonitor As Integer

                    ' The same viewer margins as the crop mapping above, so a crop drawn on this
                    ' preview maps back with that formula.
                    WidthMonitor = Me.Width - 441
                    HeightMonitor = Me.Height - 106

                    Dim anchoImg As Integer = ImagenOriginal.Image.Width
                    Dim altoImg As Integer = ImagenOriginal.Image.Height

                    ' Calcula factor para incorporar las imágenes con el ratio adecuado
                    If ImagenOriginal.Image.Width > WidthMonitor Or ImagenOriginal.Image.Height > HeightMonitor Then
                        Dim factor As Double = 0
                        If (HeightMonitor / ImagenOriginal.Image.Height) < (WidthMonitor / ImagenOriginal.Image.Width) Then
                            factor = IIf(HeightMonitor / ImagenOriginal.Image.Height > 1, ImagenOriginal.Image.Height / HeightMonitor, HeightMonitor / ImagenOriginal.Image.Height)
                        Else
                            factor = IIf(WidthMonitor / ImagenOriginal.Image.Width > 1, ImagenOriginal.Image.Width / WidthMonitor, WidthMonitor / ImagenOriginal.Image.Width)
                        End If
                        anchoImg = Convert.ToInt32(ImagenOriginal.Image.Width * factor)
                        altoImg = Convert.ToInt32(ImagenOriginal.Image.Height * factor)
                    Else
                        anchoImg = ImagenOriginal.Image.Width
                        altoImg = ImagenOriginal.Image.Height
                    End If

                    ' Redimensiono la imagen para que se adapte al visor
                    Dim posX As Integer = Convert.ToInt32((WidthMonitor - anchoImg) / 2)
                    Dim posY As Integer = Convert.ToInt32((HeightMonitor - altoImg) / 2)

                    ' Fondo negro
                    Imagen.Image = New Bitmap(WidthMonitor, HeightMonitor, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim grfPV As Graphics = Graphics.FromImage(Imagen.Image)
                    grfPV.FillRectangle(New SolidBrush(System.Drawing.Color.Black), 0, 0, WidthMonitor, HeightMonitor)
                    grfPV.DrawImage(ImagenOriginal.Image, posX, posY, anchoImg, altoImg)
                    grfPV.Dispose()
                    ' Disposing the loaded bitmap frees its memory. Only the black-backed copy in
                    ' Imagen is used afterwards.
                    ImagenOriginal.Image.Dispose()

                    ' The displayed image becomes the current photo for other actions on the form.
                    nomFotoActual = fichUltimoApilado

                    ' A new image clears any pending crop: the crop button is unchecked and
                    ' RealizarRecorte is reset, so the next run will not reuse a rectangle drawn
                    ' on the previous image.
                    btRecortar.Checked = False
                    VisualizaRecorte = True
                    RealizarRecorte = False

                    Imagen.Refresh()

                Catch ex As Exception
                    ' A load or draw failure is reported and the sub exits before the stacking
                    ' radio buttons are restored.
                    MsgBox(RM.GetString("String32") & " " & ex.Message.ToString, MsgBoxStyle.Critical)
                    Exit Sub
                End Try

                ' The radio buttons for the stacking programs are restored from the saved ret
                ' flags after a successful display.
                rbApiladoHelicon.Checked = retProgramaHelicon
                rbApiladoCombineZP.Checked = retProgramaCombineZP
                rbApiladoZerene.Checked = retProgramaZerene

            End If

        Catch ex As Exception
            ' Every unexpected error ends here, and the message includes the full exception text.
            ' Finally still runs afterwards.
            MessageBox.Show(RM.GetString("String08") & " " & ex.Message & ". " & ex.ToString)
            Exit Sub
        Finally
            Estado = Macro.Esperando
        End Try
    End Sub


End Class

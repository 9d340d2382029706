' Fits a captured image to the window, plans frame count and step size for a start-to-end range,
' and runs a capture sequence that alternates camera shots with motor moves. AddFotografias is the
' central loop. It reads the step size from listaGrados, which btUsarValores_Click may set first.
' It holds Estado at Procesando while running and checks mCancelar at each wait point. The motor
' phase index mIndice persists between runs unless it is zero. The mouse handlers on Imagen share
' RectRecorte, RectPuntoRecorte, RealizarRecorte and VisualizaRecorte to draw and toggle a crop
' selection, and the sub-stack buttons set the shared SubStack flag and open a setup form.
Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form
    Implements Observer

    ''' <summary>
    ''' These are the states stored in Estado: AddFotografias sets Procesando while it runs, and its
    ''' Finally always restores Esperando.
    ''' </summary>
    Public Enum Macro
        Esperando = 0
        Procesando
        Apilando
    End Enum

    Public Enum ModoSubStack
        Setup
        Progreso
    End Enum

    ''' <summary>
    ''' Values start at 1, so zero matches no program; the sub-stack handlers below pass one of
    ''' these to the setup form they open.
    ''' </summary>
    Public Enum ProgramaApilado
        Helicon = 1
        CombineZP
        Zerene
    End Enum

    Delegate Sub UpdateDelegate(ByVal from As Observable, ByVal msg As Integer, ByVal data As Integer)

    Public Sub PresentaFotoAjustada(ByVal fichImagen As String)
        Try
            ' The file's bytes are read into a MemoryStream first, so the Bitmap is not built on
            ' the file path and GDI+ does not keep the file locked.
            ImagenOriginal.Image = New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(fichImagen)))

            ' The target area is the form size less fixed margins; both the black canvas and the
            ' centring offsets use it.
            Dim anchoMax As Integer = Me.Width - 441
            Dim altoMax As Integer = Me.Height - 106

            Dim anchoReal As Integer = ImagenOriginal.Image.Width
            Dim altoReal As Integer = ImagenOriginal.Image.Height

            ' Only an image larger than the area in some dimension is scaled, and the smaller
            ' ratio wins so both sides fit. In this branch that ratio is below 1, so IIf takes the
            ' ratio itself. A 4000x3000 image in a 1000x600 area gives 0.2 for height and 0.25 for
            ' width, so escala is 0.2 and the image is drawn at 800x600.
            If (ImagenOriginal.Image.Width > anchoMax) Or (ImagenOriginal.Image.Height > altoMax) Then
                Dim escala As Double = 0
                If (altoMax / ImagenOriginal.Image.Height < anchoMax / ImagenOriginal.Image.Width) Then
                    escala = IIf(altoMax / ImagenOriginal.Image.Height > 1, ImagenOriginal.Image.Height / altoMax, altoMax / ImagenOriginal.Image.Height)
                Else
                    escala = IIf(anchoMax / ImagenOriginal.Image.Width > 1, ImagenOriginal.Image.Width / anchoMax, anchoMax / ImagenOriginal.Image.Width)
                End If
                anchoReal = Convert.ToInt32(ImagenOriginal.Image.Width * escala)
                altoReal = Convert.ToInt32(ImagenOriginal.Image.Height * escala)
            Else
                anchoReal = ImagenOriginal.Image.Width
                altoReal = ImagenOriginal.Image.Height
            End If

            ' These offsets centre the image; in the example above offsetX is (1000-800)/2 = 100
            ' and offsetY is 0. A smaller image keeps its size and gets positive offsets on both
            ' axes.
            Dim offsetX As Integer = Convert.ToInt32((anchoMax - anchoReal) / 2)
            Dim offsetY As Integer = Convert.ToInt32((altoMax - altoReal) / 2)

            Imagen.Image = New Bitmap(anchoMax, altoMax, Imaging.PixelFormat.Format24bppRgb)
            Dim g As Graphics
            g = Graphics.FromImage(Imagen.Image)
            ' Rotating 180 degrees about the origin sends everything to negative coordinates, and
            ' the translation brings the drawing back onto the canvas, so the whole picture
            ' appears upside down.
            If (cfg.InvertirImagenes) Then
                g.RotateTransform(180)
                g.TranslateTransform(-anchoMax + 1, -altoMax + 1)
            End If
            g.FillRectangle(New SolidBrush(Color.Black), 0, 0, anchoMax, altoMax)
            g.DrawImage(ImagenOriginal.Image, offsetX, offsetY, anchoReal, altoReal)

            g.Dispose()
            ' Imagen keeps its own redrawn bitmap, so the full-size image can go.
            ImagenOriginal.Image.Dispose()
            ' This is set only after a successful redraw; on failure the Catch shows the message
            ' and nomFotoActual keeps the previous file.
            nomFotoActual = fichImagen
        Catch ex As Exception
            MsgBox(RM.GetString("String05") & " " & ex.Message.ToString(), MsgBoxStyle.Critical)
        End Try
    End Sub


    ''' <summary>
    ''' Fits the step and frame count to the range between dbPosIni and dbPosFin. It first offers to
    ''' move to the start position, then selects the listaGrados entry for the step and may lower
    ''' edFotogramas.
    ''' </summary>
    Private Sub btUsarValores_Click(sender As System.Object, e As System.EventArgs) Handles btUsarValores.Click
        Dim numFotos As Double = Convert.ToDouble(edFotogramas.Text)
        Dim numPasosTotales As Double
        Dim pasosHusillo As Double = Convert.ToDouble(cfg.PasosHusillo)
        Dim dientesRueda As Double = Convert.ToDouble(cfg.DientesRueda)
        Dim gradosVueltaDouble As Double
        Dim numGrados As Double
        Dim numPasosPorGrado As Double
        Dim gradosVuelta As Double
        Dim posicion As Double = 0.0

        ' The per-step factor comes from cfg.PasosHusillo, cfg.DientesRueda and the first
        ' listaGrados value; the start position in the same units is this factor times dbPosIni.
        gradosVueltaDouble = (Convert.ToDouble(cfg.PasosHusillo) / Convert.ToDouble(cfg.DientesRueda) / 360) * listaGrados.Items.Item(0)
        posicion = gradosVueltaDouble * dbPosIni
        ' The comparison is on text, so it matches only when lbPosAct was written with the same
        ' format and culture; a mismatch asks the user and, on Yes, runs the go-to-start handler.
        If lbPosAct.Text <> Format(posicion, "##,##0.0000000") Then
            Dim msgresult As DialogResult = MessageBox.Show(RM.GetString("String45"), _
                RM.GetString("String46"), MessageBoxButtons.YesNo)
            If msgresult = DialogResult.Yes Then
                btIrIni_Click(Me, New System.EventArgs)
            End If
        End If

        ' Steps per frame, rounded up so that the frames reach the end position. For example, a
        ' range of 1000 steps with 30 frames gives Ceiling(33.33) = 34. The range counts the same
        ' whichever side of the start the end lies, and an empty range takes the smallest step, 1.
        numPasosTotales = Math.Max(Math.Ceiling(Math.Abs(dbPosFin - dbPosIni) / numFotos), 1)
        ' Above 3600 steps per frame the method stops without changing the list or the frame
        ' count.
        If numPasosTotales > 3600 Then
            MessageBox.Show(RM.GetString("String47"))
            Exit Sub
        End If

        ' Index k is chosen for k+1 steps, so 34 steps selects index 33; an index beyond the
        ' list's items makes this assignment throw.
        listaGrados.SelectedIndex = numPasosTotales - 1

        ' numGrados is the whole range in first-entry units, while gradosVuelta is what numFotos
        ' frames of the selected entry cover; both use the same factor, so their difference is
        ' comparable.
        numGrados = Math.Abs(dbPosFin - dbPosIni) * ((pasosHusillo / dientesRueda / 360) * listaGrados.Items.Item(0))
        numPasosPorGrado = (pasosHusillo / dientesRueda / 360) * listaGrados.Items.Item(listaGrados.SelectedIndex)

        gradosVuelta = (pasosHusillo / dientesRueda / 360) * listaGrados.Items.Item(listaGrados.SelectedIndex) * numFotos

        Dim offsetPasadas As Double = 0.0

        offsetPasadas = numGrados - gradosVuelta
        ' When numGrados exceeds gradosVuelta, edFotogramas is lowered by the number of whole
        ' per-frame moves that fit in the difference; a zero or negative difference leaves it
        ' unchanged.
        If offsetPasadas > 0 Then
            Dim numNuevasFotos As Integer = Math.Floor(offsetPasadas / numPasosPorGrado)
            edFotogramas.Text = CStr(numFotos - numNuevasFotos)
        End If
    End Sub

#Region "Utilidades"

    ''' <summary>
    ''' Returns the first installed encoder whose MIME type equals the argument exactly, or Nothing
    ''' when none matches.
    ''' </summary>
    Private Function GetEncoderInfo(ByVal mimeType As String) As Imaging.ImageCodecInfo
        Dim encoders As Imaging.ImageCodecInfo() = Imaging.ImageCodecInfo.GetImageEncoders()
        Dim encoder As Imaging.ImageCodecInfo
        For Each encoder In encoders
            If encoder.MimeType = mimeType Then
                Return encoder
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' The compression argument is passed as the JPEG Quality parameter, so higher values mean
    ''' higher quality and larger files. The file is created or overwritten, and Using closes the
    ''' stream even if Save throws.
    ''' </summary>
    Public Sub SaveJpegWithCompressionSetting(ByVal image As System.Drawing.Image, _
        ByVal fileName As String, ByVal compression As Long)

        Dim eps As New System.Drawing.Imaging.EncoderParameters(1)
        eps.Param(0) = New System.Drawing.Imaging.EncoderParameter( _
            System.Drawing.Imaging.Encoder.Quality, compression)
        Dim ici As System.Drawing.Imaging.ImageCodecInfo = GetEncoderInfo("image/jpeg")
        Using fichero As IO.Stream = IO.File.Create(fileName)
            image.Save(fichero, ici, eps)
        End Using
    End Sub

#End Region

    ''' <summary>
    ''' Runs numFotos frames, returning OK on completion. Each frame may fire the camera and wait
    ''' out the exposure, then moves the motor pasosImg steps and waits to settle. numImagenIni and
    ''' numImagenFin come from model.numFoto when a model exists, otherwise 1 and numFotos.
    ''' </summary>
    Public Function AddFotografias(ByVal numFotos As Integer) As Integer
        Try
            Dim vueltas As Integer
            Dim movDesenfoque As Double
            Dim cFotoActual As Integer
            Dim cFotosTotales As Integer
            Dim msTV As Integer ' Conversion de TV a milisegundos
            Dim numPasosModo As Integer
            Dim pasosImg As Integer

            ' Tinker devuelve el tiempo en numeros enteros
            msTV = TiempoCamara(TvCmb.Text)

            Estado = Macro.Procesando

            ' Garbage Collection para evitar desbordar memoria 
            GC.Collect()
            GC.WaitForPendingFinalizers()

            ' Array con los pasos a dar para cada cambio en el modo de ejecucion (4 pasos)
            Dim semicicloPaso4() As Integer = {3, 6, 12, 9} 'Modo Nikon
            Dim semicicloPaso4Inv() As Integer = {6, 3, 9, 12} 'Modo Nikon
            Dim ciclo3Pasos() As Integer = {10, 12, 5, 3} ' Modo T30C_T90C
            Dim ciclo1Paso() As Integer = {12, 15} '  Modo Canon RC6
            Dim ciclo34Pasos() As Integer = {6, 7}

            ' numPasosModo is the cycle length mIndice walks through: four for most engine types
            ' and two for Canon_RC6, matching the two-element arrays that type uses.
            numPasosModo = 4
            If cfg.EngineType = frmCompartido.StackShotModel.Canon_RC6 Then
                numPasosModo = 2
            End If

            ' Se inicia la distancia acumulada
            movDesenfoque = 0.0

            If LiveViewRunning Then
                btLiveView.Checked = False
            End If

            mCancelar = False
            bFotoPrevia = False
            btCancelar.Enabled = True

            vueltas = numFotos ' Numero de fotos a sacar

            ' Obtiene los pasos a dar 
            pasosImg = Convert.ToInt32(listaGrados.SelectedItem / mPaso)

            'Si se trata del StackShot con cable el sentido es el contrario al de Tinker con cable
            If btAntihorario.Checked And (mIndice = 0) Then
                ' A zero mIndice means no phase yet: anticlockwise starts at the last phase and
                ' clockwise at the first. Any other value is kept, so this run resumes from the
                ' phase where the previous run ended.
                mIndice = numPasosModo
            ElseIf mIndice = 0 Then
                mIndice = 1
            End If


            If IsNothing(model) Then
                numImagenIni = 1
            Else
                numImagenIni = model.numFoto
            End If

            'Aparece el panel de foto activa
            verAddFotografias.Left = CInt((Me.Width - verAddFotografias.Width) / 2)
            verAddFotografias.Top = CInt((Me.Height - verAddFotografias.Height) / 2)
            verAddFotografias.Visible = True

            ' Para el estabilizador
            Call PausaMS(cfg.TiempoEstabilizacion)

            ' The counter text is parsed once; the loop rewrites edPasos from this base rather
            ' than reading it back.
            cFotosTotales = Convert.ToInt32(edPasos.Text)

            ' Toma de fotografias
            For cFotoActual = 1 To vueltas


                ' Si se pulsa cancelar, salimos del bucle
                If mCancelar Then
                    verAddFotografias.Visible = False
                    ' Returns NOTOK on cancel or error and OK on completion. Returning from inside
                    ' Try still runs Finally, which hides the panel and puts Estado back to
                    ' Esperando.
                    Return NOTOK
                End If

                ' Muestra el numero de foto en curso
                lbAddTotal.Text = cFotoActual & "/" & vueltas & " " & RM.GetString("String04")
                lbAddTotal.Refresh()

                ' With btFotografia unchecked, frames only move the motor. Each shot waits 600 ms
                ' plus the TiempoCamara time, with 2000 ms more under mirror lock; a 1000 ms
                ' exposure gives 1600 ms, or 3600 ms with mirror lock.
                If btFotografia.Checked Then
                    ' Para mirar el foco
                    Call PausaMS(400)

                    ' Cancel is checked before firing, after the exposure wait and before each
                    ' single motor step, so it takes effect at the next of these points rather
                    ' than mid-wait.
                    If mCancelar Then
                        verAddFotografias.Visible = False
                        Return NOTOK
                    End If

                    ' Dispara la camara
                    controller.actionPerformed("takepicture", IIf(btBloqueoEspejo.Checked, 1, 0))

                    ' Espera a que se dispare la camara
                    If btBloqueoEspejo.Checked Then
                        ' Se le pasa el valor del espejo a la funcion TiempoCamara ya que si no fuese
                        ' número entero, existirían diferencias con la cámara
                        Call PausaMS(600 + msTV + 2000)

                    Else
                        ' Se le pasa el valor del espejo a la funcion TiempoCamara ya que si no fuese
                        ' número entero, existirían diferencias con la cámara
                        Call PausaMS(600 + msTV)

                    End If

                    ' Si se paso el valor de exposicion > 1 hay que parar igual
                    If mCancelar Then
                        verAddFotografias.Visible = False
                        Return NOTOK
                    End If

                End If

                'Pasamos a ejecutar el giro del macro
                LedVerde.Hide()
                LedRojo.Show()
                LedVerde.Refresh()

                ' DoEvents lets pending UI events, such as a cancel click, run before the motor
                ' moves.
                Application.DoEvents()
                '..............................................................................
                'NOTA: En el modo con USB se regula el paso maximo en el codigo,
                '      en el modo por Serial lo regula la ULN2003 en el microcontrolador
                If cfg.EngineType = frmCompartido.StackShotModel.StackShot Then
                    ' StackShot takes the whole move in one call, so the counter jumps to the
                    ' frame's end value; base 100 with pasosImg 5 at frame 3 shows 00000115.
                    Call StackShot_Move(pasosImg, movAvanza)

                    edPasos.Text = Format(cFotosTotales + cFotoActual * pasosImg, "00000000")
                    edPasos.Refresh()

                Else
                    ' Other engine types are stepped one at a time, each step writing the pattern
                    ' for the current phase, which lets a cancel stop mid-frame.
                    For i = 1 To pasosImg

                        If mCancelar Then
                            verAddFotografias.Visible = False
                            Return NOTOK
                        End If

                        ' An engine type with no branch here writes nothing, but mIndice and the
                        ' counter still advance.
                        If cfg.EngineType = frmCompartido.StackShotModel.Canon_TC80N3_controller Then
                            outUSBDirecto(semicicloPaso4Inv(mIndice - 1))
                        ElseIf cfg.EngineType = frmCompartido.StackShotModel.Tinker30_and_T90 Then
                            'Se emplea el ciclo de 4 pasos
                            outUSBDirecto(ciclo3Pasos(mIndice - 1))
                        ElseIf cfg.EngineType = frmCompartido.StackShotModel.Canon_RC6 Then
                            ' Canon_RC6 writes two values per step: a phase pattern, then a fixed
                            ' value chosen by direction.
                            If btAntihorario.Checked Then
                                outUSBDirecto(ciclo1Paso(mIndice - 1))
                                outUSBDirecto(8)
                            Else
                                outUSBDirecto(ciclo34Pasos(mIndice - 1))
                                outUSBDirecto(2)
                            End If
                        End If
                        ' mIndice stays within 1..numPasosModo: anticlockwise walks 4,3,2,1,4 and
                        ' clockwise walks 1,2,3,4,1 (1,2,1 for Canon_RC6). The arrays are read at
                        ' mIndice - 1.
                        If btAntihorario.Checked Then
                            mIndice -= 1
                            If mIndice <= 0 Then
                                mIndice = numPasosModo
                            End If
                        Else
                            mIndice += 1
                            If mIndice > numPasosModo Then
                                mIndice = 1
                            End If
                        End If

                        ' This is the counter after step i of frame cFotoActual; with base 100,
                        ' pasosImg 5, frame 2 and step 3 it shows 00000108.
                        edPasos.Text = Format(cFotosTotales + (cFotoActual - 1) * pasosImg + i, "00000000")
                        edPasos.Refresh()

                    Next i
                End If

                ' Para el amortiguador del macro
                Call PausaMS(cfg.TiempoEstabilizacion)

                LedRojo.Hide()
                LedVerde.Show()

                Application.DoEvents()

            Next cFotoActual

            ' numImagenFin is taken as one below model.numFoto when a model exists.
            If IsNothing(model) Then
                numImagenFin = numFotos
            Else
                numImagenFin = model.numFoto - 1
            End If

        Catch ex As Exception
            ' Any exception shows the message with the full exception text and returns NOTOK;
            ' Finally still hides the panel and resets Estado.
            MessageBox.Show(RM.GetString("String08") & " " & ex.Message & ". " & ex.ToString())
            Return NOTOK
        Finally
            verAddFotografias.Visible = False
            Estado = Macro.Esperando

        End Try
        Return OK
    End Function


    ''' <summary>
    ''' Takes a single shot outside the sequence. In Magnifier mode live view is stopped first, and
    ''' mirror lock sends 3 here rather than the 1 the sequence sends.
    ''' </summary>
    Private Sub btFoto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFoto.Click
        If cfg.LiveViewModo = frmCompartido.LiveViewMode.Magnifier Then
            If LiveViewRunning Then
                btLiveView.Checked = False
            End If
        End If
        bFotoPrevia = False
        controller.actionPerformed("takepicture", IIf(btBloqueoEspejo.Checked, 3, 0))
    End Sub


    Private Sub Imagen_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Imagen.MouseDown
        If e.Button = MouseButtons.Left Then
            RectPuntoRecorte = e.Location
            ' A new selection starts empty, so a click without a drag leaves no crop.
            RectRecorte = New Rectangle(e.Location, Size.Empty)
            RealizarRecorte = True ' Posibilidad de recorte
            VisualizaRecorte = False
            Imagen.Invalidate() ' Borrado
        End If
    End Sub

    ''' <summary>
    ''' A selection with positive width and height arms the crop and checks btRecortar; a plain
    ''' click, or a drag along one line, disarms it.
    ''' </summary>
    Private Sub Imagen_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Imagen.MouseUp
        If Not IsNothing(RectRecorte) Then
            If RectRecorte.Width > 0 And RectRecorte.Height > 0 Then
                RealizarRecorte = True ' Marca posibilidad de recorte 
                btRecortar.Checked = True
                VisualizaRecorte = False
            Else
                RealizarRecorte = False
                btRecortar.Checked = False
                VisualizaRecorte = True
            End If
        End If
    End Sub

    Private Sub Imagen_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Imagen.MouseMove
        ' Se mueve sobre la imagen
        If (e.Button = MouseButtons.Left) And (Not VisualizaRecorte) Then ' Se arrastra
            If e.Button = MouseButtons.Left Then
                Dim point As Point = e.Location
                ' The rectangle is normalised from the anchor and the pointer, so dragging up or
                ' left works: anchor (50,40) and pointer (20,70) give location (20,40) and size
                ' 30x30.
                RectRecorte.Location = New Point(Math.Min(RectPuntoRecorte.X, point.X), Math.Min(RectPuntoRecorte.Y, point.Y))
                RectRecorte.Size = New Size(Math.Abs(RectPuntoRecorte.X - point.X), Math.Abs(RectPuntoRecorte.Y - point.Y))
                Imagen.Invalidate()
            End If
        End If
    End Sub

    Private Sub Imagen_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Imagen.Paint
        If Not IsNothing(Imagen.Image) Then
            ' The selection is filled only when there is an image, the rectangle has area and
            ' VisualizaRecorte is False; after btRecortar turns the crop off, the rectangle is
            ' kept but not drawn.
            If Not IsNothing(RectRecorte) And RectRecorte.Width > 0 And RectRecorte.Height > 0 And Not VisualizaRecorte Then
                ' dibuja seleccion
                e.Graphics.FillRectangle(selectionBrush, RectRecorte)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Flips RealizarRecorte and the button check together and keeps VisualizaRecorte opposite to
    ''' them, then repaints to show or hide the selection.
    ''' </summary>
    Private Sub btRecortar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btRecortar.Click
        If RealizarRecorte Then
            RealizarRecorte = False ' Desactivacion del recorte
            btRecortar.Checked = False
            VisualizaRecorte = True
        Else
            RealizarRecorte = True ' Activacion del recorte
            btRecortar.Checked = True
            VisualizaRecorte = False
        End If
        Imagen.Invalidate() ' Borrado
    End Sub

    Private Sub btSubStackHelicon_CheckedChanged(sender As Object, e As EventArgs) Handles btSubStackHelicon.CheckedChanged
        If btSubStackHelicon.Checked Then
            SubStack = True
            btSubStackHelicon.BackColor = Color.Red
            frmSubApiladoHelicon.Modo = frmPrincipal.ModoSubStack.Setup
            frmSubApiladoHelicon.ProgramaApilado = frmPrincipal.ProgramaApilado.Helicon
            ' Helicon's setup form opens with ShowDialog, so this handler waits until it closes;
            ' CombineZP and Zerene use Show and return at once.
            frmSubApiladoHelicon.ShowDialog()
        Else
            ' SubStack is one flag for all three buttons, so unchecking any of them clears it even
            ' if another is still checked.
            SubStack = False
            btSubStackHelicon.BackColor = Color.FromKnownColor(KnownColor.Control)
        End If
        Application.DoEvents()
    End Sub

    Private Sub btSubStackCombineZP_CheckedChanged(sender As Object, e As EventArgs) Handles btSubStackCombineZP.CheckedChanged
        If btSubStackCombineZP.Checked Then
            SubStack = True
            btSubStackCombineZP.BackColor = Color.Red
            frmSubApiladoCombineZP.Modo = frmPrincipal.ModoSubStack.Setup
            frmSubApiladoCombineZP.ProgramaApilado = frmPrincipal.ProgramaApilado.CombineZP
            frmSubApiladoCombineZP.Show()
        Else
            SubStack = False
            btSubStackCombineZP.BackColor = Color.FromKnownColor(KnownColor.Control)
        End If
        Application.DoEvents()
    End Sub

    Private Sub btSubStackZerene_CheckedChanged(sender As Object, e As EventArgs) Handles btSubStackZerene.CheckedChanged
        If btSubStackZerene.Checked Then
            SubStack = True
            btSubStackZerene.BackColor = Color.Red
            frmSubApiladoZerene.Modo = frmPrincipal.ModoSubStack.Setup
            frmSubApiladoZerene.ProgramaApilado = frmPrincipal.ProgramaApilado.Zerene
            frmSubApiladoZerene.Show()
        Else
            SubStack = False
            btSubStackZerene.BackColor = Color.FromKnownColor(KnownColor.Control)
        End If
        Application.DoEvents()
    End Sub


End Class

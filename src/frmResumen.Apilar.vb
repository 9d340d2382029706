' Builds a focus stack from the photos checked in ListaFotos. Each checked photo is copied, shrunk
' or cropped into a tmp subfolder of frmPrincipal.cfg.PathFotos, and that whole folder is handed
' to an external stacker (Helicon Focus, CombineZP or Zerene Stacker) started through Shell. When
' a stacker's sub-stacking toggle is on, the work is passed to a sub-stacking form instead and the
' local preparation is not used for it. A run counts as successful only if the expected JPEG
' appears in PathFotos. Then an Apilados record is added to colApilados, a checked entry is
' appended to ListaApilados and that stacker's suffix counter is increased so the next result gets
' a new name. The flag mCancelar is cleared at the start and tested between photos and around each
' external run, and any exception ends the run with a message box.
Imports System.IO
Imports System.Drawing.Imaging

Partial Public Class frmResumen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Relies on form-level state: numImagenIni and numImagenFin name the series in labels and file
    ''' names, RectRecorteAntes holds the crop rectangle in work-area coordinates, colApilados
    ''' collects result records, and sufijoApiladoHelicon, sufijoApiladoCombineZP and
    ''' sufijoApiladoZerene are advanced here after each successful stack.
    ''' </summary>
    Private Sub btApilar_Click(sender As Object, e As EventArgs) Handles btApilar.Click
        Dim PathTmp, salidaAlineacion, NombreArchivoAntesRecorte As String
        Dim AltoRecorte, AnchoRecorte As Integer
        Dim PosXOrigen, PosYOrigen As Integer
        Dim imgPhotoOrigen, imgPhotoDestino As Bitmap
        Dim fresize As Double
        Dim canvas As Graphics
        Dim recOrig, recDest As Rectangle
        Dim NombreArchivoTmp As String
        Dim PosX, PosY As Integer
        Dim imgPhoto As Bitmap
        Dim ancho_p, alto_p As Integer
        Dim img As Bitmap
        Dim fresize_i As Double
        Dim canvas_i As Graphics
        Dim ratio_x, ratio_y As Double
        Dim recorte_origen, recorte_destino As Rectangle
        Dim ancho_v, alto_v, PosX_v, PosY_v As Integer
        Dim colApilado As Apilados
        Dim ficherodestino As String
        Dim elemento As ListViewItem
        Dim fich As String
        Dim stopwatch_p As Stopwatch
        Dim comando As String
        Dim desplazamientoTotal_p As Double
        Dim tiempoApilado_p As TimeSpan
        Dim salida_p, tmpImagen_p As String
        Dim i As Integer

        Dim colApiladoCZP As Apilados
        Dim ficherodestinoCZP As String
        Dim elementoCZP As ListViewItem
        Dim ficheroCZP As String
        Dim stopwatchCZP As Stopwatch
        Dim comandoCZP As String
        Dim desplazamientoTotalCzp As Double
        Dim tiempoApiladoCzp As TimeSpan
        Dim salidaCzp, tmpImagenCzp As String
        Dim j As Integer

        Dim colApiladoZerene As Apilados
        Dim ficherodestinoZerene As String
        Dim elementoZerene As ListViewItem
        Dim ficheroZerene As String
        Dim stopwatchZerene As Stopwatch
        Dim comandoZerene As String
        Dim desplazamientoTotalZerene As Double
        Dim tiempoApiladoZerene As TimeSpan
        Dim salidaZerene, tmpImagenZerene As String
        Dim k As Integer
        ' Buscar, strLine and lineaComando are used only to read and rebuild Zerene's launch
        ' command.
        Dim Buscar As String
        Dim strLine As String
        Dim lineaComando As String
    
        Try
            ' A plain Helicon stack is refused when Count - 1 exceeds 255, that is with 257 or
            ' more checked photos; with Helicon sub-stacking on, this check is not applied.
            If rbApiladoHelicon.Checked = True And btSubStackHelicon.Checked = False Then
                If ListaFotos.CheckedIndices.Count - 1 > 255 Then
                    MessageBox.Show(RM.GetString("String187"))
                    Exit Sub
                End If
            End If

            ' With its substack toggle on, a stacker is delegated to its sub-stacking form with
            ' the series range and True. Its own section further down is then skipped, because
            ' every section requires the toggle to be off.
            If rbApiladoHelicon.Checked = True And btSubStackHelicon.Checked = True Then
                frmPrincipal.frmSubApiladoHelicon.SubApilado(numImagenIni, numImagenFin, True)
            End If

            If rbApiladoCombineZP.Checked = True And btSubStackCombineZP.Checked = True Then
                frmPrincipal.frmSubApiladoCombineZP.SubApilado(numImagenIni, numImagenFin, True)
            End If

            If rbApiladoZerene.Checked = True And btSubStackZerene.Checked = True Then
                frmPrincipal.frmSubApiladoZerene.SubApilado(numImagenIni, numImagenFin, True)
            End If

            ' Runs when at least one stacker is selected without sub-stacking; the temporary
            ' folder is prepared once and shared by every section that runs.
            If ((rbApiladoHelicon.Checked = True And btSubStackHelicon.Checked = False) Or
                (rbApiladoCombineZP.Checked = True And btSubStackCombineZP.Checked = False) Or
                (rbApiladoZerene.Checked = True And btSubStackZerene.Checked = False)) Then

                ' Forces a collection and waits for finalizers before any photo is loaded, so the
                ' loop starts with as much memory released as possible.
                GC.Collect()
                GC.WaitForPendingFinalizers()

                btSalir.Text = RM.GetString("String188")

                ' mCancelar is cleared before any work so an earlier cancel does not stop this
                ' run; a stack needs at least two checked photos.
                mCancelar = False
                If ListaFotos.CheckedIndices.Count <= 1 Then
                    MsgBox(RM.GetString("String53"))
                    Exit Sub
                End If

                ' The range is shown as six-digit zero-padded numbers after the String01 prefix,
                ' e.g. 12 and 57 become 000012.jpg and 000057.jpg.
                lbEstado.Text = RM.GetString("String54") & " " & RM.GetString("String01") & Format(numImagenIni, "000000") & ".jpg " & RM.GetString("String13") & " " & RM.GetString("String01") & Format(numImagenFin, "000000") & ".jpg"

                ' Elimino la carpeta temporal, por si ya existe
                PathTmp = frmPrincipal.cfg.PathFotos & "\tmp"
                ' Each stacker receives the tmp folder as a whole, so files left from an earlier
                ' run would join the stack; the recursive delete leaves only this run's photos in
                ' it.
                If Directory.Exists(PathTmp) = True Then
                    Directory.Delete(PathTmp, True)
                End If
                ' Short pauses separate the recursive delete from re-creating the same path.
                PausaMS(250)

                ' Creo la carpeta temporal
                Directory.CreateDirectory(PathTmp)
                PausaMS(250)

                lbEstado.Text = RM.GetString("String14")
                lbEstado.Refresh()

                ' Each checked photo goes one of three ways: copied unchanged when no pre-crop is
                ' set and the full-size choice (String184) is selected, redrawn smaller, or
                ' cropped to RectRecorteAntes. Every way writes a file with the photo's own name
                ' into PathTmp.
                For i = 0 To ListaFotos.CheckedIndices.Count - 1

                    If btRecortarAntes.Checked = False Then

                        If edTamSalida.Text = RM.GetString("String184") Then

                            ' Copio todas las imágenes sin redimensionar
                            File.Copy(frmPrincipal.cfg.PathFotos & "\" & ListaFotos.Items(ListaFotos.CheckedIndices.Item(i)).Text, PathTmp & "\" & ListaFotos.Items(ListaFotos.CheckedIndices.Item(i)).Text)

                        Else

                            ' Redimensiono las imagenes y las guardo en una carpeta temporal
                            NombreArchivoTmp = System.IO.Path.GetTempPath & "TmpResumen_" & ListaFotos.Items(ListaFotos.CheckedIndices.Item(i)).Text
                            ' The photo is copied to the system temp folder and loaded from that
                            ' copy, so the Bitmap holds its file lock on the copy and not on the
                            ' original. An old copy is deleted first because File.Copy without
                            ' overwrite throws when the target exists.
                            If File.Exists(NombreArchivoTmp) = True Then
                                File.Delete(NombreArchivoTmp)
                            End If
                            File.Copy(frmPrincipal.cfg.PathFotos & "\" & ListaFotos.Items(ListaFotos.CheckedIndices.Item(i)).Text, NombreArchivoTmp)
                            imgPhotoOrigen = New Bitmap(NombreArchivoTmp)
                            AnchoRecorte = imgPhotoOrigen.Width
                            AltoRecorte = imgPhotoOrigen.Height
                            PosXOrigen = 0
                            PosYOrigen = 0
                            PosX = Convert.ToInt32((AnchoRecorte - PosXOrigen) / 2)
                            PosY = Convert.ToInt32((AltoRecorte - PosYOrigen) / 2)

                            ' Calculo las dimensiones de la foto de salida
                            ' Para ello, dependiendo del tamaño de la imagen de salida elegido, divido las dimensiones de la imagen resultante
                            If edTamSalida.Text = "1/2" Then
                                ' Both sides are divided by the same factor and rounded by
                                ' Convert.ToInt32, which rounds halves to even: a 6000x4001 photo
                                ' at 1/2 gives 3000x2000. Any other text leaves the full
                                ' dimensions, and the photo is redrawn and re-encoded at its own
                                ' size.
                                AnchoRecorte = Convert.ToInt32(AnchoRecorte / 2)
                                AltoRecorte = Convert.ToInt32(AltoRecorte / 2)
                            ElseIf edTamSalida.Text = "1/4" Then
                                AnchoRecorte = Convert.ToInt32(AnchoRecorte / 4)
                                AltoRecorte = Convert.ToInt32(AltoRecorte / 4)
                            ElseIf edTamSalida.Text = "1/8" Then
                                AnchoRecorte = Convert.ToInt32(AnchoRecorte / 8)
                                AltoRecorte = Convert.ToInt32(AltoRecorte / 8)
                            End If
                            ' For 6000x4000 at 1/4 both ratios are 0.25, so the width branch sets
                            ' fresize to 0.25, PosXOrigen to 1500 and PosX to 0. When no side is
                            ' reduced, the test fails and fresize stays 0.
                            fresize = 0
                            If imgPhotoOrigen.Width > AnchoRecorte Or imgPhotoOrigen.Height > AltoRecorte Then
                                If (AltoRecorte / imgPhotoOrigen.Height) < (AnchoRecorte / imgPhotoOrigen.Width) Then
                                    fresize = IIf((AltoRecorte / imgPhotoOrigen.Height) > 1, imgPhotoOrigen.Height / AltoRecorte, AltoRecorte / imgPhotoOrigen.Height)
                                Else
                                    fresize = IIf((AnchoRecorte / imgPhotoOrigen.Width) > 1, imgPhotoOrigen.Width / AnchoRecorte, AnchoRecorte / imgPhotoOrigen.Width)
                                End If
                            End If
                            PosXOrigen = Convert.ToInt32(imgPhotoOrigen.Width * fresize)
                            PosYOrigen = Convert.ToInt32(imgPhotoOrigen.Height * fresize)
                            PosX = (AnchoRecorte - PosXOrigen) / 2
                            PosY = (AltoRecorte - PosYOrigen) / 2

                            ' The whole source is drawn into the smaller destination rectangle, so
                            ' DrawImage does the scaling, and the aspect ratio holds because both
                            ' sides share one divisor.
                            recOrig = New Rectangle(0, 0, imgPhotoOrigen.Width, imgPhotoOrigen.Height)
                            recDest = New Rectangle(0, 0, AnchoRecorte, AltoRecorte)

                            ' Mirroring uses X' = Width - X - RectWidth. For a rectangle that
                            ' covers the whole photo this gives 0 again, so the full-size source
                            ' here is unchanged.
                            If frmPrincipal.cfg.InvertirImagenes = True Then
                                recOrig.X = imgPhotoOrigen.Width - recOrig.X - recOrig.Width
                                recOrig.Y = imgPhotoOrigen.Height - recOrig.Y - recOrig.Height
                            End If
                            ' The target is 24-bit RGB and is saved at compression setting 100
                            ' under the photo's own name in PathTmp. The intermediate copy in the
                            ' temp folder is only removed when the same photo name is processed
                            ' again.
                            imgPhotoDestino = New Bitmap(AnchoRecorte, AltoRecorte, Imaging.PixelFormat.Format24bppRgb)
                            canvas = Graphics.FromImage(imgPhotoDestino)
                            canvas.DrawImage(imgPhotoOrigen, recDest, recOrig, GraphicsUnit.Pixel)
                            SaveJpegWithCompressionSetting(imgPhotoDestino, PathTmp & "\" & ListaFotos.Items(ListaFotos.CheckedIndices.Item(i)).Text, 100)

                            ' Libero los recursos utilizados
                            imgPhotoOrigen.Dispose()
                            ' Disposing both bitmaps and the Graphics, then collecting, keeps
                            ' memory from piling up across many large photos.
                            imgPhotoDestino.Dispose()
                            canvas.Dispose()

                            GC.Collect()
                            GC.WaitForPendingFinalizers()

                        End If

                    Else

                        ' Hay que recortar incluso antes de redimensionar
                        NombreArchivoAntesRecorte = System.IO.Path.GetTempPath & "TmpResumen_" & ListaFotos.Items(ListaFotos.CheckedIndices.Item(i)).Text
                        ' Same temp-copy step as the resize path, for the same lock and overwrite
                        ' reasons.
                        If File.Exists(NombreArchivoAntesRecorte) = True Then
                            File.Delete(NombreArchivoAntesRecorte)
                        End If
                        File.Copy(frmPrincipal.cfg.PathFotos & "\" & ListaFotos.Items(ListaFotos.CheckedIndices.Item(i)).Text, NombreArchivoAntesRecorte)
                        imgPhoto = New Bitmap(NombreArchivoAntesRecorte)

                        ' A crop is applied only when the stored rectangle has positive width and
                        ' height; otherwise the photo is re-saved whole. This path never reads
                        ' edTamSalida, so a crop stays at the photo's full resolution.
                        If RectRecorteAntes.Width > 0 And RectRecorteAntes.Height > 0 Then
                            ' Si tengo un rectángulo de recorte válido
                            ' Obtengo el tamaño del área de trabajo
                            ancho_p = Me.Width - 441
                            ' The work area is the form size minus fixed offsets. The mapping
                            ' below assumes RectRecorteAntes was drawn over the photo shown at
                            ' this same size and centering, so both must agree for the crop to
                            ' land on the intended pixels.
                            alto_p = Me.Height - 106
                            ancho_v = 0
                            alto_v = 0
                            ' Calculo el centro del área de trabajo
                            PosX_v = convert.ToInt32((ancho_p - ancho_v) / 2)
                            PosY_v = convert.ToInt32((alto_p - alto_v) / 2)
                            ' fresize_i is the factor that fits the photo into the work area.
                            ' Example: 6000x4000 into 1200x800 gives 800/4000 = 0.2 and 1200/6000
                            ' = 0.2, so the factor is 0.2 and the displayed image is 1200x800. A
                            ' photo that already fits is shown at its own size, factor 1.
                            fresize_i = 1
                            ' The outer test guarantees at least one ratio below 1, and the
                            ' smaller ratio is the one taken, so the IIf always yields that ratio
                            ' itself.
                            If imgPhoto.Width > ancho_p Or imgPhoto.Height > alto_p Then
                                If (alto_p / imgPhoto.Height) < (ancho_p / imgPhoto.Width) Then
                                    fresize_i = IIf((alto_p / imgPhoto.Height) > 1, imgPhoto.Height / alto_p, alto_p / imgPhoto.Height)
                                Else
                                    fresize_i = IIf((ancho_p / imgPhoto.Width) > 1, imgPhoto.Width / ancho_p, ancho_p / imgPhoto.Width)
                                End If
                            End If
                            ' ancho_v and alto_v are the displayed size, and PosX_v and PosY_v are
                            ' its centered top-left offset. For example, 4000x4000 in a 1200x800
                            ' area gives factor 0.2, a display of 800x800 and an offset of 200,0.
                            ancho_v = convert.ToInt32(imgPhoto.Width * fresize_i)
                            alto_v = convert.ToInt32(imgPhoto.Height * fresize_i)
                            PosX_v = (ancho_p - ancho_v) / 2
                            PosY_v = (alto_p - alto_v) / 2

                            ' Calculo los factores de escala origne/destino
                            ratio_x = ancho_v / RectRecorteAntes.Width
                            ' Dividing the photo's size by these ratios gives the crop size in
                            ' photo pixels. Example: 6000x4000 shown at 0.2 with offset 0 and a
                            ' crop at Left 300, Top 200 of 400x200 gives ratios 3 and 4, so the
                            ' source rectangle is X 1500, Y 1000, 2000x1000.
                            ratio_y = alto_v / RectRecorteAntes.Height

                            ' Calculo el rectángulo de recorte en el que se va a hacer el resize
                            recorte_origen = New Rectangle(convert.ToInt32((RectRecorteAntes.Left - PosX_v) / fresize_i), convert.ToInt32((RectRecorteAntes.Top - PosY_v) / fresize_i), convert.ToInt32(imgPhoto.Width / ratio_x), convert.ToInt32(imgPhoto.Height / ratio_y))

                            ' With InvertirImagenes, the previous example's region moves to X 6000
                            ' - 1500 - 2000 = 2500 and Y 4000 - 1000 - 1000 = 2000. The same-sized
                            ' area is taken from the opposite side of the photo, and the pixels
                            ' are not flipped.
                            If frmPrincipal.cfg.InvertirImagenes = True Then
                                recorte_origen.X = imgPhoto.Width - recorte_origen.X - recorte_origen.Width
                                recorte_origen.Y = imgPhoto.Height - recorte_origen.Y - recorte_origen.Height
                            End If

                            ' Y esta es la parte del rectángulo de recorte en la que se va a dibujar
                            recorte_destino = New Rectangle(0, 0, recorte_origen.Width, recorte_origen.Height)

                            ' -- Creo un Bitmap con las nuevas dimensiones 
                            img = New Bitmap(recorte_destino.Width, recorte_destino.Height, PixelFormat.Format24bppRgb)

                            ' Creo el Graphics con la imagen input
                            canvas_i = Graphics.FromImage(img)
                            ' Dibujo la foto original redimensionada
                            canvas_i.DrawImage(imgPhoto, recorte_destino, recorte_origen, GraphicsUnit.Pixel)
                            ' Guardo el resultado en un archivo, con una configuración de compresión del 100%
                            SaveJpegWithCompressionSetting(img, PathTmp & "\" & ListaFotos.Items(ListaFotos.CheckedIndices.Item(i)).Text, 100)
                            ' DIspose para liberar memoria
                            img.Dispose()
                            ' Libero los recursos utilizados
                            canvas_i.Dispose()

                            GC.Collect()
                            GC.WaitForPendingFinalizers()

                        Else
                            ' No hago redimensión y me vale tal y como está
                            SaveJpegWithCompressionSetting(imgPhoto, PathTmp & "\" & ListaFotos.Items(ListaFotos.CheckedIndices.Item(i)).Text, 100)
                        End If
                        ' Libero el recurso usado con la imagen original
                        imgPhoto.Dispose()

                        ' The original Bitmap is disposed after both crop outcomes, which releases
                        ' the lock on its temp copy before the next photo.
                        GC.Collect()
                        GC.WaitForPendingFinalizers()

                    End If

                    ' Progress shows photos done out of the checked total, e.g. (3/40). DoEvents
                    ' lets queued UI events run, so a change to mCancelar is seen after the
                    ' current photo.
                    lbEstado.Text = RM.GetString("String14") & "(" & (i + 1).ToString & "/" & ListaFotos.CheckedIndices.Count.ToString & ")"
                    lbEstado.Refresh()
                    Application.DoEvents()

                    ' Leaving here keeps the partly filled tmp folder; the next run deletes it
                    ' before starting.
                    If mCancelar = True Then
                        Exit Sub
                    End If
                Next i

                GC.Collect()
                GC.WaitForPendingFinalizers()

                ' salidaAlineacion is overwritten by each section that runs, so it always
                ' describes the stacker whose record is being built.
                salidaAlineacion = ""

                '------------------------------------------------------------------------------------
                '- Apilado de la serie (HELICON)
                '------------------------------------------------------------------------------------
                If rbApiladoHelicon.Checked = True And btSubStackHelicon.Checked = False Then
                    ' The three sections follow the same order: status, output name, timer,
                    ' external run with cancel checks before and after, existence check, record,
                    ' list entry and suffix increment. Each section is tested on its own.
                    lbEstado.Text = RM.GetString("String15") & " Helicon. " & RM.GetString("String16")
                    lbEstado.Refresh()
                    Application.DoEvents()

                    ' The name is the String02 prefix, a stacker letter, the six-digit first image
                    ' number, an underscore and the suffix: first image 12 with suffix 3 gives the
                    ' prefix plus H000012_3.jpg.
                    ficherodestino = frmPrincipal.cfg.PathFotos & "\" & RM.GetString("String02") & "H" & Format(numImagenIni, "000000") & "_" & sufijoApiladoHelicon & ".jpg"

                    ' Arranco el cronómetro
                    stopwatch_p = New Stopwatch()
                    ' The stopwatch covers the whole external run, including the wait for the
                    ' process to exit.
                    stopwatch_p.Start()
                    ' The method is taken from the radio buttons as 0, 1 or 2, saved as A, B or C
                    ' in the description, along with the radius, the smoothing and the full output
                    ' path. Paths are quoted so spaces in them survive.
                    comando = """" & frmConfiguracion.edDirHelicon.Text & "\HeliconFocus.exe"" """ & PathTmp & """ -silent -mp:" & IIf(rbHeliconMetodoA.Checked, "0", IIf(rbHeliconMetodoB.Checked, "1", "2")) & " -rp:" & edHeliconRadio.Value.ToString & " -sp:" & edHeliconSuavizado.Value.ToString & " -save:""" & ficherodestino & """ -j:12"
                    If mCancelar = True Then
                        Exit Sub
                    End If
                    ' Shell with Wait True and timeout -1 blocks until the process exits, so the
                    ' UI thread is busy meanwhile and mCancelar can change only before or after
                    ' this call.
                    Shell(comando, AppWinStyle.MinimizedNoFocus, True, -1)
                    If mCancelar = True Then
                        Exit Sub
                    End If
                    salidaAlineacion = RM.GetString("String17") & " " & IIf(rbHeliconMetodoA.Checked, "A", IIf(rbHeliconMetodoB.Checked, "B", "C")) & ", " & RM.GetString("String18") & " " & edHeliconRadio.Value.ToString & ", " & RM.GetString("String19") & " " & edHeliconSuavizado.Value.ToString
                    ' Success is judged only by the output file existing. On failure the button
                    ' caption is switched and a message shown, and no record is added and no
                    ' suffix advanced.
                    If File.Exists(ficherodestino) = False Then
                        btSalir.Text = RM.GetString("String189")
                        MessageBox.Show(RM.GetString("String22"))
                        Exit Sub
                    End If
                    ' Paro el cronómetro
                    stopwatch_p.Stop()
                    ' Obtengo el tiempo en formato timespan, para poder obtener horas, minutos, segundos...
                    tiempoApilado_p = stopwatch_p.Elapsed

                    ' Construyo el string que tengo que guardar para poder ver más adelante los parámetros de apilación
                    salida_p = ""
                    tmpImagen_p = ""
                    With tiempoApilado_p
                        ' salida_p holds eight localized labels, one per line. tmpImagen_p holds
                        ' the eight matching values in the same order: photo count, step, total
                        ' travel, folder, range or Several, stacker settings, file name and
                        ' elapsed time.
                        salida_p = RM.GetString("String23") & " " & vbCrLf &
                                   RM.GetString("String24") & " " & vbCrLf &
                                   RM.GetString("String25") & " " & vbCrLf &
                                   RM.GetString("String26") & " " & vbCrLf &
                                   RM.GetString("String27") & " " & vbCrLf &
                                   RM.GetString("String28") & " " & vbCrLf &
                                   RM.GetString("String29") & " " & vbCrLf &
                                   RM.GetString("String30") & " "
                    End With

                    ' Total travel is the step from frmPrincipal times the checked count, e.g.
                    ' 0.05 × 40 is written as 2.0000000 mm. The step text is parsed with the
                    ' current culture.
                    desplazamientoTotal_p = Convert.ToDouble(frmPrincipal.edDesplazamiento.Text) * ListaFotos.CheckedIndices.Count
                    ' The range is written only when every listed photo is checked, otherwise
                    ' Several. The time shows hours, minutes, seconds and hundredths, e.g. 65.437
                    ' s becomes 00:01:05.43, since Milliseconds \ 10 truncates.
                    tmpImagen_p = ListaFotos.CheckedIndices.Count.ToString & vbCrLf & frmPrincipal.edDesplazamiento.Text & " mm" & vbCrLf & Format(desplazamientoTotal_p, "##,##0.0000000") & " mm" & vbCrLf & frmPrincipal.cfg.PathFotos & vbCrLf & IIf(Not (ListaFotos.CheckedIndices.Count = ListaFotos.Items.Count), "Several", RM.GetString("String01") & Format(numImagenIni, "000000") & ".jpg " & RM.GetString("String13") & " " & RM.GetString("String01") & Format(numImagenFin, "000000") & ".jpg") & vbCrLf & salidaAlineacion & vbCrLf & RM.GetString("String02") & "H" & Format(numImagenIni, "000000") & "_" & sufijoApiladoHelicon & ".jpg" & vbCrLf & String.Format("{0:00}:{1:00}:{2:00}.{3:00}", tiempoApilado_p.Hours, tiempoApilado_p.Minutes, tiempoApilado_p.Seconds, tiempoApilado_p.Milliseconds \ 10)
                    ' The record keeps the labels, values and file name plus the crop and size
                    ' options used, so the stack's parameters can be shown again later.
                    colApilado = New Apilados
                    With colApilado
                        .lbApilado = salida_p
                        .edApilado = tmpImagen_p
                        .fichApilado = RM.GetString("String02") & "H" & Format(numImagenIni, "000000") & "_" & sufijoApiladoHelicon & ".jpg"
                        ' Añado los parámetros del recorte y redimensión
                        .RecortarAntes = btRecortarAntes.Checked
                        .TamSalida = edTamSalida.Text
                    End With
                    colApilados.Add(colApilado)
                    fich = colApilado.fichApilado
                    elemento = New ListViewItem(fich) With {.Checked = True}

                    ' Every existing row is deselected so that only the new, checked entry ends up
                    ' selected.
                    For i = 0 To ListaApilados.Items.Count - 1
                        ListaApilados.Items(i).Selected = False
                    Next i

                    ListaApilados.Items.Add(elemento)
                    ListaApilados.Items.Item(ListaApilados.Items.Count - 1).Selected = True
                    ListaApilados.Select()
                    Application.DoEvents()

                    ' The suffix is advanced only after success, so the next stack from the same
                    ' first image gets a new name instead of overwriting.
                    sufijoApiladoHelicon += 1

                End If
                '------------------------------------------------------------------------------------

                '------------------------------------------------------------------------------------
                '- Apilado de la serie (COMBINEZP)
                '------------------------------------------------------------------------------------
                If rbApiladoCombineZP.Checked = True And btSubStackCombineZP.Checked = False Then
                    lbEstado.Text = RM.GetString("String15") & " CombineZP. " & RM.GetString("String16")
                    lbEstado.Refresh()
                    Application.DoEvents()

                    ' Same naming scheme as Helicon, with the letter C and CombineZP's own suffix
                    ' counter.
                    ficherodestinoCZP = frmPrincipal.cfg.PathFotos & "\" & RM.GetString("String02") & "C" & Format(numImagenIni, "000000") & "_" & sufijoApiladoCombineZP & ".jpg"

                    ' Arranco el cronómetro
                    stopwatchCZP = New Stopwatch()
                    stopwatchCZP.Start()

                    ' CombineZP receives the tmp folder, the method name exactly as typed in
                    ' edCombineZPMetodo and the output path, each quoted, followed by fixed
                    ' switches.
                    comandoCZP = """" & frmConfiguracion.edDirCombineZP.Text & "\CombineZP.exe"" """ & PathTmp & """ """ & edCombineZPMetodo.Text & """ """ & ficherodestinoCZP & """ -c -q"
                    If mCancelar = True Then
                        Exit Sub
                    End If
                    Shell(comandoCZP, AppWinStyle.MinimizedNoFocus, True, -1)
                    If mCancelar = True Then
                        Exit Sub
                    End If
                    salidaAlineacion = RM.GetString("String20") & " " & edCombineZPMetodo.Text
                    If File.Exists(ficherodestinoCZP) = False Then
                        btSalir.Text = RM.GetString("String189")
                        MessageBox.Show(RM.GetString("String22"))
                        Exit Sub
                    End If
                    ' Paro el cronómetro
                    stopwatchCZP.Stop()
                    ' Obtengo el tiempo en formato timespan, para poder obtener horas, minutos, segundos...
                    tiempoApiladoCZP = stopwatchCZP.Elapsed

                    ' Construyo el string que tengo que guardar para poder ver más adelante los parámetros de apilación
                    salidaCzp = ""
                    tmpImagenCzp = ""
                    With tiempoApiladoCZP
                        salidaCzp = RM.GetString("String23") & " " & vbCrLf &
                                   RM.GetString("String24") & " " & vbCrLf &
                                   RM.GetString("String25") & " " & vbCrLf &
                                   RM.GetString("String26") & " " & vbCrLf &
                                   RM.GetString("String27") & " " & vbCrLf &
                                   RM.GetString("String28") & " " & vbCrLf &
                                   RM.GetString("String29") & " " & vbCrLf &
                                   RM.GetString("String30") & " "
                    End With

                    desplazamientoTotalCzp = Convert.ToDouble(frmPrincipal.edDesplazamiento.Text) * ListaFotos.CheckedIndices.Count
                    ' Same eight-value layout as the Helicon record, with C in the file name and
                    ' the CombineZP method as the settings line.
                    tmpImagenCzp = ListaFotos.CheckedIndices.Count.ToString & vbCrLf & frmPrincipal.edDesplazamiento.Text & " mm" & vbCrLf & Format(desplazamientoTotalCzp, "##,##0.0000000") & " mm" & vbCrLf & frmPrincipal.cfg.PathFotos & vbCrLf & IIf(Not (ListaFotos.CheckedIndices.Count = ListaFotos.Items.Count), "Several", RM.GetString("String01") & Format(numImagenIni, "000000") & ".jpg " & RM.GetString("String13") & " " & RM.GetString("String01") & Format(numImagenFin, "000000") & ".jpg") & vbCrLf & salidaAlineacion & vbCrLf & RM.GetString("String02") & "C" & Format(numImagenIni, "000000") & "_" & sufijoApiladoCombineZP & ".jpg" & vbCrLf & String.Format("{0:00}:{1:00}:{2:00}.{3:00}", tiempoApiladoCZP.Hours, tiempoApiladoCZP.Minutes, tiempoApiladoCZP.Seconds, tiempoApiladoCZP.Milliseconds \ 10)
                    colApiladoCZP = New Apilados
                    With colApiladoCZP
                        .lbApilado = salidaCzp
                        .edApilado = tmpImagenCzp
                        .fichApilado = RM.GetString("String02") & "C" & Format(numImagenIni, "000000") & "_" & sufijoApiladoCombineZP & ".jpg"
                        ' Añado los parámetros del recorte y redimensión
                        .RecortarAntes = btRecortarAntes.Checked
                        .TamSalida = edTamSalida.Text
                    End With
                    colApilados.Add(colApiladoCZP)
                    ficheroCZP = colApiladoCZP.fichApilado
                    elementoCZP = New ListViewItem(ficheroCZP) With {.Checked = True}

                    For j = 0 To ListaApilados.Items.Count - 1
                        ListaApilados.Items(j).Selected = False
                    Next
                    ListaApilados.Items.Add(elementoCZP)
                    ListaApilados.Items(ListaApilados.Items.Count - 1).Selected = True
                    ListaApilados.Select()
                    Application.DoEvents()

                    ' Advanced only after the output file was found, as for Helicon.
                    sufijoApiladoCombineZP += 1

                End If
                '------------------------------------------------------------------------------------

                '------------------------------------------------------------------------------------
                '- Apilado de la serie (ZERENE)
                '------------------------------------------------------------------------------------
                If rbApiladoZerene.Checked = True And btSubStackZerene.Checked = False Then
                    lbEstado.Text = RM.GetString("String15") & " Zerene Stacker. " & RM.GetString("String16")
                    lbEstado.Refresh()
                    Application.DoEvents()

                    ' Same naming scheme with the letter Z. The name is rebuilt twice below: once
                    ' without extension for the script and once as a full path for the check.
                    ficherodestinoZerene = frmPrincipal.cfg.PathFotos & "\" & RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & "_" & sufijoApiladoZerene & ".jpg"

                    ' Arranco el cronómetro
                    stopwatchZerene = New Stopwatch()
                    stopwatchZerene.Start()

                    ' Zerene's own launch command is read from zerenstk.launchcmd under the user's
                    ' application data folder; if that file is absent, OpenText throws and the
                    ' outer Catch reports it.
                    Buscar = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\ZereneStacker\zerenstk.launchcmd"
                    lineaComando = ""
                    Using OpenFile As StreamReader = File.OpenText(Buscar)
                        ' Lines are joined without separators, so a command split over several
                        ' lines becomes one string.
                        Do
                            strLine = OpenFile.ReadLine
                            If strLine IsNot Nothing Then lineaComando &= strLine
                        Loop Until strLine Is Nothing
                    End Using

                    ' The command is cut right after com.zerenesystems.stacker.gui.MainFrame (its
                    ' start index plus its 39 characters), dropping anything after it. The run
                    ' options, the script path in the temp folder and the quoted tmp folder are
                    ' then appended. If the class name is missing, IndexOf returns -1 and only the
                    ' first 38 characters are kept.
                    comandoZerene = lineaComando.Substring(0, lineaComando.IndexOf("com.zerenesystems.stacker.gui.MainFrame") + 39) & " -noSplashScreen " & "-exitOnBatchScriptCompletion -runMinimized" & " -batchScript """ & System.IO.Path.GetTempPath & "ZereneStacker.xml"" " & """" & PathTmp & """"

                    ' Borro el ZereneStacker.xml para que no me hace preguntas
                    Try
                        ' The script is written with AppendAllText, so an old file would keep the
                        ' previous script ahead of the new one; a failed delete is ignored.
                        File.Delete(System.IO.Path.GetTempPath & "ZereneStacker.xml")
                        PausaMS(100)
                    Catch
                    End Try

                    ' The template's three placeholders are filled before writing: 11111111 with a
                    ' task code, 22222222 with the photo folder and 33333333 with the output base
                    ' name.
                    Dim FicheroPilas As String = "<?xml version=""1.0"" encoding=""UTF-8""?>
<ZereneStackerBatchScript>
  <BatchQueue>
    <Batches length=""1"">
      <Batch>
        <Sources length=""1"">
          <Source value=""%CurrentProject%"" />
        </Sources>
        <ProjectDispositionCode value=""101"" />
        <Tasks length=""1"">
          <Task>
            <OutputImageDispositionCode value=""5"" />
            <OutputImagesDesignatedFolder value=""22222222"" />
            <Preferences>
              <OutputImageNaming.Template value=""33333333"" />
            </Preferences>
            <TaskIndicatorCode value=""11111111"" />
          </Task>
        </Tasks>
      </Batch>
    </Batches>
  </BatchQueue>
</ZereneStackerBatchScript>
"
                    ' Preparo el nombre de la foto que se va a generar
                    ficherodestinoZerene = RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & "_" & sufijoApiladoZerene
                    ' The folder is escaped with SecurityElement.Escape so characters such as & or
                    ' < in the path keep the XML valid. The template receives the name without
                    ' .jpg, and method index 0 becomes task code 1.
                    File.AppendAllText(System.IO.Path.GetTempPath & "ZereneStacker.xml", FicheroPilas.Replace("11111111", (edZereneMetodo.SelectedIndex + 1).ToString).Replace("22222222", Security.SecurityElement.Escape(frmPrincipal.cfg.PathFotos)).Replace("33333333", ficherodestinoZerene))

                    If mCancelar = True Then
                        Exit Sub
                    End If
                    ' Blocks until Zerene exits, as with the other stackers.
                    Shell(comandoZerene, AppWinStyle.MinimizedNoFocus, True, -1)
                    If mCancelar = True Then
                        Exit Sub
                    End If
                    ' The existence check looks in PathFotos for the template name plus .jpg.
                    ficherodestinoZerene = frmPrincipal.cfg.PathFotos & "\" & RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & "_" & sufijoApiladoZerene & ".jpg"
                    salidaAlineacion = RM.GetString("String21") & " " & edZereneMetodo.Text
                    If File.Exists(ficherodestinoZerene) = False Then
                        btSalir.Text = RM.GetString("String189")
                        MessageBox.Show(RM.GetString("String22"))
                        Exit Sub
                    End If
                    ' Paro el cronómetro
                    stopwatchZerene.Stop()
                    ' Obtengo el tiempo en formato timespan, para poder obtener horas, minutos, segundos...
                    tiempoApiladoZerene = stopwatchZerene.Elapsed
                    ' Construyo el string que tengo que guardar para poder ver más adelante los parámetros de apilación
                    salidaZerene = ""
                    tmpImagenZerene = ""
                    With tiempoApiladoZerene
                        salidaZerene = RM.GetString("String23") & " " & vbCrLf &
                                       RM.GetString("String24") & " " & vbCrLf &
                                       RM.GetString("String25") & " " & vbCrLf &
                                       RM.GetString("String26") & " " & vbCrLf &
                                       RM.GetString("String27") & " " & vbCrLf &
                                       RM.GetString("String28") & " " & vbCrLf &
                                       RM.GetString("String29") & " " & vbCrLf &
                                       RM.GetString("String30") & " "
                    End With

                    desplazamientoTotalZerene = Convert.ToDouble(frmPrincipal.edDesplazamiento.Text) * ListaFotos.CheckedIndices.Count
                    ' Same eight-value layout as the other records, with Z in the file name and
                    ' the Zerene method text as the settings line.
                    tmpImagenZerene = ListaFotos.CheckedIndices.Count.ToString & vbCrLf & frmPrincipal.edDesplazamiento.Text & " mm" & vbCrLf & Format(desplazamientoTotalZerene, "##,##0.0000000") & " mm" & vbCrLf & frmPrincipal.cfg.PathFotos & vbCrLf & IIf(Not (ListaFotos.CheckedIndices.Count = ListaFotos.Items.Count), "Several", RM.GetString("String01") & Format(numImagenIni, "000000") & ".jpg " & RM.GetString("String13") & " " & RM.GetString("String01") & Format(numImagenFin, "000000") & ".jpg") & vbCrLf & salidaAlineacion & vbCrLf & RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & "_" & sufijoApiladoZerene & ".jpg" & vbCrLf & String.Format("{0:00}:{1:00}:{2:00}.{3:00}", tiempoApiladoZerene.Hours, tiempoApiladoZerene.Minutes, tiempoApiladoZerene.Seconds, tiempoApiladoZerene.Milliseconds \ 10)
                    colApiladoZerene = New Apilados
                    With colApiladoZerene
                        .lbApilado = salidaZerene
                        .edApilado = tmpImagenZerene
                        .fichApilado = RM.GetString("String02") & "Z" & Format(numImagenIni, "000000") & "_" & sufijoApiladoZerene & ".jpg"
                        ' Añado los parámetros del recorte y redimensión
                        .RecortarAntes = btRecortarAntes.Checked
                        .TamSalida = edTamSalida.Text
                    End With
                    colApilados.Add(colApiladoZerene)
                    ficheroZerene = colApiladoZerene.fichApilado
                    elementoZerene = New ListViewItem(ficheroZerene) With {.Checked = True}

                    For k = 0 To ListaApilados.Items.Count - 1
                        ListaApilados.Items(k).Selected = False
                    Next
                    ListaApilados.Items.Add(elementoZerene)
                    ListaApilados.Items(ListaApilados.Items.Count - 1).Selected = True
                    ListaApilados.Select()
                    Application.DoEvents()

                    sufijoApiladoZerene += 1

                End If

                ' After the sections have added and selected their entries, the list's mouse-up
                ' handler is called directly with a synthetic single left click at (0,0), so it
                ' runs on the current selection without user input.
                ListaApilados_MouseUp(Me, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))

            End If


        Catch ex As Exception
            ' Any exception from file access, image work, parsing or an external run lands here.
            ' The button caption is switched and the message is shown together with the full
            ' exception text.
            btSalir.Text = RM.GetString("String189")
            MessageBox.Show(RM.GetString("String08") & " " & ex.Message & ". " & ex.ToString)
        End Try

    End Sub

End Class

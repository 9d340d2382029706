' Handles leaving the summary form. The exit button either cancels work in progress, or finishes
' up: it deletes unchecked stacked photos and the tmp folder, then, if asked, rewrites each
' checked photo with its stored brightness, contrast, colour, sharpen and crop settings. Each
' photo is loaded from a temporary copy, passed through the filter functions in a fixed order,
' cropped from preview coordinates to bitmap pixels when it has a crop, and written by
' SaveJpegWithCompressionSetting. That method turns the image 180 degrees when InvertirImagenes is
' on. colApilados is indexed from 1, while ListaApilados items are indexed from 0.
Partial Public Class frmResumen
    Inherits System.Windows.Forms.Form

    Private WithEvents BarraProgreso As System.Windows.Forms.PictureBox

    Private Sub btSalir_Click(sender As System.Object, e As System.EventArgs) Handles btSalir.Click
        Try

            ' The button caption acts as a mode flag. While it shows this text, a click only sets
            ' mCancelar and swaps the caption, then returns without closing the form.
            If btSalir.Text = RM.GetString("String188") Then
                MessageBox.Show(RM.GetString("String11"))
                btSalir.Text = RM.GetString("String189")
                mCancelar = True
                Exit Sub
            End If

            ' Images are disposed and the collector is forced to finish finalizers so that bitmaps
            ' holding file handles let go before files below are deleted or overwritten.
            If Not IsNothing(Imagen.Image) Then Imagen.Image.Dispose() : Imagen.Image = Nothing
            If Not IsNothing(ImagenOriginal.Image) Then ImagenOriginal.Image.Dispose()
            Call GC.Collect()
            Call GC.WaitForPendingFinalizers()

            If btBorrarApilados.Checked Then
                ' Deletes from disk each stacked file whose list item is unchecked. The i + 1 maps
                ' the 0-based list index onto the 1-based colApilados.
                For i As Integer = 0 To ListaApilados.Items.Count - 1
                    If ListaApilados.Items(i).Checked = False Then
                        System.IO.File.Delete(frmPrincipal.cfg.PathFotos & "\" & colApilados(i + 1).fichApilado)
                    End If
                Next
            End If

            Dim PathTMP As String = frmPrincipal.cfg.PathFotos & "\tmp"
            ' The whole tmp folder under PathFotos is removed along with everything in it.
            If System.IO.Directory.Exists(PathTMP) Then
                System.IO.Directory.Delete(PathTMP, True)
            End If

            ' Adjustments are written back only when bAplicarFiltros is set and the user answers
            ' Yes. With No, the form just closes.
            If bAplicarFiltros Then
                If MessageBox.Show(RM.GetString("String48"), RM.GetString("String49"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    For j As Integer = 1 To ListaApilados.Items.Count
                        If ListaApilados.Items(j - 1).Checked = True Then
                            ' A failure on one photo is reported and the loop moves on to the next
                            ' checked item.
                            Try
                                BarraProgreso.Visible = True
                                BarraProgreso.Refresh()
                                ' Loading from a temporary copy keeps the source path free, since
                                ' a Bitmap built from a file holds that file open and the save
                                ' later recreates it.
                                Dim nombreTMP As String = System.IO.Path.GetTempPath() & "Tmp_" & colApilados(j).fichApilado
                                If System.IO.File.Exists(nombreTMP) Then System.IO.File.Delete(nombreTMP)
                                System.IO.File.Copy(frmPrincipal.cfg.PathFotos & "\" & colApilados(j).fichApilado, nombreTMP)
                                bm = New Bitmap(nombreTMP)
                                Imagen.Image = bm
                                lbEstado.Text = RM.GetString("String50") & " " & colApilados(j).fichApilado & ". " & RM.GetString("String16")
                                lbEstado.Refresh()
                                If Not IsNothing(ImagenOriginal.Image) Then ImagenOriginal.Image.Dispose()

                                '-------------------------------------------------------------------------------------------------------------------------------------
                                'Verificar si tiene ajustes
                                '-------------------------------------------------------------------------------------------------------------------------------------
                                If colApilados(j).Brillo <> 0 Then Imagen.Image = filtroBrillo(colApilados(j).Brillo, Imagen.Image)
                                BarraProgreso.Refresh()

                                If colApilados(j).Contraste <> 0 Then Imagen.Image = filtroContraste(colApilados(j).Contraste, Imagen.Image)
                                BarraProgreso.Refresh()

                                ' Colour balance runs if any one channel is non-zero. Sharpening
                                ' below runs only for positive values, so negatives are ignored.
                                If colApilados(j).Rojo <> 0 Or colApilados(j).Verde <> 0 Or colApilados(j).Azul <> 0 Then
                                    Imagen.Image = filtroEquilibrioColor(colApilados(j).Rojo, colApilados(j).Verde, colApilados(j).Azul, Imagen.Image)
                                    BarraProgreso.Refresh()
                                End If

                                If colApilados(j).Enfocar > 0 Then
                                    Imagen.Image = filtroEnfocar(colApilados(j).Enfocar, Imagen.Image)
                                End If

                                BarraProgreso.Visible = True
                                BarraProgreso.Refresh()

                                ' The output path is the photo's own file in PathFotos, so the
                                ' original is overwritten in place.
                                nomFotoActual = frmPrincipal.cfg.PathFotos & "\" + colApilados(j).fichApilado

                                RectRecorte = colApilados(j).Recorte
                                ' A crop is applied only when both sides are positive. Otherwise
                                ' the filtered image is saved whole.
                                If RectRecorte.Width > 0 And RectRecorte.Height > 0 Then
                                    Ancho = Me.Width - 441
                                    Alto = Me.Height - 106


                                    ' Fits the bitmap to the preview area. For an 800x600 area and
                                    ' a 1600x900 bitmap, 600/900 is not below 800/1600, so ratio =
                                    ' 0.5. That gives 800x450 shown, X = 0 and Y = 75.
                                    Dim ratio As Double = 1
                                    If bm.Width > Ancho Or bm.Height > Alto Then
                                        If Alto / bm.Height < Ancho / bm.Width Then
                                            ratio = IIf(Alto / bm.Height > 1, bm.Height / Alto, Alto / bm.Height)
                                        Else
                                            ratio = IIf(Ancho / bm.Width > 1, bm.Width / Ancho, Ancho / bm.Width)
                                        End If
                                    End If

                                    AnchoVisual = Convert.ToInt32(bm.Width * ratio)
                                    AltoVisual = Convert.ToInt32(bm.Height * ratio)

                                    X = (Ancho - AnchoVisual) / 2
                                    Y = (Alto - AltoVisual) / 2

                                    ' Converts the preview crop to bitmap pixels. With the numbers
                                    ' above and a crop at (100,175) of size 400x225, wei = hei =
                                    ' 2. rect1 is then (200,200) with size 800x450.
                                    Dim wei As Double = AnchoVisual / RectRecorte.Width
                                    Dim hei As Double = AltoVisual / RectRecorte.Height

                                    Dim rect1 As New Rectangle(Convert.ToInt32((RectRecorte.Left - X) / ratio),
                                                               Convert.ToInt32((RectRecorte.Top - Y) / ratio),
                                                               Convert.ToInt32(bm.Width / wei),
                                                               Convert.ToInt32(bm.Height / hei))

                                    ' Mirrors the rectangle to match the 180-degree turn applied
                                    ' on save. From the example, X becomes 1600-200-800 = 600 and
                                    ' Y becomes 900-200-450 = 250.
                                    If frmPrincipal.cfg.InvertirImagenes Then
                                        rect1.X = bm.Width - rect1.X - rect1.Width
                                        rect1.Y = bm.Height - rect1.Y - rect1.Height
                                    End If

                                    Dim rect2 As New Rectangle(0, 0, rect1.Width, rect1.Height)
                                    ' The cropped output is always a 24-bit RGB bitmap of exactly
                                    ' rect1's size.
                                    Dim bmp As New Bitmap(rect2.Width, rect2.Height, Imaging.PixelFormat.Format24bppRgb)
                                    Dim grc As Graphics = Graphics.FromImage(bmp)
                                    grc.DrawImage(bm, rect2, rect1, GraphicsUnit.Pixel)

                                    SaveJpegWithCompressionSetting(bmp, nomFotoActual, 100)
                                    If Not IsNothing(ImagenOriginal.Image) Then ImagenOriginal.Image.Dispose()
                                    bmp.Dispose()

                                    grc.Dispose()
                                    Call GC.Collect()
                                    Call GC.WaitForPendingFinalizers()
                                Else
                                    SaveJpegWithCompressionSetting(Imagen.Image, nomFotoActual, 100)
                                End If

                                BarraProgreso.Refresh()
                                If Not IsNothing(Imagen.Image) Then Imagen.Image.Dispose()
                                Call GC.Collect()
                                Call GC.WaitForPendingFinalizers()
                            Catch ex As Exception
                                MessageBox.Show(RM.GetString("String51") & " " & ex.Message)
                            End Try
                        End If
                    Next

                    If Not IsNothing(Imagen.Image) Then Imagen.Image.Dispose()
                    If Not IsNothing(ImagenOriginal.Image) Then ImagenOriginal.Image.Dispose()
                    Call GC.Collect()
                    Call GC.WaitForPendingFinalizers()
                End If
            End If
        Catch ex As Exception
            ' Errors outside the per-photo block are reported, and the form still closes after
            ' them.
            MessageBox.Show(RM.GetString("String52") & " " & ex.Message)
        End Try

        ' Reached on every path except the cancel branch at the top.
        Me.Close()

    End Sub

#Region "Guardar Calidad JPEG"
    ''' <summary>
    ''' Scans the installed encoders in order and returns the first whose MIME type matches exactly,
    ''' or Nothing when none does.
    ''' </summary>
    Private Function GetEncoderInfo(ByVal mimeType As String) As System.Drawing.Imaging.ImageCodecInfo
        Dim j As Integer
        Dim encoders As System.Drawing.Imaging.ImageCodecInfo()
        encoders = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
        For j = 0 To encoders.Length - 1
            If encoders(j).MimeType = mimeType Then Return encoders(j)
        Next j

        Return Nothing
    End Function

    Private Sub SaveJpegWithCompressionSetting(ByVal image As System.Drawing.Image, ByVal fileName As String, ByVal compression As Long)
        ' The compression argument is passed as the Quality encoder value, so the 100 used by the
        ' exit button asks for the highest JPEG quality.
        Dim encoderParams As New System.Drawing.Imaging.EncoderParameters(1)
        encoderParams.Param(0) = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, compression)
        Dim myImageCodecInfo As System.Drawing.Imaging.ImageCodecInfo
        myImageCodecInfo = GetEncoderInfo("image/jpeg")

        ' RotateFlip changes the passed image in place. Rotate180FlipX is the same as a vertical
        ' flip, and with the horizontal flip after it the image is turned 180 degrees, as the
        ' preview and the crop show it. (libgdiplus crashes on a single 180-degree turn of a
        ' 24-bit bitmap that has been drawn on.)
        If frmPrincipal.cfg.InvertirImagenes Then
            image.RotateFlip(RotateFlipType.Rotate180FlipX)
            image.RotateFlip(RotateFlipType.RotateNoneFlipX)
        End If

        ' File.Create truncates an existing file, which is why the source was read from a
        ' temporary copy rather than from this path.
        Using fichero As IO.Stream = IO.File.Create(fileName)
            image.Save(fichero, myImageCodecInfo, encoderParams)
        End Using
    End Sub
#End Region

    ''' <summary>
    ''' The handler is empty, so closing the form does nothing beyond the default.
    ''' </summary>
    Private Sub frmResumen_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub
End Class

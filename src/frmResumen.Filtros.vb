' Lets the user pick a stacked photo from the results list, shows it fitted into the preview, and
' redraws it live with brightness, contrast, colour balance and sharpening set by sliders and text
' boxes. ListaApilados_MouseUp loads the stored settings of the chosen stack from colApilados,
' creates bm at the preview size and calls AplicarFiltros. AplicarFiltros reloads the photo from
' disk, letterboxes it onto Imagen.Image and chains the enabled filters. Every filter draws into
' the shared bm and returns it, so that selection must set bm, Ancho, Alto and numApilado before
' any slider or button can redraw. btAplicar_Click writes the current settings back to the
' selected colApilados entry, and Inicializar clears all of this for a new run.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Public Class frmResumen
    Inherits System.Windows.Forms.Form

#Region "Initialize y Load"

    ''' <summary>
    ''' Stores both offsets and marks which stacking program is active, giving the three radio
    ''' buttons and the three matching flags of frmPrincipal the same values.
    ''' </summary>
    Public Sub SetValores(ByVal Desplazamiento As String, ByVal DesplazamientoTotal As String, ByVal pHeliconActivo As Boolean, ByVal pCombineZPActivo As Boolean, ByVal pZereneActivo As Boolean)
        strDesplazamiento = Desplazamiento
        strDesplazamientoTotal = DesplazamientoTotal
        rbApiladoHelicon.Checked = pHeliconActivo
        rbApiladoCombineZP.Checked = pCombineZPActivo
        rbApiladoZerene.Checked = pZereneActivo
        frmPrincipal.retProgramaHelicon = pHeliconActivo
        frmPrincipal.retProgramaCombineZP = pCombineZPActivo
        frmPrincipal.retProgramaZerene = pZereneActivo
    End Sub

    ''' <summary>
    ''' Puts the window back to the state of a new run, before btEnviar fills and shows it.
    ''' </summary>
    Public Sub Inicializar()
        ' btFiltros stays disabled until a stack is chosen in ListaApilados, because the filters
        ' need bm and numApilado, which that selection sets.
        btFiltros.Checked = False
        btFiltros.Enabled = False
        ListaFotos.Items.Clear()
        ListaApilados.Items.Clear()
        ' The current preview image is disposed before its reference is dropped, so its bitmap
        ' memory is released now rather than left to the collector.
        If Not IsNothing(Imagen.Image) Then Imagen.Image.Dispose()
        Imagen.Image = Nothing
        ImagenOriginal.Image = Nothing
        lbEstado.Text = ""
        nomFotoActual = ""
        numApilado = 0
        lbResumen.Text = ""
        edResumen.Text = ""
        RectRecorte = Nothing
        RectRecorteAntes = Nothing
        RealizarRecorte = False
        VisualizaRecorte = False
        btRecortarAntes.Checked = False
        bAplicarFiltros = False
        mCancelar = False
        btSalir.Text = frmPrincipal.RM.GetString("String189")
    End Sub


#End Region

#Region "ListView"


    Private Sub ListaFotos_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ListaFotos.SelectedIndexChanged
    End Sub

    Private Sub ListaApilados_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ListaApilados.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Shows a single source photo without filters; numApilado, bm and the slider values are left
    ''' as they were.
    ''' </summary>
    Private Sub ListaFotos_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ListaFotos.MouseUp
        If ListaFotos.SelectedItems.Count = 0 Then Exit Sub
        Dim Foto As String = frmPrincipal.cfg.PathFotos & "\" & ListaFotos.SelectedItems(0).Text
        PresentaFotoAjustada(Foto)
        lbEstado.Text = RM.GetString("String31") & " " & Foto
        lbEstado.Refresh()
    End Sub

    ''' <summary>
    ''' Loads everything the filter panel needs for the chosen stack and then draws the result. This
    ''' covers the summary texts, the preview size, a fresh bm, the slider and checkbox values saved
    ''' in colApilados, and the crop rectangle.
    ''' </summary>
    Private Sub ListaApilados_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ListaApilados.MouseUp
        If ListaApilados.SelectedItems.Count = 0 Then Exit Sub
        Try

            ' Disabled while the state is rebuilt, and enabled again only when the whole block has
            ' run without an exception reaching the Catch.
            btFiltros.Enabled = False
            Dim LISTSEL As Integer = 0 'Recuperamos el primer elemento seleccionado en la lista
            For i = 1 To ListaApilados.Items.Count
                If ListaApilados.Items(i - 1).Selected Then
                    LISTSEL = i
                    Exit For
                End If
            Next

            ' LISTSEL is 1-based. The list item is read at LISTSEL - 1, while colApilados and
            ' numApilado use LISTSEL itself, and AplicarFiltros reads the item back at numApilado
            ' - 1. A release with nothing selected has already left above.
            Dim Foto As String = frmPrincipal.cfg.PathFotos & "\" & ListaApilados.Items(LISTSEL - 1).Text
            ' Remembered on frmPrincipal as the last stack that was looked at.
            frmPrincipal.fichUltimoApilado = Foto
            PresentaFotoAjustada(Foto)
            lbEstado.Text = RM.GetString("String31") & " " & Foto
            lbEstado.Refresh()

            If LISTSEL >= 0 Then
                lbResumen.Text = colApilados(LISTSEL).lbApilado
                edResumen.Text = colApilados(LISTSEL).edApilado
                numApilado = LISTSEL
                ' Ancho and Alto take the pixel size of the photo just shown, while AnchoVisual
                ' and AltoVisual start from the size of the control; AplicarFiltros recomputes the
                ' visual pair.
                Ancho = Imagen.Image.Width
                Alto = Imagen.Image.Height
                AnchoVisual = Imagen.Width
                AltoVisual = Imagen.Height

                ' bm has the same size as the shown image and every filter draws into it; a new
                ' one is made on each selection so that its size follows the photo.
                bm = New Bitmap(Ancho, Alto)

                Brillo.Value = colApilados(LISTSEL).Brillo
                Contraste.Value = colApilados(LISTSEL).Contraste
                Rojo.Value = colApilados(LISTSEL).Rojo
                Verde.Value = colApilados(LISTSEL).Verde
                Azul.Value = colApilados(LISTSEL).Azul
                Enfocar.Value = colApilados(LISTSEL).Enfocar
                btRecortarAntes.Checked = colApilados(LISTSEL).RecortarAntes
                edTamSalida.Text = colApilados(LISTSEL).TamSalida

                ' The flag is True only while the three sub-stack checkboxes are set from the
                ' stored entry, and is False again right after.
                ListaApiladosMouseUp = True

                btSubStackHelicon.Checked = colApilados(LISTSEL).SubApiladoHelicon
                btSubStackCombineZP.Checked = colApilados(LISTSEL).SubApiladoCombineZP
                btSubStackZerene.Checked = colApilados(LISTSEL).SubApiladoZerene

                ListaApiladosMouseUp = False

                ' A stored rectangle with width or height 0 means no crop, which is what
                ' btAplicar_Click saves when cropping is off; in that case RealizarRecorte keeps
                ' its previous value.
                RectRecorte = colApilados(LISTSEL).Recorte

                'Si capturamos el rectángulo de recorte quiere decir que está activo el recorte
                If colApilados(LISTSEL).Recorte.Width > 0 And colApilados(LISTSEL).Recorte.Height > 0 Then
                    RealizarRecorte = True
                    btRecortar.Checked = RealizarRecorte
                End If

                AplicarFiltros()

            End If

            btFiltros.Enabled = True


        Catch ex As Exception
            MsgBox(RM.GetString("String05") & " " & ex.Message.ToString, MsgBoxStyle.Critical)
        End Try

    End Sub


#End Region

#Region "FiltrosImagen"


    ''' <summary>
    ''' Rebuilds the preview from the file of stack numApilado on every call, so filters never pile
    ''' up on an already filtered image. The filters run in a fixed order: brightness, contrast,
    ''' colour balance, then sharpening, each only when its group is checked. Each filter draws into
    ''' bm, so from the first applied filter on, Imagen.Image is bm.
    ''' </summary>
    Public Sub AplicarFiltros()
        If Not IsNothing(ImagenOriginal.Image) Then
            ImagenOriginal.Image.Dispose()
        End If
        GC.Collect()

        Try
            'Variables de escala de la imagen
            'Puede ser más pequeña y desplazamientos
            ImagenOriginal.Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(frmPrincipal.cfg.PathFotos & "\" & ListaApilados.Items(numApilado - 1).Text)))
            'Cargamos la foto de la lista para no sobrecargar al aplicar efectos
            If (ImagenOriginal.Image.Width > Ancho Or ImagenOriginal.Image.Height > Alto) And Ancho > 0 And Alto > 0 Then
                'Se hace Máximo ajuste en altura o en anchura
                If ((Alto / ImagenOriginal.Image.Height) < (Ancho / ImagenOriginal.Image.Width)) Then
                    ' When the height ratio is the smaller one it becomes Factor; the IIf only
                    ' inverts a ratio above 1.
                    Factor = IIf((Alto / ImagenOriginal.Image.Height > 1), ImagenOriginal.Image.Height / Alto, Alto / ImagenOriginal.Image.Height)
                Else
                    Factor = IIf((Ancho / ImagenOriginal.Image.Width > 1), ImagenOriginal.Image.Width / Ancho, Ancho / ImagenOriginal.Image.Width)
                End If
                ' Example: a 1000x400 photo in an 800x600 preview gives a height ratio of 1.5 and
                ' a width ratio of 0.8. The Else branch takes Factor 0.8, the photo is drawn at
                ' 800x320, and X 0 with Y 140 centre it.
                AnchoVisual = ImagenOriginal.Image.Width * Factor
                AltoVisual = ImagenOriginal.Image.Height * Factor
            Else
                AnchoVisual = ImagenOriginal.Image.Width
                AltoVisual = ImagenOriginal.Image.Height
            End If
            ' X and Y centre the drawn photo; a photo no larger than the preview is drawn at its
            ' own size with equal margins.
            X = ((Ancho - AnchoVisual) / 2)
            Y = ((Alto - AltoVisual) / 2)

            'Prepare image
            Dim g As Graphics
            g = Graphics.FromImage(Imagen.Image)
            ' With InvertirImagenes set, the drawing is turned by 180 degrees so the photo appears
            ' upside down; both the fill and the draw below go through this transform.
            If frmPrincipal.cfg.InvertirImagenes Then
                g.RotateTransform(180)
                g.TranslateTransform(-Ancho + 1, -Alto + 1)
            End If
            ' The black fill covers the margins left around a photo whose shape differs from the
            ' preview, and it wipes the previous drawing.
            g.FillRectangle(Brushes.Black, 0, 0, Ancho, Alto)

            g.DrawImage(ImagenOriginal.Image, X, Y, AnchoVisual, AltoVisual)
            g.Dispose()
            'Aplicación de la lista de efectos
            'Brillo y contraste
            If btBrilloContraste.Checked Then
                If Brillo.Value <> 0 Then
                    Imagen.Image = filtroBrillo(Brillo.Value, Imagen.Image)
                End If
                If Contraste.Value <> 0 Then
                    Imagen.Image = filtroContraste(Contraste.Value, Imagen.Image)
                End If
            End If
            'Equilibrio de color
            If btEquilibrioDeColor.Checked Then
                Imagen.Image = filtroEquilibrioColor(Rojo.Value, Verde.Value, Azul.Value, Imagen.Image)
            End If
            'Enfocar
            If btEnfocar.Checked Then
                ' Only positive values sharpen; a value of 0 or below leaves the image as it is.
                If Enfocar.Value > 0 Then Imagen.Image = filtroEnfocar(Math.Abs(Enfocar.Value), Imagen.Image)
            End If

        Catch ex As Exception
            ' Errors while reading or filtering are reported here, and the preview is still
            ' refreshed with whatever was drawn.
            MsgBox(RM.GetString("String51") & " " & ex.Message.ToString, MsgBoxStyle.Critical)
        End Try
        Imagen.Refresh()

    End Sub


    ''' <summary>
    ''' Moving a slider away from 0 checks its filter group so the change shows at once; moving it
    ''' back to 0 does not uncheck the group.
    ''' </summary>
    Private Sub Brillo_Scroll(sender As Object, e As System.EventArgs) Handles Brillo.Scroll
        'Valores de -100 a +100
        edBrillo.Text = Brillo.Value.ToString
        edBrillo.Refresh()
        If Brillo.Value <> 0 Then btBrilloContraste.Checked = True
        AplicarFiltros()
    End Sub

    Private Sub Contraste_Scroll(sender As Object, e As System.EventArgs) Handles Contraste.Scroll
        'Valores de -100 a +100
        edContraste.Text = Contraste.Value.ToString
        edContraste.Refresh()
        If Contraste.Value <> 0 Then btBrilloContraste.Checked = True
        AplicarFiltros()
    End Sub

    ''' <summary>
    ''' Writing edRojo.Text also raises edRojo_TextChanged, which sets the slider from the text and
    ''' calls AplicarFiltros itself.
    ''' </summary>
    Private Sub Rojo_Scroll(sender As Object, e As System.EventArgs) Handles Rojo.Scroll
        'Valores de -100 a +100
        edRojo.Text = Rojo.Value.ToString
        edRojo.Refresh()
        If Rojo.Value <> 0 Then btEquilibrioDeColor.Checked = True
        AplicarFiltros()
    End Sub

    Private Sub Verde_Scroll(sender As Object, e As System.EventArgs) Handles Verde.Scroll
        'Valores de -100 a +100
        edVerde.Text = Verde.Value.ToString
        edVerde.Refresh()
        If Verde.Value <> 0 Then btEquilibrioDeColor.Checked = True
        AplicarFiltros()
    End Sub

    Private Sub Azul_Scroll(sender As Object, e As System.EventArgs) Handles Azul.Scroll
        'Valores de -100 a +100
        edAzul.Text = Azul.Value.ToString
        edAzul.Refresh()
        If Azul.Value <> 0 Then btEquilibrioDeColor.Checked = True
        AplicarFiltros()
    End Sub

    ''' <summary>
    ''' Turns typed text into the red slider value. An empty box or a lone sign counts as 0, so a
    ''' number can be typed from scratch. Text that is not a number, or a number outside the slider
    ''' range, throws; the box is then reset to the slider's current value, which raises this
    ''' handler once more with valid text.
    ''' </summary>
    Private Sub edRojo_TextChanged(sender As Object, e As System.EventArgs) Handles edRojo.TextChanged
        Try
            Dim valor As Integer = 0

            If edRojo.Text = "" Or edRojo.Text = "-" Or edRojo.Text = "+" Then
                valor = 0
            Else
                valor = edRojo.Text
            End If

            Rojo.Value = valor
        Catch ex As Exception
            edRojo.Text = Rojo.Value.ToString
        End Try
        AplicarFiltros()
    End Sub

    ''' <summary>
    ''' Same rules as edRojo_TextChanged, applied to green.
    ''' </summary>
    Private Sub edVerde_TextChanged(sender As Object, e As System.EventArgs) Handles edVerde.TextChanged
        Try
            Dim valor As Integer = 0
            If edVerde.Text = "" Or edVerde.Text = "-" Or edVerde.Text = "+" Then
                valor = 0
            Else
                valor = edVerde.Text
            End If
            Verde.Value = valor
        Catch ex As Exception
            edVerde.Text = Verde.Value.ToString
        End Try
        AplicarFiltros()
    End Sub

    ''' <summary>
    ''' Same rules as edRojo_TextChanged, applied to blue.
    ''' </summary>
    Private Sub edAzul_TextChanged(sender As Object, e As System.EventArgs) Handles edAzul.TextChanged
        Try
            Dim valor As Integer = 0
            If edAzul.Text = "" Or edAzul.Text = "-" Or edAzul.Text = "+" Then
                valor = 0
            Else
                valor = edAzul.Text
            End If
            Azul.Value = valor
        Catch ex As Exception
            edAzul.Text = Azul.Value.ToString
        End Try
        AplicarFiltros()
    End Sub

    ''' <summary>
    ''' Scales the red, green and blue channels of every pixel by (100 + BrightnessValue) / 100
    ''' through a GDI+ ColorMatrix, drawing b into bm. For example, -50 gives 0.5 and halves each
    ''' channel, while +100 gives 2. A value of 0, or one outside -100 to 100, returns b unchanged.
    ''' </summary>
    Public Function filtroBrillo(ByVal BrightnessValue As Integer, ByVal b As System.Drawing.Image) As System.Drawing.Image
        ' Filtro que resta o agrega brillo

        If b Is Nothing Then Return b
        If BrightnessValue < -100 Or BrightnessValue > 100 Or BrightnessValue = 0 Then Return b
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bm)
        Dim iaAtributos As New System.Drawing.Imaging.ImageAttributes
        'color matrix 
        Dim B1 As Single = 1
        ' fill matrix 
        B1 = (100 + BrightnessValue) / 100
        Dim cmMatrix As New System.Drawing.Imaging.ColorMatrix(New Single()() {New Single() {B1, 0, 0, 0, 0}, New Single() {0, B1, 0, 0, 0}, New Single() {0, 0, B1, 0, 0}, New Single() {0, 0, 0, 1, 0}, New Single() {0.001, 0.001, 0.001, 0, 1}})
        iaAtributos.SetColorMatrix(cmMatrix)
        ' draw 
        g.DrawImage(b, New System.Drawing.Rectangle(0, 0, b.Width, b.Height), 0, 0, b.Width, b.Height, System.Drawing.GraphicsUnit.Pixel, iaAtributos)
        g.Dispose()
        iaAtributos.Dispose()
        Return bm 'Devolvemos el bitmap
    End Function

    ''' <summary>
    ''' Scales each channel by C1 = (100 + ContrastValue) / 100 and adds C2 = (1 - C1) / 2, which
    ''' keeps mid grey fixed because 0.5 * C1 + C2 = 0.5. For example, +50 gives C1 1.5 and C2
    ''' -0.25, so a channel at 0.8 becomes 0.95 and one at 0.2 becomes 0.05. A value of 0, or one
    ''' outside -100 to 100, returns b unchanged.
    ''' </summary>
    Public Function filtroContraste(ByVal ContrastValue As Integer, ByVal b As System.Drawing.Image) As System.Drawing.Image
        ' Filtro que resta o agrega contraste

        If b Is Nothing Then Return b
        If ContrastValue < -100 Or ContrastValue > 100 Or ContrastValue = 0 Then Return b
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bm)
        Dim iaAtributos As New System.Drawing.Imaging.ImageAttributes
        ' color matrix 
        Dim C1 As Single = 1
        Dim C2 As Single = 0
        ' fill matrix 
        C1 = (100 + ContrastValue) / 100
        C2 = (1.0 - C1) / 2.0
        Dim cmMatrix As New System.Drawing.Imaging.ColorMatrix(New Single()() {New Single() {C1, 0, 0, 0, 0}, New Single() {0, C1, 0, 0, 0}, New Single() {0, 0, C1, 0, 0}, New Single() {0, 0, 0, 1, 0}, New Single() {C2, C2, C2, 0, 1}})
        iaAtributos.SetColorMatrix(cmMatrix)
        ' draw 
        g.DrawImage(b, New System.Drawing.Rectangle(0, 0, b.Width, b.Height), 0, 0, b.Width, b.Height, System.Drawing.GraphicsUnit.Pixel, iaAtributos)
        g.Dispose()
        iaAtributos.Dispose()
        Return bm 'Devolvemos el bitmap

    End Function

    ''' <summary>
    ''' Scales each channel by its own factor (100 + p) / 100, so red +20 gives 1.2 and blue -30
    ''' gives 0.7. There is no range check here, and 0 for all three still draws b into bm
    ''' unchanged.
    ''' </summary>
    Public Function filtroEquilibrioColor(ByVal pR As Integer, ByVal pG As Integer, ByVal pB As Integer, ByVal b As System.Drawing.Image) As System.Drawing.Image

        ' Filtro que ajusta el equilibrio de color
        If b Is Nothing Then Return b
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bm)
        Dim iaAtributos As New System.Drawing.Imaging.ImageAttributes
        ' color matrix 
        Dim R As Single = 1
        Dim G0 As Single = 1
        Dim B0 As Single = 1
        ' fill matrix 
        R = (100 + pR) / 100
        G0 = (100 + pG) / 100
        B0 = (100 + pB) / 100

        Dim cmMatrix As New System.Drawing.Imaging.ColorMatrix(New Single()() {New Single() {R, 0, 0, 0, 0}, New Single() {0, G0, 0, 0, 0}, New Single() {0, 0, B0, 0, 0}, New Single() {0, 0, 0, 1, 0}, New Single() {0, 0, 0, 0, 1}})
        iaAtributos.SetColorMatrix(cmMatrix)
        ' draw 
        g.DrawImage(b, New System.Drawing.Rectangle(0, 0, b.Width, b.Height), 0, 0, b.Width, b.Height, System.Drawing.GraphicsUnit.Pixel, iaAtributos)

        g.Dispose() 'Destruimos la imagen de trabajo
        iaAtributos.Dispose()
        Return bm 'Devolvemos el bitmap
    End Function

    ''' <summary>
    ''' Sharpens by pushing each pixel away from its right-hand neighbour. The difference in each
    ''' channel is multiplied by 0.5 times EnfocarValor for red and blue and by 0.7 times for green,
    ''' then added to the pixel and clamped to 0 to 255. Example with EnfocarValor 2: red 100 next
    ''' to 80 gives 20 × 1.0, so 120; green 100 next to 80 gives 20 × 1.4 = 28, so 128.
    ''' </summary>
    Public Function filtroEnfocar(ByVal EnfocarValor As Integer, ByVal b As System.Drawing.Image) As System.Drawing.Image
        'Genera una imagen enfocada
        Enfocar.Enabled = False
        BarraProgreso.Visible = True
        BarraProgreso.Refresh()

        Dim colorMostro As Color 'Color del pixel observado
        Dim colorAdyacente As Color 'Color del adyacente del pixel
        Dim r2, g2, b2, r1, g1, b1 As Integer 'Cuantificadores de colores

        'Variables a utilizar en los bucles
        Dim posX As Integer
        Dim posY As Integer

        ' The photo comes in b. When no filter before this one drew it into bm, it is drawn there
        ' first.
        If b IsNot bm Then
            Dim gb As Graphics = Graphics.FromImage(bm)
            gb.DrawImage(b, 0, 0, b.Width, b.Height)
            gb.Dispose()
        End If

        ' The outer loop walks columns, so the right neighbour at posX + 1 has not yet been
        ' changed when it is read; the last column and last row are never written.
        For posX = 0 To bm.Width - 2
            For posY = 0 To bm.Height - 2

                'Cogemos los colores del punto original y del adyacente a la derecha
                colorMostro = bm.GetPixel(posX, posY)
                colorAdyacente = bm.GetPixel(posX + 1, posY)

                'Recuperamos el color del punto estudiado
                r1 = colorMostro.R
                b1 = colorMostro.B
                g1 = colorMostro.G

                'Recuperamos el color del punto adyacente
                r2 = colorAdyacente.R
                b2 = colorAdyacente.B
                g2 = colorAdyacente.G

                'Aplicamos el efecto
                Dim dr As Integer = (r1 - r2)
                Dim db As Integer = (b1 - b2)
                Dim dg As Integer = (g1 - g2)
                Dim fR As Integer = (dr * (0.5 * EnfocarValor))
                Dim fG As Integer = (dg * (0.7 * EnfocarValor))
                Dim fB As Integer = (db * (0.5 * EnfocarValor))
                r1 = fR + colorMostro.R
                g1 = fG + colorMostro.G
                b1 = fB + colorMostro.B
                'Limitamos los valores al rango de color
                r1 = Math.Min(Math.Max(r1, 0), 255)
                g1 = Math.Min(Math.Max(g1, 0), 255)
                b1 = Math.Min(Math.Max(b1, 0), 255)
                ' FromArgb with three values makes the pixel fully opaque, so any alpha in the
                ' source is dropped.
                bm.SetPixel(posX, posY, Color.FromArgb(r1, g1, b1))

            Next
            BarraProgreso.Refresh() 'Actualiza la barra de progreso
        Next


        BarraProgreso.Visible = False
        BarraProgreso.Refresh()
        Enfocar.Enabled = True
        Return bm
    End Function

    Private Sub Enfocar_Scroll(sender As Object, e As System.EventArgs) Handles Enfocar.Scroll
        'Esta función solamente controla el movimiento del scroll pero sin más.
    End Sub

    ''' <summary>
    ''' Sharpening reads and writes every pixel one at a time, so it is applied only when the mouse
    ''' button is released rather than on every scroll step.
    ''' </summary>
    Private Sub Enfocar_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Enfocar.MouseUp
        'Cuando se levanta el botón del ratón es cuando se aplica el enfoque.
        'Valores de -9 a +9
        edEnfocar.Text = Enfocar.Value.ToString
        edEnfocar.Refresh()
        If Enfocar.Value <> 0 Then btEnfocar.Checked = True
        AplicarFiltros()
    End Sub

    ''' <summary>
    ''' Saves the current settings into the colApilados entry of the shown stack. A group that is
    ''' unchecked is saved as 0. The crop is saved only when both btRecortar and RealizarRecorte are
    ''' on; otherwise an empty rectangle is saved, which ListaApilados_MouseUp reads back as no
    ''' crop.
    ''' </summary>
    Private Sub btAplicar_Click(sender As Object, e As System.EventArgs) Handles btAplicar.Click

        'Aplica los cambios de la imagen 
        'Actualizando los ajustes de la pila de imágenes
        If btBrilloContraste.Checked Then
            colApilados(numApilado).Brillo = Brillo.Value
            colApilados(numApilado).Contraste = Contraste.Value
        Else
            colApilados(numApilado).Brillo = 0
            colApilados(numApilado).Contraste = 0
        End If

        If btEquilibrioDeColor.Checked Then
            colApilados(numApilado).Rojo = Rojo.Value
            colApilados(numApilado).Verde = Verde.Value
            colApilados(numApilado).Azul = Azul.Value
        Else
            colApilados(numApilado).Rojo = 0
            colApilados(numApilado).Verde = 0
            colApilados(numApilado).Azul = 0
        End If

        If btEnfocar.Checked Then
            colApilados(numApilado).Enfocar = Enfocar.Value
        Else
            colApilados(numApilado).Enfocar = 0
        End If

        If btRecortar.Checked And RealizarRecorte Then
            colApilados(numApilado).Recorte = RectRecorte
        Else
            colApilados(numApilado).Recorte = New Rectangle(0, 0, 0, 0)
        End If

        ' bAplicarFiltros marks that settings were saved; unchecking btFiltros swaps the stacking
        ' panel back in through btFiltros_CheckedChanged.
        bAplicarFiltros = True
        btFiltros.Checked = False


    End Sub

    ''' <summary>
    ''' Checked, the filter panel takes the place of the stacking panel and the shown stack is drawn
    ''' with the filters; the grid and the crop selection work only then.
    ''' </summary>
    Private Sub btFiltros_CheckedChanged(sender As Object, e As System.EventArgs) Handles btFiltros.CheckedChanged
        gbFiltros.Visible = btFiltros.Checked
        gbApilamiento.Visible = Not btFiltros.Checked
        ' numApilado > 0 means a stack has been selected, so bm and the sizes already exist.
        If btFiltros.Checked And numApilado > 0 Then AplicarFiltros()
        Imagen.Refresh()
    End Sub

    ''' <summary>
    ''' Every filter back to none, and the stack drawn again without them.
    ''' </summary>
    Private Sub btReset_Click(sender As Object, e As System.EventArgs) Handles btReset.Click
        ' Only the controls are reset; colApilados keeps its saved values until btAplicar_Click
        ' runs. Writing edRojo, edVerde and edAzul raises their TextChanged handlers, which also
        ' redraw.
        Brillo.Value = 0
        edBrillo.Text = "0"
        Contraste.Value = 0
        edContraste.Text = "0"
        Rojo.Value = 0
        edRojo.Text = "0"
        Verde.Value = 0
        edVerde.Text = "0"
        Azul.Value = 0
        edAzul.Text = "0"
        Enfocar.Value = 0
        edEnfocar.Text = "0"
        btBrilloContraste.Checked = False
        btEquilibrioDeColor.Checked = False
        btEnfocar.Checked = False
        btRecortar.Checked = False
        RealizarRecorte = False
        RectRecorte = Nothing
        AplicarFiltros()
    End Sub

    Private Sub btCuadricula_CheckedChanged(sender As Object, e As System.EventArgs) Handles btCuadricula.CheckedChanged
        Imagen.Refresh()

    End Sub


#End Region

End Class

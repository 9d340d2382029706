' Shows a photo fitted into the form's image area, lets the user drag a crop rectangle over it,
' and previews that crop on the full canvas before reapplying the brightness, contrast, colour
' balance and sharpen filters to the shown bitmap. PresentaFotoAjustada and the crop preview use
' the same fitting rule. The preview reloads nomFotoActual, which PresentaFotoAjustada sets after
' each successful draw. The mouse handlers fill RectRecorte in screen coordinates, and the preview
' maps it back to pixels of the source file, mirroring it when cfg.InvertirImagenes rotates the
' display. Other handlers save stacking settings, add numbered photos to the list, pause while
' pumping messages and append to the log.
Imports System.IO.File
Imports System.Drawing.Drawing2D
Partial Public Class frmResumen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Plain data holder for one stack's settings: three strings, the filter values, the crop
    ''' rectangle and whether to crop first, the output size text, and one sub-stack flag per
    ''' stacking program.
    ''' </summary>
    Public Class Apilados
        Public lbApilado As String
        Public edApilado As String
        Public fichApilado As String
        Public Brillo As Integer
        Public Contraste As Integer
        Public Rojo As Integer
        Public Verde As Integer
        Public Azul As Integer
        Public Enfocar As Integer
        Public Recorte As Rectangle
        Public RecortarAntes As Boolean
        Public TamSalida As String
        Public SubApiladoHelicon As Boolean
        Public SubApiladoCombineZP As Boolean
        Public SubApiladoZerene As Boolean
    End Class

    ''' <summary>
    ''' Loads fichImagen through a MemoryStream, so the file is read fully and not kept open. The
    ''' photo is scaled down to fit a canvas the size of the form minus 441 by 106 pixels, centred
    ''' on black, and stored in Imagen. A photo that already fits is drawn at its own size and never
    ''' enlarged. Any failure shows the String05 message and leaves nomFotoActual unchanged.
    ''' </summary>
    Public Sub PresentaFotoAjustada(fichImagen As String)
        Dim Ancho As Integer
        Dim Alto As Integer
        Try
            If Not IsNothing(ImagenOriginal.Image) Then ImagenOriginal.Image.Dispose()
            ImagenOriginal.Image = New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(fichImagen)))
            Ancho = Me.Width - 441
            Alto = Me.Height - 106

            Dim RatioAux As Double
            Dim AnchoAux As Integer
            Dim AltoAux As Integer
            AnchoAux = ImagenOriginal.Image.Width
            AltoAux = ImagenOriginal.Image.Height
            ' Está mas grande
            If ImagenOriginal.Image.Width > Ancho Or ImagenOriginal.Image.Height > Alto Then
                RatioAux = 0
                ' The axis with the smaller canvas-to-image ratio limits the fit, and in this
                ' branch that ratio is below 1. Example: a canvas of 800x600 and an image of
                ' 1600x900 give 0.667 for height and 0.5 for width, so width limits, RatioAux is
                ' 0.5 and the image is drawn at 800x450.
                If Alto / ImagenOriginal.Image.Height < Ancho / ImagenOriginal.Image.Width Then
                    RatioAux = IIf(Alto / ImagenOriginal.Image.Height > 1, ImagenOriginal.Image.Height / Alto, Alto / ImagenOriginal.Image.Height)
                Else

                    RatioAux = IIf(Ancho / ImagenOriginal.Image.Width > 1, ImagenOriginal.Image.Width / Ancho, Ancho / ImagenOriginal.Image.Width)
                End If
                AnchoAux = ImagenOriginal.Image.Width * RatioAux
                AltoAux = ImagenOriginal.Image.Height * RatioAux
            Else
                AnchoAux = ImagenOriginal.Image.Width
                AltoAux = ImagenOriginal.Image.Height
            End If
            ' X and Y are form-level fields holding the centring offset; in the example X is 0 and
            ' Y is (600-450)/2 = 75.
            X = Convert.ToInt32((Ancho - AnchoAux) / 2)
            Y = Convert.ToInt32((Alto - AltoAux) / 2)
            ' The bitmap shown before goes, unless it is the filters' bm, which they draw into again.
            If Not IsNothing(Imagen.Image) AndAlso Imagen.Image IsNot bm Then Imagen.Image.Dispose()
            Imagen.Image = New Bitmap(Ancho, Alto, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            Dim g2 As Graphics
            g2 = Graphics.FromImage(Imagen.Image)
            If frmPrincipal.cfg.InvertirImagenes Then
                ' Rotating 180 degrees and then translating by the canvas size minus one keeps
                ' every later drawing call inside the canvas, so the photo appears upside down in
                ' place.
                g2.RotateTransform(180)
                g2.TranslateTransform(-Ancho + 1, -Alto + 1)
            End If
            g2.FillRectangle(Brushes.Black, 0, 0, Ancho, Alto)
            g2.DrawImage(ImagenOriginal.Image, X, Y, AnchoAux, AltoAux)
            g2.Dispose()
            ' The source bitmap is only needed for drawing.
            ImagenOriginal.Image.Dispose()
            ' Set only after a successful draw; the crop preview reloads this file.
            nomFotoActual = fichImagen
            Imagen.Refresh()
        Catch ex As Exception
            MsgBox(RM.GetString("String05") + " " + ex.Message.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub btGuardarCfg_Click(sender As Object, e As EventArgs) Handles btGuardarCfg.Click
        ' Radio buttons map to numeric codes: Helicon is 1, Zerene is 3 and otherwise CombineZP is
        ' 2; Helicon method A is 1, B is 2 and anything else is 3. The settings are saved before
        ' the retPrograma flags on frmPrincipal are updated.
        frmPrincipal.cfg.ProgramaApilamiento = IIf(rbApiladoHelicon.Checked, 1, IIf(rbApiladoZerene.Checked, 3, 2))
        frmPrincipal.cfg.HeliconMetodo = IIf(rbHeliconMetodoA.Checked, 1, IIf(rbHeliconMetodoB.Checked, 2, 3))
        frmPrincipal.cfg.HeliconRadio = Convert.ToInt32(edHeliconRadio.Value)
        frmPrincipal.cfg.HeliconSuavizado = Convert.ToInt32(edHeliconSuavizado.Value)
        frmPrincipal.cfg.CombineZPMetodo = edCombineZPMetodo.Text
        frmPrincipal.cfg.ZereneMetodo = edZereneMetodo.Text
        frmPrincipal.cfg.TamSalida = edTamSalida.Text
        frmPrincipal.cfg.GuardarConfiguracion()
        frmPrincipal.retProgramaHelicon = rbApiladoHelicon.Checked
        frmPrincipal.retProgramaCombineZP = rbApiladoCombineZP.Checked
        frmPrincipal.retProgramaZerene = rbApiladoZerene.Checked
    End Sub

    Private Sub Imagen_MouseDown(sender As Object, e As MouseEventArgs) Handles Imagen.MouseDown
        ' A selection starts only on a left-button press while filters mode is on and no crop
        ' preview is shown. The press point becomes the fixed anchor that MouseMove measures from.
        If e.Button = MouseButtons.Left And btFiltros.Checked And Not VisualizaRecorte Then
            RectPuntoRecorte = e.Location
            Imagen.Invalidate()
        End If
    End Sub

    Private Sub Imagen_MouseUp(sender As Object, e As MouseEventArgs) Handles Imagen.MouseUp
    End Sub

    Private Sub Imagen_MouseMove(sender As Object, e As MouseEventArgs) Handles Imagen.MouseMove
        If e.Button = MouseButtons.Left And btFiltros.Checked And Not VisualizaRecorte Then
            If e.Button <> MouseButtons.Left Then
                Return
            End If
            ' coge la posición y la invierte para formar el rectángulo
            Dim RectPuntoRecorteABS As Point = e.Location
            ' Taking the minimum corner and absolute sizes lets the drag go in any direction;
            ' anchor (100,80) and pointer (40,120) give location (40,80) and size 60x40.
            RectRecorte.Location = New Point(Math.Min(RectPuntoRecorte.X, RectPuntoRecorteABS.X), Math.Min(RectPuntoRecorte.Y, RectPuntoRecorteABS.Y))
            RectRecorte.Size = New Size(Math.Abs(RectPuntoRecorte.X - RectPuntoRecorteABS.X), Math.Abs(RectPuntoRecorte.Y - RectPuntoRecorteABS.Y))
            Imagen.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Draws the selection overlay on top of the bitmap without changing it, hidden while the crop
    ''' preview is shown, plus an optional green grid.
    ''' </summary>
    Private Sub Imagen_Paint(sender As Object, e As PaintEventArgs) Handles Imagen.Paint
        If Not IsNothing(Imagen.Image) Then
            If Not IsNothing(RectRecorte) And RectRecorte.Width > 0 And RectRecorte.Height > 0 And Not VisualizaRecorte Then
                e.Graphics.FillRectangle(selectionBrush, RectRecorte)
            End If
        End If
        If btCuadricula.Checked And btFiltros.Checked Then
            Dim g As Graphics = e.Graphics
            Dim pn As Pen = Pens.Green
            ' The grid uses the form-level Ancho and Alto, not the locals of PresentaFotoAjustada.
            ' Example: 1200x800 gives steps of 100, so there are twelve vertical lines from 100 to
            ' 1200 and seven horizontal lines from 100 to 700.
            Dim xD3 As Integer = Ancho / 12
            Dim yD3 As Integer = Alto / 8
            For xLinea As Integer = xD3 To Ancho Step xD3
                g.DrawLine(pn, xLinea, 0, xLinea, Alto)
            Next
            For yLinea As Integer = yD3 To Alto - yD3 Step yD3
                g.DrawLine(pn, 0, yLinea, Ancho, yLinea)
            Next
        End If
    End Sub

    Private Sub btAccionRecortar_Click(sender As Object, e As EventArgs) Handles btAccionRecortar.Click
        ' Arms cropping: RealizarRecorte lets the preview toggle work, and clearing
        ' VisualizaRecorte lets the mouse handlers and Paint show and edit the selection again. If
        ' btRecortar was unchecked, checking it raises its CheckedChanged, which reapplies the
        ' filters.
        RealizarRecorte = True
        btRecortar.Checked = True
        btPrevisualizarRecorte.Enabled = True
        VisualizaRecorte = False
        Imagen.Invalidate()
    End Sub

    Private Sub btPrevisualizarRecorte_CheckedChanged(sender As Object, e As EventArgs) Handles btPrevisualizarRecorte.CheckedChanged
        ' Does nothing until btAccionRecortar has set RealizarRecorte. When checked, only the
        ' selected region is shown, shrunk to fit or centred at its own size; when unchecked, the
        ' whole photo is redrawn. In both cases the enabled filters run afterwards, because the
        ' canvas bitmap was rebuilt from the file.
        If RealizarRecorte Then
            Try
                If btPrevisualizarRecorte.Checked Then
                    VisualizaRecorte = True
                    ImagenOriginal.Image = New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(nomFotoActual)))
                    Dim Ancho As Integer
                    Dim Alto As Integer
                    Ancho = Me.Width - 441
                    Alto = Me.Height - 106

                    ' RatioAux starts at 1, so a photo that already fits maps one to one.
                    ' Otherwise the rule matches PresentaFotoAjustada, so while the form size is
                    ' unchanged, Xaux, Yaux and RatioAux describe where that method placed the
                    ' photo.
                    Dim RatioAux As Double = 1
                    Dim AnchoAux As Integer
                    Dim AltoAux As Integer
                    Dim Xaux As Integer
                    Dim Yaux As Integer
                    ' Está mas grande
                    If ImagenOriginal.Image.Width > Ancho Or ImagenOriginal.Image.Height > Alto Then
                        If Alto / ImagenOriginal.Image.Height < Ancho / ImagenOriginal.Image.Width Then
                            RatioAux = IIf(Alto / ImagenOriginal.Image.Height > 1, ImagenOriginal.Image.Height / Alto, Alto / ImagenOriginal.Image.Height)
                        Else
                            RatioAux = IIf(Ancho / ImagenOriginal.Image.Width > 1, ImagenOriginal.Image.Width / Ancho, Ancho / ImagenOriginal.Image.Width)
                        End If
                    End If
                    AnchoAux = ImagenOriginal.Image.Width * RatioAux
                    AltoAux = ImagenOriginal.Image.Height * RatioAux
                    Xaux = (Ancho - AnchoAux) / 2
                    Yaux = (Alto - AltoAux) / 2

                    Dim factorReduccionWidth As Double = AnchoAux / RectRecorte.Width
                    Dim factorReduccionHeight As Double = AltoAux / RectRecorte.Height
                    ' Maps the screen selection back to source pixels by subtracting the centring
                    ' offset and dividing by the scale; the width comes out as the selection width
                    ' times the image width over the shown width. Example: RatioAux 0.5, offset
                    ' (0,75) and a selection at (100,175) sized 200x100 give RectAux at (200,200)
                    ' sized 400x200.
                    Dim RectAux As New Rectangle((RectRecorte.Left - Xaux) / RatioAux, (RectRecorte.Top - Yaux) / RatioAux, ImagenOriginal.Image.Width / factorReduccionWidth, ImagenOriginal.Image.Height / factorReduccionHeight)
                    ' The shown picture was rotated 180 degrees, so the selection is mirrored on
                    ' both axes to reach the same source pixels.
                    If frmPrincipal.cfg.InvertirImagenes Then
                        RectAux.X = ImagenOriginal.Image.Width - RectAux.X - RectAux.Width
                        RectAux.Y = ImagenOriginal.Image.Height - RectAux.Y - RectAux.Height
                    End If

                    ' Renormalizar
                    RatioAux = 0
                    ' The crop is fitted by the same rule as the whole photo, but a crop smaller
                    ' than the canvas keeps its pixel size and is only centred: 400x200 on 800x600
                    ' lands at (200,200).
                    If RectAux.Width > Ancho Or RectAux.Height > Alto Then
                        If Alto / RectAux.Height < Ancho / RectAux.Width Then
                            RatioAux = IIf(Alto / RectAux.Height > 1, RectAux.Height / Alto, Alto / RectAux.Height)
                        Else
                            RatioAux = IIf(Ancho / RectAux.Width > 1, RectAux.Width / Ancho, Ancho / RectAux.Width)
                        End If
                        AnchoAux = RectAux.Width * RatioAux
                        AltoAux = RectAux.Height * RatioAux
                        Xaux = (Ancho - AnchoAux) / 2
                        Yaux = (Alto - AltoAux) / 2
                    Else
                        AnchoAux = RectAux.Width
                        AltoAux = RectAux.Height
                        Xaux = (Ancho - AnchoAux) / 2
                        Yaux = (Alto - AltoAux) / 2
                    End If
                    Dim RectAuxRenormalizado As New Rectangle(Xaux, Yaux, AnchoAux, AltoAux)
                    If Not IsNothing(Imagen.Image) AndAlso Imagen.Image IsNot bm Then Imagen.Image.Dispose()
                    Imagen.Image = New Bitmap(Ancho, Alto, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    Dim g2 As Graphics
                    g2 = Graphics.FromImage(Imagen.Image)
                    If frmPrincipal.cfg.InvertirImagenes Then
                        g2.RotateTransform(180)
                        g2.TranslateTransform(-Ancho + 1, -Alto + 1)
                    End If
                    g2.FillRectangle(Brushes.Black, 0, 0, Ancho, Alto)
                    ' Only the RectAux part of the source is copied, scaled into
                    ' RectAuxRenormalizado, under the same optional 180-degree transform.
                    g2.DrawImage(ImagenOriginal.Image, RectAuxRenormalizado, RectAux, GraphicsUnit.Pixel)
                    g2.Dispose()
                    ImagenOriginal.Image.Dispose()
                Else

                    VisualizaRecorte = False
                    ' Redrawing the full photo also replaces any filtered result with an
                    ' unfiltered bitmap.
                    PresentaFotoAjustada(nomFotoActual)
                End If
                ' Filters run in a fixed order, brightness, contrast, colour balance, then
                ' sharpen, each taking the previous result. A zero brightness or contrast and a
                ' sharpen value that is not positive are skipped, while colour balance runs
                ' whenever its button is checked.
                If btBrilloContraste.Checked Then
                    If Not Brillo.Value = 0 Then Imagen.Image = filtroBrillo(Brillo.Value, Imagen.Image)
                    If Not Contraste.Value = 0 Then Imagen.Image = filtroContraste(Contraste.Value, Imagen.Image)
                End If
                If btEquilibrioDeColor.Checked Then
                    Imagen.Image = filtroEquilibrioColor(Rojo.Value, Verde.Value, Azul.Value, Imagen.Image)
                End If
                If btEnfocar.Checked Then
                    If Enfocar.Value > 0 Then Imagen.Image = filtroEnfocar(Math.Abs(Enfocar.Value), Imagen.Image)
                End If
            Catch ex As Exception
                MessageBox.Show(RM.GetString("String05") + " " + ex.Message.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Waits dblMs milliseconds without freezing the window. Each pass pumps pending messages
    ''' around a 10 ms sleep, so the wait can overrun by about that much, and other event handlers,
    ''' including this form's, can run during it.
    ''' </summary>
    Public Sub PausaMS(ByVal dblMs As Double)
        Dim SW As New Stopwatch
        Dim Pausa As Double
        Pausa = dblMs
        SW.Start()
        While SW.ElapsedMilliseconds < Pausa
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Threading.Thread.Sleep(10)
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
        End While
        SW.Stop()
    End Sub

    Public Sub Log(ByVal msg As String)
        Try
            ' The date becomes text through string concatenation with its default format. Any
            ' write failure is swallowed, so logging never interrupts the caller.
            AppendAllText(ficheroLog, DateTime.Now + "-> " + msg + vbCrLf)
        Catch ex As Exception
        End Try
    End Sub


    Private Sub btBrilloContraste_CheckedChanged(sender As Object, e As EventArgs) Handles btBrilloContraste.CheckedChanged
        ' This toggle and the three below rerun AplicarFiltros only when Imagen holds a bitmap
        ' whose pixel format is defined.
        If Not Imagen.Image.PixelFormat = System.Drawing.Imaging.PixelFormat.Undefined Then
            AplicarFiltros()
        End If
    End Sub

    Private Sub btEquilibrioDeColor_CheckedChanged(sender As Object, e As EventArgs) Handles btEquilibrioDeColor.CheckedChanged
        If Not Imagen.Image.PixelFormat = System.Drawing.Imaging.PixelFormat.Undefined Then
            AplicarFiltros()
        End If
    End Sub

    Private Sub btEnfocar_CheckedChanged(sender As Object, e As EventArgs) Handles btEnfocar.CheckedChanged
        If Not Imagen.Image.PixelFormat = System.Drawing.Imaging.PixelFormat.Undefined Then
            AplicarFiltros()
        End If
    End Sub

    Private Sub btRecortar_CheckedChanged(sender As Object, e As EventArgs) Handles btRecortar.CheckedChanged
        If Not Imagen.Image.PixelFormat = System.Drawing.Imaging.PixelFormat.Undefined Then
            AplicarFiltros()
        End If
    End Sub

    Private Sub btAddFotos_Click(sender As Object, e As EventArgs) Handles btAddFotos.Click
        ' A count of zero does nothing. The form stays hidden while frmPrincipal.AddFotografias
        ' takes the photos, and list rows are added only when it returns 1.
        If edAddFin.Value = 0 Then
            Return
        End If
        Me.Hide()
        Dim retFinal As Integer
        retFinal = frmPrincipal.AddFotografias(Convert.ToInt32(edAddFin.Value))
        Me.Show()
        Me.Refresh()
        If retFinal <> 1 Then
            Return
        End If
        Dim contador As Decimal
        For contador = 1 To edAddFin.Value Step 1
            Dim itmX As New ListViewItem
            ' Rows continue the six-digit numbering from numImagenFin and are added checked. With
            ' numImagenFin at 12 and a count of 3, they end in 000013.jpg to 000015.jpg, and
            ' numImagenFin then becomes 15.
            itmX = New ListViewItem(RM.GetString("String01") + Format(numImagenFin + contador, "000000") + ".jpg")
            itmX.Checked = True
            ListaFotos.Items.Add(itmX)
        Next
        numImagenFin = numImagenFin + edAddFin.Value
    End Sub

    Private Sub btSubStackHelicon_CheckedChanged(sender As Object, e As EventArgs) Handles btSubStackHelicon.CheckedChanged
        ' Checking sets the shared SubStack flag, turns the button red and prepares the Helicon
        ' sub-stack form in Setup mode. That form opens as a modal dialog unless
        ' ListaApiladosMouseUp is set, in which case only the state changes. Unchecking clears
        ' SubStack whatever the other two sub-stack buttons show.
        If btSubStackHelicon.Checked = True Then
            SubStack = True
            btSubStackHelicon.BackColor = Color.Red
            frmPrincipal.frmSubApiladoHelicon.Modo = frmPrincipal.ModoSubStack.Setup
            frmPrincipal.frmSubApiladoHelicon.ProgramaApilado = frmPrincipal.ProgramaApilado.Helicon
            If Not ListaApiladosMouseUp Then frmPrincipal.frmSubApiladoHelicon.ShowDialog()
        Else
            SubStack = False
            btSubStackHelicon.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
        End If
        Application.DoEvents()
    End Sub

    Private Sub btSubStackCombineZP_CheckedChanged(sender As Object, e As EventArgs) Handles btSubStackCombineZP.CheckedChanged
        ' Same steps as the Helicon handler, applied to the CombineZP sub-stack form.
        If btSubStackCombineZP.Checked = True Then
            SubStack = True
            btSubStackCombineZP.BackColor = Color.Red
            frmPrincipal.frmSubApiladoCombineZP.Modo = frmPrincipal.ModoSubStack.Setup
            frmPrincipal.frmSubApiladoCombineZP.ProgramaApilado = frmPrincipal.ProgramaApilado.CombineZP
            If Not ListaApiladosMouseUp Then frmPrincipal.frmSubApiladoCombineZP.ShowDialog()
        Else
            SubStack = False
            btSubStackCombineZP.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
        End If
        Application.DoEvents()
    End Sub

    Private Sub btSubStackZerene_CheckedChanged(sender As Object, e As EventArgs) Handles btSubStackZerene.CheckedChanged
        ' Same steps as the Helicon handler, applied to the Zerene sub-stack form.
        If btSubStackZerene.Checked = True Then
            SubStack = True
            btSubStackZerene.BackColor = Color.Red
            frmPrincipal.frmSubApiladoZerene.Modo = frmPrincipal.ModoSubStack.Setup
            frmPrincipal.frmSubApiladoZerene.ProgramaApilado = frmPrincipal.ProgramaApilado.Zerene
            If Not ListaApiladosMouseUp Then frmPrincipal.frmSubApiladoZerene.ShowDialog()
        Else
            SubStack = False
            btSubStackZerene.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
        End If
        Application.DoEvents()
    End Sub


End Class

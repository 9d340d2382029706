' Fills the summary window from the main form's settings and current shot range when it loads, and
' keeps its layout and preview in step with its size. Load copies the stacking settings into the
' controls, builds the photo path that Resize later reloads, lists every shot and every stacked
' result, and then previews the stacked list through its mouse handler. Resize places the controls
' by fixed offsets from the window size and redraws the current photo at the new size.
Option Explicit On

Partial Public Class frmResumen
    Inherits System.Windows.Forms.Form

    Private Sub frmResumen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RM = New System.Resources.ResourceManager("Macrofotografia.StringResources", System.Reflection.Assembly.GetExecutingAssembly())
        RM.IgnoreCase = True
        mCancelar = False

        Dim i As Integer
        Dim item As System.Windows.Forms.ListViewItem
        Dim aux As String

        ' HeliconMetodo 1 checks option A and 2 checks option B; any other value, including 0,
        ' checks option C.
        If frmPrincipal.cfg.HeliconMetodo = 1 Then
            rbHeliconMetodoA.Checked = True
            rbHeliconMetodoB.Checked = False
            rbHeliconMetodoC.Checked = False
        ElseIf frmPrincipal.cfg.HeliconMetodo = 2 Then
            rbHeliconMetodoA.Checked = False
            rbHeliconMetodoB.Checked = True
            rbHeliconMetodoC.Checked = False
        Else
            rbHeliconMetodoA.Checked = False
            rbHeliconMetodoB.Checked = False
            rbHeliconMetodoC.Checked = True
        End If
        edHeliconRadio.Value = frmPrincipal.cfg.HeliconRadio
        edHeliconSuavizado.Value = frmPrincipal.cfg.HeliconSuavizado
        edCombineZPMetodo.Text = frmPrincipal.cfg.CombineZPMetodo
        edZereneMetodo.Text = frmPrincipal.cfg.ZereneMetodo

        numImagenIni = frmPrincipal.numImagenIni
        numImagenFin = frmPrincipal.numImagenFin
        ' The first image number is padded to six digits, so 42 becomes 000042.jpg under
        ' PathFotos. Resize reloads the photo from this path.
        nomFotoActual = frmPrincipal.cfg.PathFotos & "\" & RM.GetString("String02") & Format(frmPrincipal.numImagenIni, "000000") & ".jpg"

        ' Both preview bitmaps are disposed before the lists are rebuilt, and the forced
        ' collection lets their memory go at once.
        If Not IsNothing(Imagen.Image) Then
            Imagen.Image.Dispose()
        End If
        If Not IsNothing(ImagenOriginal.Image) Then
            ImagenOriginal.Image.Dispose()
        End If
        GC.Collect()
        GC.WaitForPendingFinalizers()

        item = New System.Windows.Forms.ListViewItem()
        'Poner lista de fotos tomadas
        ListaFotos.Items.Clear()
        ' The range includes both ends, so 3 to 5 lists three photos. If the start is above the
        ' end, the list stays empty.
        For i = numImagenIni To numImagenFin
            item = New ListViewItem(RM.GetString("String01") & Format(i, "000000") & ".jpg")
            item.Checked = True
            ListaFotos.Items.Add(item)
        Next

        ListaApilados.Items.Clear()
        If colApilados.Count > 0 Then

            ' colApilados is read from index 1. Each stacked file is checked and selected as it is
            ' added.
            For i = 1 To colApilados.Count
                aux = colApilados.Item(i).fichApilado()
                item = New ListViewItem(aux)
                item.Checked = True
                ListaApilados.Items.Add(item)
                ListaApilados.Items(ListaApilados.Items.Count - 1).Selected = True
                ListaApilados.Select()
            Next
            ' The MouseUp handler is called directly with a fake left click, so the stacked
            ' selection is shown just as after a real click.
            ListaApilados_MouseUp(Me, New MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 0, 0, 0))
        End If
        ' The crop button starts pressed only when the stored crop has a positive width and
        ' height.
        If RectRecorteAntes.Width > 0 And RectRecorteAntes.Height > 0 Then
            btRecortarAntes.Checked = True
        End If
        bAplicarFiltros = False

        ToolTip.SetToolTip(btSubStackHelicon, RM.GetString("String185"))
        ToolTip.SetToolTip(btSubStackCombineZP, RM.GetString("String185"))
        ToolTip.SetToolTip(btSubStackZerene, RM.GetString("String185"))
    End Sub

    Private Sub frmResumen_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim CForm As Windows.Forms.Control
        CForm = DirectCast(sender, Windows.Forms.Control)

        ' With a 1200×800 window, the picture becomes 759×694, the status label's top is 705, and
        ' the buttons' top is 724.
        Imagen.Width = CForm.Size.Width - 441
        Imagen.Height = CForm.Size.Height - 106

        lbEstado.Top = CForm.Size.Height - 95
        btSalir.Top = CForm.Size.Height - 76
        btFiltros.Top = CForm.Size.Height - 76
        btApilar.Top = CForm.Size.Height - 76

        ' The progress bar is centred over the picture box.
        BarraProgreso.Left = CInt(Imagen.Left + (Imagen.Width - BarraProgreso.Width) / 2)
        BarraProgreso.Top = CInt(Imagen.Top + (Imagen.Height - BarraProgreso.Height) / 2)

        Try
            ' The photo is reloaded from disk on every resize, but only when one is already shown
            ' and the window is not minimized.
            ' A window with no room left for the preview skips it.
            If Not IsNothing(ImagenOriginal.Image) And Not (nomFotoActual = "") And Me.WindowState <> FormWindowState.Minimized And Me.Width > 441 And Me.Height > 106 Then
                ' The file is read into memory first, so the Bitmap does not keep the photo file
                ' open.
                ImagenOriginal.Image = New System.Drawing.Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(nomFotoActual)))
                ' The old picture is disposed unless it is bm, which stays alive.
                If Not IsNothing(Imagen.Image) AndAlso Imagen.Image IsNot bm Then Imagen.Image.Dispose()
                Imagen.Image = Nothing
                PresentaFotoAjustada(nomFotoActual)
            End If
        Catch ex As Exception
            ' Any load or draw failure only shows a message, and the window stays open.
            MsgBox(RM.GetString("String05") & " " & ex.Message.ToString(), MsgBoxStyle.Critical)
        End Try
    End Sub
End Class

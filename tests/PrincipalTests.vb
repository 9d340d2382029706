Imports Macrofotografia
Imports Microsoft.Win32

''' <summary>
''' The main window's own jobs: travel per frame (11), cancel (13), crop selection (14), close (18)
''' and resize (19).
''' </summary>
Public Class PrincipalTests

    ''' <summary>
    ''' Worked example: 12 of rod travel over a 60-tooth wheel at 18 degrees per frame gives 12 / 60
    ''' / 360 × 18 = 0.01 per frame, and 50 frames give 0.01 × 50 = 0.5 in total, while the frame
    ''' slider's Maximum follows the frame count of 50.
    ''' </summary>
    <Fact>
    Public Sub DesplazamientoPorFotogramaYTotal()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("principal"))
                      Dim conf As frmConfiguracion = Global.Macrofotografia.My.MyProject.Forms.frmConfiguracion
                      ' The settings form is the My.Forms default instance, so the rod and wheel
                      ' values typed here are the ones the main window's computation picks up, as
                      ' the expected results show.
                      conf.edRecorridoVarilla.Text = "12"
                      conf.edDientesRueda.Text = "60"
                      f.edFotogramas.Value = 50
                      f.listaGrados.SelectedIndex = 9
                      ' 12 / 60 / 360 × 18 grados
                      Assert.Equal(Format(0.01, "##,##0.0000000"), f.edDesplazamiento.Text)
                      ' The expected strings go through the same Format pattern as the form, so
                      ' the comparison holds whatever decimal and group separators the current
                      ' culture uses.
                      Assert.Equal(Format(0.5, "##,##0.0000000"), f.edDesplazamientoTotal.Text)
                      Assert.Equal(50, f.DespFotograma.Maximum)
                      f.btAntihorario.Checked = True
                      ' After the turn is set anticlockwise, lbDespMax shows the same 0.5 as the
                      ' total travel.
                      Assert.Equal(Format(0.5, "##,##0.0000000"), f.lbDespMax.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub CancelarParaElTrabajoYVuelveAComprobarLaLicencia()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("principal"))
                      ' A job is staged as running: a step count, an enabled cancel button and 2
                      ' of 24 done, so the click has something to stop.
                      f.edPasos.Text = "00000005"
                      f.btCancelar.Enabled = True
                      f.lbTotal.Text = "2/24"
                      Dim licencia As Boolean = False
                      ' licencia becomes True only if frmLic raises Shown while the cancel runs.
                      AddHandler f.frmLic.Shown, Sub() licencia = True
                      CerrarAlMostrar(f.frmLic)
                      ' Any message box the click raises is answered OK, so the test does not wait
                      ' on a dialog.
                      ResponderMensajes(DialogResult.OK, Sub() Llamar(f, "btCancelar_Click"))
                      Assert.True(CBool(Campo(f, "mCancelar")))
                      Assert.False(f.btCancelar.Enabled)
                      Assert.True(f.btAtras.Enabled)
                      ' The counter drops to 0 of the same 24, and the expected text takes its
                      ' suffix from the form's own resource manager, so it holds in any UI
                      ' language.
                      Assert.Equal("0/24 " & f.RM.GetString("String04"), f.lbTotal.Text)
                      Assert.True(licencia)
                  End Sub)
    End Sub

    <Fact>
    Public Sub SeleccionDeRecorteSobreLaVistaPrevia()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("principal"))
                      ' Worked example: a press at (80,60) and a drag to (20,100) give a rectangle
                      ' from the smaller corner, (20,60), with width 80 − 20 = 60 and height 100 −
                      ' 60 = 40, so a drag to the left still yields a positive size.
                      Llamar(f, "Imagen_MouseDown", f.Imagen, New MouseEventArgs(MouseButtons.Left, 1, 80, 60, 0))
                      Llamar(f, "Imagen_MouseMove", f.Imagen, New MouseEventArgs(MouseButtons.Left, 0, 20, 100, 0))
                      Llamar(f, "Imagen_MouseUp", f.Imagen, New MouseEventArgs(MouseButtons.Left, 1, 20, 100, 0))
                      Assert.Equal(New Rectangle(20, 60, 60, 40), f.RectRecorte)
                      Assert.True(f.RealizarRecorte And f.btRecortar.Checked)
                      ' With the crop armed, clicking btRecortar clears both the crop flag and the
                      ' button.
                      Llamar(f, "btRecortar_Click")
                      Assert.False(f.RealizarRecorte Or f.btRecortar.Checked)
                      ' Un clic sin arrastrar deja un rectángulo vacío: sin recorte
                      Llamar(f, "Imagen_MouseDown", f.Imagen, New MouseEventArgs(MouseButtons.Left, 1, 30, 30, 0))
                      ' Press, move and release at the same point (30,30) give a zero-size
                      ' rectangle, which must leave the crop unarmed.
                      Llamar(f, "Imagen_MouseMove", f.Imagen, New MouseEventArgs(MouseButtons.Left, 0, 30, 30, 0))
                      Llamar(f, "Imagen_MouseUp", f.Imagen, New MouseEventArgs(MouseButtons.Left, 1, 30, 30, 0))
                      Assert.False(f.RealizarRecorte Or f.btRecortar.Checked)
                  End Sub)
    End Sub

    <Fact>
    Public Sub CerrarGuardaLaConfiguracionYBorraTmp()
        EnVentana(Sub()
                      Dim carpeta As String = CarpetaNueva("principal")
                      Dim f As frmPrincipal = Principal(carpeta)
                      ' A tmp subfolder in the photo folder, which closing must remove.
                      Directory.CreateDirectory(Path.Combine(carpeta, "tmp"))
                      f.edFotogramas.Value = 37
                      f.btAntihorario.Checked = True
                      ' Una caja vacía en los ajustes guarda el valor de antes, y el resto se guarda
                      Global.Macrofotografia.My.MyProject.Forms.frmConfiguracion.edTEstabilizacion.Text = ""
                      f.Close()
                      ' The saved settings are read back from HKCU under ClavePruebas, and every
                      ' value, the Boolean turn included, is compared as a string.
                      Dim clave As RegistryKey = Registry.CurrentUser.OpenSubKey(ClavePruebas)
                      Assert.Equal("0", clave.GetValue("TiempoEstabilizacion"))
                      Assert.Equal("37", clave.GetValue("Fotogramas"))
                      Assert.Equal("True", clave.GetValue("Giro"))
                      Assert.Equal(carpeta, clave.GetValue("PathFotos"))
                      Assert.False(Directory.Exists(Path.Combine(carpeta, "tmp")))
                  End Sub)
    End Sub

    <Fact>
    Public Sub RedimensionarRedibujaLaVistaPrevia()
        EnVentana(Sub()
                      Dim carpeta As String = CarpetaNueva("principal")
                      Dim f As frmPrincipal = Principal(carpeta)
                      EscribirFoto(Path.Combine(carpeta, "Image_000001.jpg"), 1200, 800, 90)
                      f.PresentaFotoAjustada(carpeta & "\Image_000001.jpg")
                      ' Worked example: at 1000x700 the preview is 441 narrower and 106 shorter,
                      ' so 559x594, and both the PictureBox and the bitmap it shows must have that
                      ' size.
                      f.Size = New Size(1000, 700)
                      ' Pending window messages, including the resize, are processed before the
                      ' sizes are checked.
                      Application.DoEvents()
                      Assert.Equal(New Size(1000 - 441, 700 - 106), f.Imagen.Image.Size)
                      Assert.Equal(New Size(1000 - 441, 700 - 106), f.Imagen.Size)
                      ' La foto (3:2) ocupa todo el ancho, con bandas negras arriba y abajo
                      Dim vista As Bitmap = CType(f.Imagen.Image, Bitmap)
                      ' Worked example: the 1200x800 photo scaled to width 559 is about 559 × 800
                      ' / 1200 ≈ 373 tall, centred in 594, leaving bands of about 110 pixels, so
                      ' (279,2) is in the top band and (279,297) is on the grey-90 photo.
                      Assert.Equal(Color.Black.ToArgb(), vista.GetPixel(279, 2).ToArgb())
                      Assert.NotEqual(Color.Black.ToArgb(), vista.GetPixel(279, 297).ToArgb())
                  End Sub)
    End Sub

End Class

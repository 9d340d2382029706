Imports Macrofotografia
Imports Microsoft.Win32

''' <summary>
''' The summary window (job 17) on photos and stacks the tests make, and the stacking programs
''' stand-in run from it.
''' </summary>
Public Class ResumenTests

    ''' <summary>
    ''' Grey level per photo number; index 0 is never used because photos are numbered 1 to 4, so
    ''' photo i is grey 40·i, for example photo 3 at 120.
    ''' </summary>
    Private Shared ReadOnly GrisFoto As Integer() = {0, 40, 80, 120, 160}

    ''' <summary>
    ''' Photos Image_000001..4 (400x300, each its own grey) and two stacks, H (grey 200) and C
    ''' (grey 60), in a summary window as btEnviar leaves it.
    ''' </summary>
    Private Shared Function Resumen(ByVal carpeta As String) As frmResumen
        Dim f As frmPrincipal = Principal(carpeta)
        For i As Integer = 1 To 4
            EscribirFoto(Path.Combine(carpeta, "Image_00000" & i & ".jpg"), 400, 300, GrisFoto(i))
        Next
        EscribirFoto(Path.Combine(carpeta, "Apilado_H000001.jpg"), 400, 300, 200)
        EscribirFoto(Path.Combine(carpeta, "Apilado_C000001.jpg"), 400, 300, 60)
        ' The photo range 1 to 4 that the summary lists.
        f.numImagenIni = 1
        f.numImagenFin = 4
        Dim r As frmResumen = f.frmRsm
        r.Inicializar()
        ' The stacks are cleared after Inicializar and added by hand. The collection is read back
        ' 1-based: list row 0 (H) is colApilados(1), row 1 (C) is colApilados(2), and a new stack
        ' is colApilados(3).
        r.colApilados.Clear()
        r.SetValores(f.edDesplazamiento.Text, f.edDesplazamientoTotal.Text, False, True, False)
        For Each letra As String In {"H", "C"}
            Dim apilado As New frmResumen.Apilados
            apilado.fichApilado = "Apilado_" & letra & "000001.jpg"
            apilado.lbApilado = "Apilado"
            apilado.edApilado = "Apilado " & letra
            apilado.TamSalida = "Tamaño original"
            r.colApilados.Add(apilado)
        Next
        ' A fixed window size keeps the preview dimensions, and so the pixel checks, the same on
        ' every run.
        r.Size = New Size(1200, 800)
        r.Show()
        Application.DoEvents()
        Return r
    End Function

    Private Shared Function GrisCentro(ByVal r As frmResumen) As Integer
        ' The test photos are grey, so the green channel of the centre pixel stands for the grey
        ' level shown.
        Return CType(r.Imagen.Image, Bitmap).GetPixel(r.Imagen.Image.Width \ 2, r.Imagen.Image.Height \ 2).G
    End Function

    ''' <summary>
    ''' Selects the stack (none for -1) and releases the mouse on the list; an error box fails.
    ''' </summary>
    Private Shared Sub Mostrar(ByVal r As frmResumen, ByVal indice As Integer)
        For Each item As ListViewItem In r.ListaApilados.Items
            ' Each row is set so that at most the row at indice is selected; −1 matches no row, so
            ' nothing ends up selected.
            item.Selected = (item.Index = indice)
        Next
        ' The 0 asserts that no message box had to be answered during the mouse-up, which is how
        ' an error box makes the test fail.
        Assert.Equal(0, ResponderMensajes(DialogResult.OK, Sub() Llamar(r, "ListaApilados_MouseUp", r.ListaApilados, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))))
    End Sub

    <Fact>
    Public Sub MuestraLosApiladosYLasFotos()
        EnVentana(Sub()
                      Dim carpeta As String = CarpetaNueva("resumen")
                      Dim r As frmResumen = Resumen(carpeta)
                      Assert.Equal(4, r.ListaFotos.Items.Count)
                      Assert.Equal("Image_000004.jpg", r.ListaFotos.Items(3).Text)
                      Assert.Equal(2, r.ListaApilados.Items.Count)
                      Mostrar(r, 0)
                      ' Row 0 is H at grey 200 and row 1 is C at grey 60; the ±5 ranges absorb
                      ' JPEG loss.
                      Assert.InRange(GrisCentro(r), 195, 205)
                      Mostrar(r, 1)
                      Assert.InRange(GrisCentro(r), 55, 65)
                      ' numApilado is 1-based, so list row 1 gives 2.
                      Assert.Equal(2, r.numApilado)
                      Assert.Equal("Apilado C", r.edResumen.Text)
                      Assert.EndsWith("Apilado_C000001.jpg", r.lbEstado.Text)
                      Assert.True(r.btFiltros.Enabled)
                      ' Un clic en la lista sin nada seleccionado deja el apilado que se ve
                      Mostrar(r, -1)
                      Assert.Equal(2, r.numApilado)
                      Assert.True(r.btFiltros.Enabled)
                      ' Un clic en una foto la muestra
                      r.ListaFotos.Items(2).Selected = True
                      Llamar(r, "ListaFotos_MouseUp", r.ListaFotos, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                      Assert.InRange(GrisCentro(r), 115, 125)
                      Assert.Equal(carpeta & "\Image_000003.jpg", r.nomFotoActual)
                      Assert.EndsWith("Image_000003.jpg", r.lbEstado.Text)
                      ' Al cambiar el tamaño la vista se rehace y la anterior se libera
                      Dim anterior As Image = r.Imagen.Image
                      r.Width -= 40
                      Assert.InRange(GrisCentro(r), 115, 125)
                      ' Reading Width from a disposed GDI+ Image throws ArgumentException, which
                      ' is how the test shows the old preview bitmap was released.
                      Assert.Throws(Of ArgumentException)(Function() anterior.Width)
                  End Sub)
    End Sub

    <Fact>
    Public Sub ElPanelDeFiltrosSeMuestraYSeOculta()
        EnVentana(Sub()
                      Dim r As frmResumen = Resumen(CarpetaNueva("resumen"))
                      ' The filters panel and the stacking panel take turns: checking btFiltros
                      ' shows one and hides the other, and unchecking it swaps them back.
                      Assert.False(r.gbFiltros.Visible)
                      r.btFiltros.Checked = True
                      Assert.True(r.gbFiltros.Visible)
                      Assert.False(r.gbApilamiento.Visible)
                      r.btFiltros.Checked = False
                      Assert.False(r.gbFiltros.Visible)
                      Assert.True(r.gbApilamiento.Visible)
                  End Sub)
    End Sub

    <Fact>
    Public Sub UnFiltroSeVeSeAplicaYSeDeshace()
        EnVentana(Sub()
                      Dim r As frmResumen = Resumen(CarpetaNueva("resumen"))
                      Mostrar(r, 1)
                      r.btFiltros.Checked = True
                      r.Brillo.Value = 50
                      Llamar(r, "Brillo_Scroll")
                      Assert.True(r.btBrilloContraste.Checked)
                      ' Brightness 50 lifts the C stack from grey 60 to about 90 in the preview
                      ' and checks the brightness/contrast button.
                      Assert.InRange(GrisCentro(r), 85, 95)
                      ' Cada pasada libera la foto de la anterior
                      Dim anterior As Image = r.ImagenOriginal.Image
                      Llamar(r, "Brillo_Scroll")
                      ' The previous bitmap is disposed, while the ImagenOriginal control itself
                      ' stays alive for the next pass.
                      Assert.Throws(Of ArgumentException)(Function() anterior.Width)
                      Assert.False(r.ImagenOriginal.IsDisposed)
                      Llamar(r, "btAplicar_Click")
                      ' colApilados(2) is the C stack, list row 1. Applying stores the brightness
                      ' there, sets bAplicarFiltros and closes the filters panel.
                      Assert.Equal(50, r.colApilados(2).Brillo)
                      Assert.True(r.bAplicarFiltros)
                      Assert.False(r.btFiltros.Checked)
                      ' Deshacer: todo a cero y la imagen sin filtros
                      r.btFiltros.Checked = True
                      r.Rojo.Value = -50
                      Llamar(r, "Rojo_Scroll")
                      Llamar(r, "btReset_Click")
                      Assert.Equal(0, r.Brillo.Value + r.Rojo.Value)
                      Assert.Equal("0", r.edBrillo.Text)
                      Assert.False(r.btBrilloContraste.Checked Or r.btEquilibrioDeColor.Checked)
                      Dim centro As Color = CType(r.Imagen.Image, Bitmap).GetPixel(r.Imagen.Image.Width \ 2, r.Imagen.Image.Height \ 2)
                      ' Red and green both back near 60 show that the red change was undone along
                      ' with the brightness.
                      Assert.InRange(CInt(centro.R), 55, 65)
                      Assert.InRange(CInt(centro.G), 55, 65)
                      ' Solo enfocar, guardado en otro apilado: al volver a él se enfoca su foto
                      Mostrar(r, 0)
                      ' Only sharpening is set on H before applying, and then the test switches to
                      ' C and back.
                      r.Enfocar.Value = 1
                      Llamar(r, "Enfocar_MouseUp", r.Enfocar, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                      Llamar(r, "btAplicar_Click")
                      Mostrar(r, 1)
                      Mostrar(r, 0)
                      Assert.True(r.btEnfocar.Checked)
                      ' Returning to H must restore its stored sharpening; sharpening a plain grey
                      ' area leaves the centre near 200.
                      Assert.InRange(GrisCentro(r), 195, 205)
                  End Sub)
    End Sub

    <Fact>
    Public Sub LaCuadriculaSoloConElPanelDeFiltros()
        EnVentana(Sub()
                      Dim r As frmResumen = Resumen(CarpetaNueva("resumen"))
                      Dim verde As Func(Of Boolean) =
                          Function()
                              Using lienzo As New Bitmap(r.Imagen.Width, r.Imagen.Height)
                                  Using g As Graphics = Graphics.FromImage(lienzo)
                                      ' The paint handler draws into a test bitmap, so what it
                                      ' paints can be read back pixel by pixel.
                                      Llamar(r, "Imagen_Paint", r.Imagen, New PaintEventArgs(g, New Rectangle(Point.Empty, lienzo.Size)))
                                  End Using
                                  Return lienzo.GetPixel(r.Ancho \ 12, 5).ToArgb() = Color.Green.ToArgb()
                              End Using
                          End Function
                      r.btCuadricula.Checked = True
                      ' With the grid on but the filters panel closed, no green is painted at the
                      ' sampled point; it appears only once the panel opens.
                      Assert.False(verde())
                      r.btFiltros.Checked = True
                      Assert.True(verde())
                  End Sub)
    End Sub

    ''' <summary>
    ''' Selects the 150x150 top-left corner of the shown stack on the preview and arms the crop.
    ''' </summary>
    Private Shared Sub Recortar(ByVal r As frmResumen)
        Llamar(r, "Imagen_MouseDown", r.Imagen, New MouseEventArgs(MouseButtons.Left, 1, r.X, r.Y, 0))
        ' A 150-pixel drag in each direction from the press point must produce a rectangle of
        ' exactly the dragged size before the crop action is armed.
        Llamar(r, "Imagen_MouseMove", r.Imagen, New MouseEventArgs(MouseButtons.Left, 0, r.X + 150, r.Y + 150, 0))
        Assert.Equal(New Rectangle(r.X, r.Y, 150, 150), r.RectRecorte)
        Llamar(r, "btAccionRecortar_Click")
    End Sub

    ''' <summary>
    ''' A stack larger than the preview (shown scaled down) and one smaller (shown at its own size,
    ''' scale 1), sharp in the corner that is selected: the crop preview shows that corner.
    ''' </summary>
    <Theory>
    <InlineData(2000, 1500, 500)>
    <InlineData(400, 300, 160)>
    Public Sub RecorteSeleccionadoYPrevisualizado(ByVal ancho As Integer, ByVal alto As Integer, ByVal lado As Integer)
        EnVentana(Sub()
                      Dim r As frmResumen = Resumen(CarpetaNueva("resumen"))
                      ' The H file is rewritten after the summary is built, grey 200 with a sharp
                      ' pattern in the top-left lado × lado square, so only the corner has dark
                      ' pixels.
                      EscribirFoto(Path.Combine(frmPrincipal.cfg.PathFotos, "Apilado_H000001.jpg"), ancho, alto, 200, New Rectangle(0, 0, lado, lado))
                      Mostrar(r, 0)
                      r.btFiltros.Checked = True
                      ' Scans offsets −20 to 19 along the centre row for any pixel with G under
                      ' 60. Before cropping, the centre is plain grey 200; the zoomed corner shows
                      ' the pattern's dark squares.
                      Dim negro As Func(Of Boolean) = Function() Enumerable.Range(-20, 40).Any(Function(d) CType(r.Imagen.Image, Bitmap).GetPixel(r.Imagen.Image.Width \ 2 + d, r.Imagen.Image.Height \ 2).G < 60)
                      Assert.False(negro())
                      ' Se selecciona la esquina de la foto, donde está el tablero
                      Recortar(r)
                      Assert.True(r.RealizarRecorte And r.btRecortar.Checked And r.btPrevisualizarRecorte.Enabled)
                      ' Turning on the crop preview must not raise any message box.
                      Assert.Equal(0, ResponderMensajes(DialogResult.OK, Sub() r.btPrevisualizarRecorte.Checked = True))
                      Assert.True(negro())
                  End Sub)
    End Sub

    <Fact>
    Public Sub SalirGrabaElRecorteDeUnApiladoMenorQueElVisor()
        EnVentana(Sub()
                      Dim carpeta As String = CarpetaNueva("resumen")
                      Dim r As frmResumen = Resumen(carpeta)
                      ' The 400x300 stack is smaller than the 1200x800 window and is shown at
                      ' scale 1, so the 150-pixel selection must become a 150x150 file once exit
                      ' is confirmed with Yes.
                      Mostrar(r, 0)
                      r.btFiltros.Checked = True
                      Recortar(r)
                      Llamar(r, "btAplicar_Click")
                      ResponderMensajes(DialogResult.Yes, Sub() Llamar(r, "btSalir_Click"))
                      Using apilado As Bitmap = LeerFoto(Path.Combine(carpeta, "Apilado_H000001.jpg"))
                          Assert.Equal(New Size(150, 150), apilado.Size)
                      End Using
                  End Sub)
    End Sub

    <Fact>
    Public Sub GuardarAjustes()
        EnVentana(Sub()
                      Dim r As frmResumen = Resumen(CarpetaNueva("resumen"))
                      r.rbApiladoZerene.Checked = True
                      r.rbHeliconMetodoB.Checked = True
                      r.edHeliconRadio.Value = 12
                      r.edTamSalida.SelectedIndex = 2
                      ' Worked example of the stored codes: Zerene becomes ProgramaApilamiento
                      ' "3", Helicon method B becomes "2", and output size index 2 becomes "1/4".
                      ' The shared retProgramaZerene flag is also set.
                      Llamar(r, "btGuardarCfg_Click")
                      Dim clave As RegistryKey = Registry.CurrentUser.OpenSubKey(ClavePruebas)
                      Assert.Equal("3", clave.GetValue("ProgramaApilamiento"))
                      Assert.Equal("2", clave.GetValue("HeliconMetodo"))
                      Assert.Equal("12", clave.GetValue("HeliconRadio"))
                      Assert.Equal("1/4", clave.GetValue("TamSalida"))
                      Assert.True(frmPrincipal.retProgramaZerene)
                  End Sub)
    End Sub

    <Fact>
    Public Sub SalirBorraLosNoMarcadosYGrabaLosFiltros()
        EnVentana(Sub()
                      Dim carpeta As String = CarpetaNueva("resumen")
                      Dim r As frmResumen = Resumen(carpeta)
                      Directory.CreateDirectory(Path.Combine(carpeta, "tmp"))
                      ' Con imágenes invertidas; tablero en la esquina de arriba a la izquierda
                      EscribirFoto(Path.Combine(carpeta, "Apilado_H000001.jpg"), 400, 300, 200, New Rectangle(0, 0, 100, 100))
                      ' With InvertirImagenes on, the stack is saved turned 180 degrees, as it is
                      ' shown.
                      frmPrincipal.cfg.InvertirImagenes = True
                      Mostrar(r, 0)
                      r.btFiltros.Checked = True
                      r.Brillo.Value = -50
                      Llamar(r, "Brillo_Scroll")
                      Llamar(r, "btAplicar_Click")
                      ' Unchecking C with btBorrarApilados on makes exit delete C's file, together
                      ' with the tmp folder.
                      r.ListaApilados.Items(1).Checked = False
                      r.btBorrarApilados.Checked = True
                      ResponderMensajes(DialogResult.Yes, Sub() Llamar(r, "btSalir_Click"))
                      Assert.False(File.Exists(Path.Combine(carpeta, "Apilado_C000001.jpg")))
                      Assert.False(Directory.Exists(Path.Combine(carpeta, "tmp")))
                      Using apilado As Bitmap = LeerFoto(Path.Combine(carpeta, "Apilado_H000001.jpg"))
                          ' Brightness −50 applied to H takes grey 200 to about 100 in the saved
                          ' file.
                          Assert.InRange(CInt(apilado.GetPixel(200, 150).G), 95, 105)
                          ' Girado 180 grados, como se ve: el tablero queda abajo a la derecha
                          Dim tonos = Function(x0 As Integer) Enumerable.Range(x0, 60).Select(Function(x) apilado.GetPixel(x, 250).G \ 40).Distinct().Count()
                          Assert.True(tonos(320) > 1)
                          Assert.Equal(1, tonos(20))
                      End Using
                      Assert.False(r.Visible)
                  End Sub)
    End Sub

    <Fact>
    Public Sub AnadirFotosAlResumen()
        EnVentana(Sub()
                      Dim carpeta As String = CarpetaNueva("resumen")
                      Dim r As frmResumen = Resumen(carpeta)
                      Dim f As frmPrincipal = Global.Macrofotografia.My.MyProject.Forms.frmPrincipal
                      frmPrincipal.cfg.NumFoto = 5
                      frmPrincipal.cfg.EngineType = 2
                      Llamar(f, "btConectarCamara_Click")
                      ' Waits until TvCmb has text before the camera is driven.
                      Esperar(Function() f.TvCmb.Text <> "")
                      f.btFotografia.Checked = True
                      f.listaGrados.SelectedIndex = 1
                      f.edPasos.Text = "00000000"
                      Dim pasos As New List(Of String)
                      AddHandler f.edPasos.TextChanged, Sub() pasos.Add(f.edPasos.Text)
                      ' Worked example: with NumFoto 5 and edAddFin 2, photos 5 and 6 are taken,
                      ' and the list grows from 4 to 6.
                      r.edAddFin.Value = 2
                      Llamar(r, "btAddFotos_Click")
                      Assert.Equal(6, r.ListaFotos.Items.Count)
                      Assert.Equal("Image_000006.jpg", r.ListaFotos.Items(5).Text)
                      Assert.True(File.Exists(Path.Combine(carpeta, "Image_000005.jpg")))
                      Assert.True(File.Exists(Path.Combine(carpeta, "Image_000006.jpg")))
                      ' Dos pasos por foto, contados uno a uno
                      Assert.Equal(New String() {"0A", "0C", "05", "03"}, BytesMotor())
                      ' The step counter is set to 00000000 before the handler is added, so only
                      ' the updates made while the photos are taken are recorded; two photos at
                      ' two steps each give four updates, counted one by one.
                      Assert.Equal(New String() {"00000001", "00000002", "00000003", "00000004"}, pasos)
                      Assert.True(r.Visible)
                  End Sub)
    End Sub

    ''' <summary>
    ''' Stacking the photos again from the summary with each program (the stand-in of stubs/):
    ''' each photo is sharp in its own quarter, and the stack keeps all four sharp.
    ''' </summary>
    <Theory>
    <InlineData("H")>
    <InlineData("C")>
    <InlineData("Z")>
    Public Sub ApilarDeNuevoConCadaPrograma(ByVal letra As String)
        EnVentana(Sub()
                      Dim carpeta As String = CarpetaNueva("apilar" & letra)
                      Dim r As frmResumen = Resumen(carpeta)
                      For i As Integer = 1 To 4
                          ' Photo i is grey 128 with the sharp pattern only in columns (i − 1)·100
                          ' to i·100 − 1, so each quarter is sharp in exactly one photo.
                          EscribirFoto(Path.Combine(carpeta, "Image_00000" & i & ".jpg"), 400, 300, 128, New Rectangle((i - 1) * 100, 0, 100, 300))
                      Next
                      ' The Apilador build folder, reached by climbing four levels from the test
                      ' output directory, is set as both the Helicon and the CombineZP folder.
                      Dim apilador As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "Apilador", "bin", "Debug", "net48"))
                      Dim conf As frmConfiguracion = Global.Macrofotografia.My.MyProject.Forms.frmConfiguracion
                      conf.edDirHelicon.Text = apilador
                      conf.edDirCombineZP.Text = apilador
                      Dim ajustes As String = CarpetaNueva("xdg")
                      ' For the Zerene case, a launchcmd file is written under a fresh
                      ' XDG_CONFIG_HOME; its command runs Apilador.exe under mono.
                      Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", ajustes)
                      Directory.CreateDirectory(Path.Combine(ajustes, "ZereneStacker"))
                      File.WriteAllText(Path.Combine(ajustes, "ZereneStacker", "zerenstk.launchcmd"),
                                        "mono """ & Path.Combine(apilador, "Apilador.exe") & """ com.zerenesystems.stacker.gui.MainFrame -Xmx1024m" & vbLf)
                      r.rbApiladoHelicon.Checked = (letra = "H")
                      r.rbApiladoCombineZP.Checked = (letra = "C")
                      r.rbApiladoZerene.Checked = (letra = "Z")
                      r.edCombineZPMetodo.SelectedIndex = 0
                      r.edZereneMetodo.SelectedIndex = 0
                      Llamar(r, "btApilar_Click")
                      ' The result must become the third list row, colApilados(3) in the 1-based
                      ' collection, and the photo shown.
                      Dim nombre As String = "Apilado_" & letra & "000001_1.jpg"
                      Assert.Equal(3, r.ListaApilados.Items.Count)
                      Assert.Equal(nombre, r.ListaApilados.Items(2).Text)
                      Assert.Equal(nombre, r.colApilados(3).fichApilado)
                      Assert.Equal(carpeta & "\" & nombre, r.nomFotoActual)
                      Using apilado As Bitmap = LeerFoto(Path.Combine(carpeta, nombre))
                          For cuarto As Integer = 0 To 3
                              Dim tonos As New HashSet(Of Integer)
                              ' Each quarter is sampled from 20 to 80 pixels in, every 2 pixels,
                              ' and G \ 64 is bucketed into 0 to 3. Finding both 0 and 3 means
                              ' dark and bright pattern pixels survived, so that quarter stayed
                              ' sharp.
                              For x As Integer = cuarto * 100 + 20 To cuarto * 100 + 80 Step 2
                                  tonos.Add(apilado.GetPixel(x, 150).G \ 64)
                              Next
                              Assert.True(tonos.Contains(0) And tonos.Contains(3), "Cuarto " & cuarto & " borroso")
                          Next
                      End Using
                  End Sub)
    End Sub

End Class

Imports Macrofotografia

''' <summary>
''' A capture run, btEnviar (job 12): a photo and a move per frame, then the summary; with
''' stacking on, the frames are copied and the run goes on up to the licence check.
''' </summary>
Public Class CapturaTests

    ''' <summary>
    ''' Prepares a capture run: engine type 2, a connected camera, photography on, stacking off,
    ''' three frames and the smallest step (index 0). Each test may change these before clicking
    ''' btEnviar.
    ''' </summary>
    Private Shared Function Preparada(ByVal carpeta As String) As frmPrincipal
        Dim f As frmPrincipal = Principal(carpeta)
        frmPrincipal.cfg.EngineType = 2
        Llamar(f, "btConectarCamara_Click")
        Esperar(Function() f.TvCmb.Text <> "")
        f.btFotografia.Checked = True
        f.btApilado.Checked = False
        f.edFotogramas.Value = 3
        f.listaGrados.SelectedIndex = 0
        Return f
    End Function

    ''' <summary>
    ''' Returns the item texts of a ListView in display order.
    ''' </summary>
    Private Shared Function Textos(ByVal lista As ListView) As String()
        Return lista.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    <Fact>
    Public Sub CadaFotogramaTomaUnaFotoYMueveElCarril()
        EnVentana(Sub()
                      Dim carpeta As String = CarpetaNueva("captura")
                      Dim f As frmPrincipal = Preparada(carpeta)
                      Dim fotos As String() = Nothing
                      ' Reads the photo list while the summary is shown; the handler is attached
                      ' before CerrarAlMostrar. btEnviar_Click only returns after the summary has
                      ' closed, which is why the assertions follow it with no waiting.
                      AddHandler f.frmRsm.Shown, Sub() fotos = Textos(f.frmRsm.ListaFotos)
                      CerrarAlMostrar(f.frmRsm)
                      Llamar(f, "btEnviar_Click")
                      Assert.Equal(New String() {"Image_000001.jpg", "Image_000002.jpg", "Image_000003.jpg"}, fotos)
                      For i As Integer = 1 To 3
                          Assert.True(File.Exists(Path.Combine(carpeta, "Image_00000" & i & ".jpg")))
                      Next
                      ' One motor byte per frame, three in all.
                      Assert.Equal(New String() {"0A", "0C", "05"}, BytesMotor())
                      Assert.Equal("3/3 " & f.RM.GetString("String04"), f.lbTotal.Text)
                      ' Three photos starting from counter 1 leave it at 4.
                      Assert.Equal(4, frmPrincipal.model.numFoto)
                  End Sub)
    End Sub

    <Fact>
    Public Sub ElResumenDeUnaSegundaTandaSoloTieneLoSuyo()
        EnVentana(Sub()
                      Dim carpeta As String = CarpetaNueva("captura")
                      Dim f As frmPrincipal = Preparada(carpeta)
                      Dim r As frmResumen = f.frmRsm
                      ' A real stack image is written into the folder so the first summary has
                      ' something to load when the stack is selected.
                      EscribirFoto(Path.Combine(carpeta, "Apilado_H000001.jpg"), 400, 300, 200)
                      ' En el primer resumen se muestra un apilado de esa tanda
                      Dim primera As EventHandler =
                          Sub()
                              Dim apilado As New frmResumen.Apilados
                              apilado.fichApilado = "Apilado_H000001.jpg"
                              r.colApilados.Add(apilado)
                              r.ListaApilados.Items.Add("Apilado_H000001.jpg").Selected = True
                              Llamar(r, "ListaApilados_MouseUp", r.ListaApilados, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                          End Sub
                      AddHandler r.Shown, primera
                      CerrarAlMostrar(r)
                      Llamar(f, "btEnviar_Click")
                      ' The handler is removed so the second run's summary starts without stacks
                      ' added by the test.
                      RemoveHandler r.Shown, primera
                      Assert.Equal(1, r.numApilado)

                      Dim fotos As String() = Nothing, apilados As Integer = -1, imagen As Image = Nothing, estado As String = Nothing
                      AddHandler r.Shown, Sub()
                                              fotos = Textos(r.ListaFotos)
                                              apilados = r.ListaApilados.Items.Count
                                              imagen = r.Imagen.Image
                                              estado = r.lbEstado.Text
                                          End Sub
                      Llamar(f, "btEnviar_Click")
                      ' Numbering continues from the first run (4 to 6). The second summary must
                      ' not carry over the earlier stack, image or status text.
                      Assert.Equal(New String() {"Image_000004.jpg", "Image_000005.jpg", "Image_000006.jpg"}, fotos)
                      Assert.Equal(0, apilados)
                      Assert.Null(imagen)
                      Assert.Equal("", estado)
                      ' Sin apilados no hay nada que volver a cargar al cambiar el tamaño
                      Assert.Equal(0, ResponderMensajes(DialogResult.OK, Sub() r.Width -= 40))
                      Assert.Equal(0, r.numApilado)
                      Assert.Equal("", r.edResumen.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub ConApiladoLlegaHastaLaLicencia()
        EnVentana(Sub()
                      Dim carpeta As String = CarpetaNueva("captura")
                      Dim f As frmPrincipal = Preparada(carpeta)
                      f.btApilado.Checked = True
                      f.rbApiladoHelicon.Checked = True
                      Dim copiadas As String() = Nothing
                      Dim resumen As Boolean = False
                      ' Lists the frames copied into the tmp subfolder when the licence dialog
                      ' shows, sorted by name so the comparison does not depend on directory
                      ' order.
                      AddHandler f.frmLic.Shown, Sub() copiadas = Directory.GetFiles(Path.Combine(carpeta, "tmp")).Select(Function(x) Path.GetFileName(x)).OrderBy(Function(x) x).ToArray()
                      CerrarAlMostrar(f.frmLic)
                      AddHandler f.frmRsm.Shown, Sub() resumen = True
                      CerrarAlMostrar(f.frmRsm)
                      Llamar(f, "btEnviar_Click")
                      Assert.Equal(New String() {"Image_000001.jpg", "Image_000002.jpg", "Image_000003.jpg"}, copiadas)
                      ' With stacking on, the run ends at the licence dialog: the summary is never
                      ' shown and the main form ends up hidden.
                      Assert.False(resumen)
                      Assert.False(f.Visible)
                  End Sub)
    End Sub

End Class

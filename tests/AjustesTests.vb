Imports Macrofotografia
Imports Microsoft.Win32

''' <summary>
''' The settings dialog (job 16) and the sub-stacking window (job 15).
''' </summary>
Public Class AjustesTests

    ''' <summary>
    ''' These tests drive the settings dialog and the sub-stacking windows through their controls.
    ''' Each one runs on the shared window thread via EnVentana and starts from a fresh main window
    ''' and a fresh test registry key built by Principal. The settings test first saves values to
    ''' the registry, then opens the dialog and checks what it loaded. It then changes controls,
    ''' closes the dialog and reads the key back as strings. The sub-stacking tests check each
    ''' program's methods, that closing a window leaves the main window enabled, and which photos
    ''' are copied to tmp before the licence window appears.
    ''' </summary>
    <Fact>
    Public Sub ElDialogoDeAjustesCargaGuardaYCambiaLosPasos()
        EnVentana(Sub()
                      Dim carpeta As String = CarpetaNueva("ajustes")
                      Dim f As frmPrincipal = Principal(carpeta)
                      Dim cfg As Registro = frmPrincipal.cfg
                      ' These are saved before the dialog is shown, so the controls it fills on
                      ' opening must reflect them rather than the defaults Configuracion set.
                      cfg.PasosMotor = 0
                      cfg.EngineType = 3
                      cfg.HeliconRadio = 12
                      cfg.LiveViewModo = 2
                      cfg.GuardarConfiguracion()
                      Dim conf As frmConfiguracion = Global.Macrofotografia.My.MyProject.Forms.frmConfiguracion
                      conf.Show()
                      Assert.Equal(0, conf.listaPasos.SelectedIndex)
                      ' The radio button is a private field, so it is read by reflection.
                      ' EngineType 3 must select it.
                      Assert.True(CType(Campo(conf, "_rbBipolarB"), RadioButton).Checked)
                      Assert.Equal(12D, conf.edHeliconRadio.Value)
                      Assert.True(conf.rbLiveViewSemi.Checked)
                      Assert.Equal(carpeta, conf.edPathFotos.Text)
                      ' PasosMotor 0 gives 7.5 as the first angle. After index 4 is chosen it is
                      ' 0.9, so the dialog rebuilds the main window's list straight away, not on
                      ' Close.
                      Assert.Equal(7.5, CDbl(f.listaGrados.Items(0)))
                      conf.listaPasos.SelectedIndex = 4
                      Assert.Equal(0.9, CDbl(f.listaGrados.Items(0)))
                      ' Checking this button must be stored as EngineType "4", replacing the 3
                      ' saved above.
                      CType(Campo(conf, "_rbStackShot"), RadioButton).Checked = True
                      conf.edDirHelicon.Text = "/opt/helicon"
                      conf.edTamSalida.SelectedIndex = 1
                      ' An empty stabilisation time must be written as "0" rather than failing or
                      ' leaving the key unset.
                      conf.edTEstabilizacion.Text = ""
                      conf.Close()
                      ' Close is what writes the key. LiveViewModo, which was never touched, must
                      ' keep its "2".
                      Dim clave As RegistryKey = Registry.CurrentUser.OpenSubKey(ClavePruebas)
                      Assert.Equal("4", clave.GetValue("PasosMotor"))
                      Assert.Equal("4", clave.GetValue("EngineType"))
                      Assert.Equal("/opt/helicon", clave.GetValue("HeliconDir"))
                      Assert.Equal("1/2", clave.GetValue("TamSalida"))
                      Assert.Equal("2", clave.GetValue("LiveViewModo"))
                      Assert.Equal("0", clave.GetValue("TiempoEstabilizacion"))
                  End Sub)
    End Sub

    <Fact>
    Public Sub CadaProgramaTieneSusMetodosYSusValores()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("ajustes"))
                      Dim helicon As frmSubApilado = f.frmSubApiladoHelicon
                      ' The program is set before Show so the window fills its method lists for
                      ' that program.
                      helicon.ProgramaApilado = frmPrincipal.ProgramaApilado.Helicon
                      helicon.Show()
                      Assert.Equal(3, helicon.edApilado.Items.Count)
                      Assert.Equal("Helicon Focus - Method A", helicon.edApilado.Text)
                      Assert.True(helicon.edApiladoHeliconRadio.Enabled)
                      Assert.False(helicon.edApiladoContraste.Enabled)
                      ' Sub-stack index 2 must be saved as Method C in SubApiladoMetodoHelicon
                      ' when the window closes.
                      helicon.edSubapilado.SelectedIndex = 2
                      helicon.Close()
                      ' After Close the window is expected to be not visible.
                      Assert.False(helicon.Visible)
                      Assert.Equal("Helicon Focus - Method C", frmPrincipal.cfg.SubApiladoMetodoHelicon)

                      Dim zerene As frmSubApilado = f.frmSubApiladoZerene
                      zerene.ProgramaApilado = frmPrincipal.ProgramaApilado.Zerene
                      zerene.Show()
                      Assert.Equal(New Object() {"Zerene Stacker - Align & Stack All (PMax)", "Zerene Stacker - Align & Stack All (DMap)"}, zerene.edApilado.Items.Cast(Of Object).ToArray())
                      zerene.edApilado.SelectedIndex = 1
                      ' Choosing the DMap method enables the contrast field, which was disabled
                      ' for Helicon.
                      Assert.True(zerene.edApiladoContraste.Enabled)
                      zerene.Close()
                      Assert.Equal("Zerene Stacker - Align & Stack All (DMap)", frmPrincipal.cfg.ApiladoMetodoZerene)
                      ' Closing the Zerene window must not change Helicon's stored sub-stack
                      ' method or the text of its method box, so the two windows keep separate
                      ' values.
                      Assert.Equal("Helicon Focus - Method C", frmPrincipal.cfg.SubApiladoMetodoHelicon)
                      Assert.Equal("Helicon Focus - Method A", helicon.edApilado.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub CerrarLaVentanaDeSubapiladoDejaUsableLaPrincipalYGuardaSusValores()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("ajustes"))
                      Dim helicon As frmSubApilado = f.frmSubApiladoHelicon
                      Dim vistos As New List(Of Decimal)
                      ' Records the value shown, sets 7, and queues Close so it runs after Shown
                      ' returns.
                      AddHandler helicon.Shown, Sub()
                                                    vistos.Add(helicon.edSubapiladoValor.Value)
                                                    helicon.edSubapiladoValor.Value = 7
                                                    helicon.BeginInvoke(New Action(AddressOf helicon.Close))
                                                End Sub
                      ' Checking the button opens the window. Afterwards the main window must be
                      ' enabled again and hold the 7 the handler set.
                      f.btSubStackHelicon.Checked = True
                      Assert.True(f.Enabled)
                      Assert.Equal(7, frmPrincipal.cfg.SubApilado)
                      f.btSubStackHelicon.Checked = False
                      f.btSubStackHelicon.Checked = True
                      Assert.True(f.Enabled)
                      ' The first opening shows 16 from the fresh key. The second, after
                      ' unchecking and rechecking, shows the 7 saved at the first close.
                      Assert.Equal(New Decimal() {16, 7}, vistos.ToArray())
                  End Sub)
    End Sub

    <Fact>
    Public Sub LaVentanaDeSubapiladoCerradaEnLaPrincipalSeAbreDesdeElResumen()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("ajustes"))
                      Dim combine As frmSubApilado = f.frmSubApiladoCombineZP
                      f.btSubStackCombineZP.Checked = True
                      ' The window is opened from the main window and then closed. From the next
                      ' line on, any later showing closes it again at once.
                      combine.Close()
                      AddHandler combine.VisibleChanged, Sub() If combine.Visible Then combine.BeginInvoke(New Action(AddressOf combine.Close))
                      Dim r As frmResumen = f.frmRsm
                      Dim fallo As Exception = Nothing, usable As Boolean
                      ' An exception is caught into fallo so it can be asserted after ShowDialog
                      ' returns. Close is queued so ShowDialog can end.
                      AddHandler r.Shown, Sub()
                                              Try
                                                  ' The summary window's own CombineZP button must
                                                  ' reopen the window closed above without throwing,
                                                  ' leaving the summary visible and enabled.
                                                  r.btSubStackCombineZP.Checked = True
                                                  usable = r.Visible And r.Enabled
                                              Catch ex As Exception
                                                  fallo = ex
                                              End Try
                                              r.BeginInvoke(New Action(AddressOf r.Close))
                                          End Sub
                      r.ShowDialog()
                      Assert.Null(fallo)
                      Assert.True(usable)
                      Assert.True(f.Enabled)
                  End Sub)
    End Sub

    <Fact>
    Public Sub ElSubapiladoCopiaCadaGrupoHastaLaLicencia()
        EnVentana(Sub()
                      Dim carpeta As String = CarpetaNueva("ajustes")
                      Dim f As frmPrincipal = Principal(carpeta)
                      For i As Integer = 1 To 5
                          ' Writes Image_000001.jpg to Image_000005.jpg, each 200 by 150, with
                          ' grey levels 40, 80, 120, 160 and 200.
                          EscribirFoto(Path.Combine(carpeta, "Image_00000" & i & ".jpg"), 200, 150, 40 * i)
                      Next
                      Dim sub_ As frmSubApilado = f.frmSubApiladoCombineZP
                      sub_.ProgramaApilado = frmPrincipal.ProgramaApilado.CombineZP
                      sub_.Show()
                      sub_.edSubapiladoValor.Value = 3
                      sub_.edSolapamientoValor.Value = 1
                      Dim copiadas As String() = Nothing
                      ' Takes the sorted file names in tmp when the licence window appears, which
                      ' shows what was copied before it. CerrarAlMostrar then closes that window.
                      AddHandler f.frmLic.Shown, Sub() copiadas = Directory.GetFiles(Path.Combine(carpeta, "tmp")).Select(Function(x) Path.GetFileName(x)).OrderBy(Function(x) x).ToArray()
                      CerrarAlMostrar(f.frmLic)
                      ' With a group size of 3, called with 2 and 5, the first group is photos 2,
                      ' 3 and 4. The licence window appears after that group, so with an overlap
                      ' of 1 no later group such as 4, 5 is copied.
                      sub_.SubApilado(2, 5, False)
                      Assert.Equal(New String() {"Image_000002.jpg", "Image_000003.jpg", "Image_000004.jpg"}, copiadas)
                  End Sub)
    End Sub

End Class

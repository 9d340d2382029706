Imports Macrofotografia
Imports System.Runtime.InteropServices

''' <summary>
''' The camera through the camera stand-in: connect (3), settings (4), preview (5), photo (6) and
''' live view (7).
''' </summary>
Public Class CamaraTests

    ''' <summary>
    ''' Connects through the same button that also disconnects. It then waits until both the Tv
    ''' combo and the temperature combo have text, because they are filled after the camera's
    ''' settings are read. Callers can assert on the combos right away.
    ''' </summary>
    Private Shared Function Conectada(ByVal carpeta As String) As frmPrincipal
        Dim f As frmPrincipal = Principal(carpeta)
        Llamar(f, "btConectarCamara_Click")
        Esperar(Function() f.TvCmb.Text <> "" And f.Temperatura.Text <> "")
        Return f
    End Function

    ''' <summary>
    ''' Reads one 4-byte property of the camera object held by frmPrincipal.model into an unmanaged
    ''' buffer. It returns that buffer as an Integer and frees it before returning. The value is the
    ''' camera's raw code, not the text a combo shows.
    ''' </summary>
    Private Shared Function ValorEnCamara(ByVal propiedad As Integer) As Integer
        Dim buffer As IntPtr = Marshal.AllocHGlobal(4)
        EDSDK.EdsGetPropertyData(frmPrincipal.model.getCameraObject(), propiedad, 0, 4, buffer)
        Dim valor As Integer = Marshal.ReadInt32(buffer)
        Marshal.FreeHGlobal(buffer)
        Return valor
    End Function

    <Fact>
    Public Sub ConectarLlenaLosCombosYDesconectarLosVacia()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Conectada(CarpetaNueva("camara"))
                      Dim modoAE As ComboBox = CType(Campo(f, "_AEModeCmb"), ComboBox)
                      Assert.Equal("Canon EOS (simulada)", f.edCamara.Text)
                      ' The AE mode combo lists exactly these four modes, in this order.
                      Assert.Equal(New Object() {"P", "Tv", "Av", "M"}, modoAE.Items.Cast(Of Object).ToArray())
                      ' Five Tv values are offered, and the fifth exposure compensation entry
                      ' (index 4) is "+1".
                      Assert.Equal(5, f.TvCmb.Items.Count)
                      Assert.Equal("+1", f.ExposureCompCmb.Items(4))
                      ' Cada combo muestra el valor actual de la cámara
                      For Each combo As KeyValuePair(Of Integer, ComboBox) In New Dictionary(Of Integer, ComboBox) From {
                              {1024, modoAE}, {1026, f.ISOSpeedCmb}, {1027, f.MeteringModeCmb}, {1029, f.AvCmb}, {1030, f.TvCmb},
                              {1031, f.ExposureCompCmb}, {256, f.ImageQualityCmb}, {262, f.Balance}, {263, f.Temperatura}}
                          ' Each property id is paired with the combo that shows it. g_PropList
                          ' maps the id to a Hashtable from raw camera value to display text, so
                          ' every combo must show the text for the camera's current value. For
                          ' example, raw &H78 on 1030 is shown as "1/250" in the Tv combo, as the
                          ' test below relies on.
                          Assert.Equal(CType(CameraProperty.g_PropList(combo.Key), Hashtable)(ValorEnCamara(combo.Key)), combo.Value.Text)
                      Next
                      ' After connecting, the info box shows String38 followed by " 80%".
                      Assert.Equal(f.RM.GetString("String38") & " 80%", f.InfoTextBox.Text)
                      Assert.Equal(f.RM.GetString("String39"), f.btConectarCamara.Text)
                      Assert.True(f.TakeBtn.Enabled And f.btFoto.Enabled And f.btLiveView.Enabled)

                      ' A second click on the same button disconnects: the combos empty, the
                      ' camera name clears and the caption goes back from String39 to String33.
                      Llamar(f, "btConectarCamara_Click")
                      Assert.Empty(f.TvCmb.Items)
                      Assert.Equal("", f.edCamara.Text)
                      Assert.Equal(f.RM.GetString("String33"), f.btConectarCamara.Text)
                      Assert.Equal(f.RM.GetString("String34"), f.InfoTextBox.Text)
                      Assert.False(f.TakeBtn.Enabled Or f.btFoto.Enabled)
                  End Sub)
    End Sub

    <Fact>
    Public Sub SinCamaraAvisa()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("camara"))
                      ' The flag is set after the form is built and before the connect click, so
                      ' only the connection attempt fails. The controller then stays Nothing and
                      ' taking photos stays disabled.
                      EDSDK.SinCamara = True
                      Llamar(f, "btConectarCamara_Click")
                      Assert.Equal(f.RM.GetString("String35"), f.InfoTextBox.Text)
                      Assert.Null(frmPrincipal.controller)
                      Assert.False(f.TakeBtn.Enabled)
                  End Sub)
    End Sub

    <Fact>
    Public Sub UnaSesionQueNoSeAbreBienSeAvisa()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("camara"))
                      Dim avisos As New List(Of String)
                      ' Every text the info box takes is recorded, because a later message may
                      ' overwrite the one being looked for. Esperar checks the list, not the
                      ' current text.
                      AddHandler f.InfoTextBox.TextChanged, Sub() avisos.Add(f.InfoTextBox.Text)
                      ' La cámara responde ocupada al guardar en el ordenador al abrir la sesión
                      EDSDK.Ocupada = 1
                      Llamar(f, "btConectarCamara_Click")
                      ' The failure is reported as String08 followed by the number 129.
                      Esperar(Function() avisos.Contains(f.RM.GetString("String08") & " 129"))
                  End Sub)
    End Sub

    <Fact>
    Public Sub ElComboCambiaLaCamaraYSigueSusCambios()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Conectada(CarpetaNueva("camara"))
                      f.TvCmb.SelectedIndex = 0
                      ' Setting SelectedIndex from code does not raise SelectionChangeCommitted in
                      ' WinForms, so the handler is called explicitly, as a user's pick would.
                      Llamar(f, "TvCmb_SelectionChangeCommitted", f.TvCmb, EventArgs.Empty)
                      ' Index 0 of the Tv combo becomes raw &H38 in the camera. Esperar is used
                      ' because the order reaches the camera asynchronously.
                      Esperar(Function() ValorEnCamara(1030) = &H38)
                      ' La cámara cambia por su cuenta (rueda de la cámara): el combo la sigue
                      EDSDK.EdsSetPropertyData(frmPrincipal.model.getCameraObject(), 1030, 0, 4, &H78)
                      ' Writing the property straight to the camera, without touching the form,
                      ' must still update the combo, here to "1/250" for &H78.
                      Esperar(Function() f.TvCmb.Text = "1/250")
                  End Sub)
    End Sub

    ''' <summary>
    ''' On a current camera and on an older one, whose orders go between a lock and an unlock.
    ''' </summary>
    <Theory>
    <InlineData(False, 5, "16", &H48)>
    <InlineData(True, 4, "11", &H40)>
    Public Sub UnaOrdenConLaCamaraOcupadaSeRepite(ByVal antigua As Boolean, ByVal indice As Integer, ByVal texto As String, ByVal valor As Integer)
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("camara"))
                      ' Antigua is set before connecting, so the whole session runs as the older
                      ' kind of camera.
                      EDSDK.Antigua = antigua
                      Llamar(f, "btConectarCamara_Click")
                      ' Waits until the Av combo is filled and does not already show the target
                      ' text, so the later change is observable.
                      Esperar(Function() f.AvCmb.Text <> "" And f.AvCmb.Text <> texto)
                      EDSDK.Ocupada = 2
                      f.AvCmb.SelectedIndex = indice
                      Llamar(f, "AvCmb_SelectionChangeCommitted", f.AvCmb, EventArgs.Empty)
                      Esperar(Function() f.AvCmb.Text = texto And ValorEnCamara(1029) = valor)
                      Assert.Equal(0, EDSDK.Ocupada)
                  End Sub)
    End Sub

    <Fact>
    Public Sub LaFotoPreviaSeMuestraSinGastarNumero()
        EnVentana(Sub()
                      Dim carpeta As String = CarpetaNueva("camara")
                      Dim f As frmPrincipal = Conectada(carpeta)
                      ' Previews go to the temp folder as MacroTmp plus numFotoPrevia, not to the
                      ' session folder.
                      Dim previa As String = Path.GetTempPath() & "MacroTmp" & frmPrincipal.numFotoPrevia & ".jpg"
                      Llamar(f, "TakeBtn_Click")
                      Esperar(Function() f.nomFotoActual = previa)
                      Assert.Equal(New Size(2000, 1500), LeerFoto(previa).Size)
                      ' The preview is shown scaled to the form minus 441 by 106 pixels. For
                      ' example, a 1441×906 form shows the 2000×1500 photo at 1000×800.
                      Assert.Equal(New Size(f.Width - 441, f.Height - 106), f.Imagen.Image.Size)
                      ' A preview leaves the photo counter at 1 and writes nothing into the
                      ' session folder.
                      Assert.Equal(1, frmPrincipal.model.numFoto)
                      Assert.Empty(Directory.GetFiles(carpeta))
                  End Sub)
    End Sub

    <Fact>
    Public Sub LaFotoSeGuardaConSuNumeroYSeMuestra()
        EnVentana(Sub()
                      Dim carpeta As String = CarpetaNueva("camara")
                      Dim f As frmPrincipal = Conectada(carpeta)
                      Llamar(f, "btFoto_Click")
                      Dim foto As String = Path.Combine(carpeta, "Image_000001.jpg")
                      ' The first saved photo is Image_000001.jpg, and saving it moves the counter
                      ' from 1 to 2.
                      Esperar(Function() f.nomFotoActual = carpeta & "\Image_000001.jpg")
                      Assert.Equal(New Size(2000, 1500), LeerFoto(foto).Size)
                      Assert.Equal(2, frmPrincipal.model.numFoto)
                      Assert.EndsWith("Image_000001.jpg", f.lbEstado.Text)
                      Assert.NotNull(f.Imagen.Image)
                      ' Tras reconectar la cámara la numeración sigue, aunque antes falle una conexión
                      Llamar(f, "btConectarCamara_Click")
                      EDSDK.SinCamara = True
                      Llamar(f, "btConectarCamara_Click")
                      EDSDK.SinCamara = False
                      Llamar(f, "btConectarCamara_Click")
                      Esperar(Function() f.TvCmb.Text <> "")
                      Llamar(f, "btFoto_Click")
                      Esperar(Function() f.nomFotoActual = carpeta & "\Image_000002.jpg")
                  End Sub)
    End Sub

    <Fact>
    Public Sub EnModoSemiCadaMovimientoTomaUnaFotoPrevia()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Conectada(CarpetaNueva("camara"))
                      ' In live view mode 2, moving the rail alone triggers a preview. Five steps
                      ' give five motor bytes, and the photo counter stays at 1.
                      frmPrincipal.cfg.LiveViewModo = 2
                      Dim previa As String = Path.GetTempPath() & "MacroTmp" & frmPrincipal.numFotoPrevia & ".jpg"
                      f.UP05.Value = 5
                      Esperar(Function() f.nomFotoActual = previa)
                      Assert.Equal(5, BytesMotor().Length)
                      Assert.Equal(1, frmPrincipal.model.numFoto)
                  End Sub)
    End Sub

    <Fact>
    Public Sub VisorEnDirecto()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Conectada(CarpetaNueva("camara"))
                      ' Checking the button starts live view. Esperar waits for the first frame to
                      ' reach the picture box.
                      f.btLiveView.Checked = True
                      Esperar(Function() f.Imagen.Image IsNot Nothing)
                      Assert.True(f.LiveViewRunning)
                      ' Bit 2 of property 1280 is set while live view runs and cleared once it
                      ' stops.
                      Assert.Equal(2, ValorEnCamara(1280) And 2)
                      f.btLiveView.Checked = False
                      ' Unchecking stops live view synchronously: the running flag and the image
                      ' are cleared at once. Only the LVThread ends later, hence the Esperar
                      ' below.
                      Assert.False(f.LiveViewRunning)
                      Assert.Null(f.Imagen.Image)
                      Assert.Equal(0, ValorEnCamara(1280) And 2)
                      Esperar(Function() Not CType(Campo(f, "LVThread"), Threading.Thread).IsAlive)
                      ' Al desconectar con el visor en marcha, el visor para antes que la cámara
                      f.btLiveView.Checked = True
                      Esperar(Function() f.Imagen.Image IsNot Nothing)
                      ' Disconnecting with live view running must also uncheck the button and stop
                      ' the thread.
                      Llamar(f, "btConectarCamara_Click")
                      Assert.False(f.LiveViewRunning Or f.btLiveView.Checked)
                      Esperar(Function() Not CType(Campo(f, "LVThread"), Threading.Thread).IsAlive)
                  End Sub)
    End Sub

End Class

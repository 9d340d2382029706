Imports Macrofotografia

''' <summary>
''' The rail: step boxes, start and end, reset, step back and use values (jobs 8, 9 and 10).
''' </summary>
Public Class MotorTests

    <Theory>
    <InlineData(1, "0C|09")>
    <InlineData(2, "03|05")>
    <InlineData(3, "0F|08|0C|08")>
    <InlineData(4, "55 10 00 01 07 01 02 01 00 00 00 40 69")>
    Public Sub UnaCajaDePasosMueveElCarrilConElPatronDelMotor(ByVal tipoMotor As Integer, ByVal esperado As String)
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("motor"))
                      ' The engine type chooses the byte pattern. Types 1 to 3 log one byte per
                      ' step, while type 4 sends a single packet for the whole move.
                      frmPrincipal.cfg.EngineType = tipoMotor
                      f.UP01.Value = 2
                      Assert.Equal(esperado.Split("|"c), BytesMotor())
                      ' Two steps give a position of -2 × 1.8 / 360 = -0.01, shown as -0.0100000.
                      ' A positive box value moves the position negative.
                      Assert.Equal(Format(-2 * 1.8 / 360, "##,##0.0000000"), f.lbPosAct.Text)
                      Assert.True(f.btPosReset.Enabled)
                      Assert.True(f.LedVerde.Visible)
                      Assert.False(f.LedRojo.Visible)
                  End Sub)
    End Sub

    <Fact>
    Public Sub UnMovimientoStackShotQueNoLlegaDevuelveLaCaja()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("motor"))
                      frmPrincipal.cfg.EngineType = 4
                      ' The motor reports itself disconnected, so the StackShot move cannot
                      ' complete.
                      D2XX_Unit_NET.Desconectado = True
                      ' El reintento vuelve a abrir el motor y a comprobar la licencia; con dos
                      ' avisos (el reintento también falla) el carril sigue donde estaba
                      CerrarAlMostrar(f.frmLic)
                      Assert.Equal(2, ResponderMensajes(DialogResult.OK, Sub() f.UP01.Value = 2))
                      ' After the failed move the box returns to 0 and the position label stays at
                      ' zero.
                      Assert.Equal(0D, f.UP01.Value)
                      Assert.Equal(Format(0, "##,##0.0000000"), f.lbPosAct.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub LasCajasSumanSusPasosYUnRetrocesoInvierteElSentido()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("motor"))
                      f.UP10.Value = 1
                      f.UP05.Value = 1
                      ' The boxes add up: one step from UP10 and one from UP05 give two motor
                      ' bytes.
                      Assert.Equal(2, BytesMotor().Length)
                      f.UP05.Value = 0
                      ' De vuelta un paso: la fase avanza de nuevo (patrón {6,3,9,12})
                      Assert.Equal(New String() {"0C", "09", "0C"}, BytesMotor())
                      ' Two steps forward and one back leave a net one step, -0.0050000.
                      Assert.Equal(Format(-1 * 1.8 / 360, "##,##0.0000000"), f.lbPosAct.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub InicioFinIrYVolver()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("motor"))
                      Llamar(f, "btSetIni_Click")
                      Assert.True(f.btIrIni.Enabled)
                      f.UP01.Value = 3
                      Assert.True(f.btSetFin.Enabled)
                      Llamar(f, "btSetFin_Click")
                      Assert.Equal(f.lbPosAct.Text, f.lbPosFin.Text)
                      Assert.True(f.btIrFin.Enabled And f.btUsarValores.Enabled)
                      ' The log is cleared after setting the end, so the counts below cover only
                      ' the go-to moves.
                      File.Delete(D2XX_Unit_NET.FicheroLogMotor)

                      Llamar(f, "btIrIni_Click")
                      ' Going back to the start from three steps sends three bytes and returns
                      ' UP01 to 0.
                      Assert.Equal(3, BytesMotor().Length)
                      Assert.Equal(0D, f.UP01.Value)
                      Assert.Equal(Format(0, "##,##0.0000000"), f.lbPosAct.Text)

                      Llamar(f, "btIrFin_Click")
                      ' The log was not cleared in between, so three more bytes to the end make
                      ' six.
                      Assert.Equal(6, BytesMotor().Length)
                      Assert.Equal(3D, f.UP01.Value)
                      Assert.Equal(f.lbPosFin.Text, f.lbPosAct.Text)
                  End Sub)
    End Sub

    <Fact>
    Public Sub PonerACeroNoMueveElCarril()
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("motor"))
                      f.UP20.Value = 2
                      Llamar(f, "btSetIni_Click")
                      ' Resetting must write no motor byte; the log is cleared just before it so
                      ' that shows as an empty log.
                      File.Delete(D2XX_Unit_NET.FicheroLogMotor)
                      Llamar(f, "btPosReset_Click")
                      Assert.Empty(BytesMotor())
                      Assert.Equal(0D, f.UP20.Value)
                      ' The reset also zeroes the stored start and disables reset and go-to-start.
                      Assert.Equal("0.0000000", f.lbPosIni.Text)
                      Assert.False(f.btPosReset.Enabled Or f.btIrIni.Enabled)
                      ' El siguiente paso cuenta desde la nueva posición cero
                      f.UP01.Value = 1
                      Assert.Single(BytesMotor())
                  End Sub)
    End Sub

    <Theory>
    <InlineData(1, "06|0C|09|03")>
    <InlineData(4, "55 10 00 01 07 01 02 01 00 00 40 40 69")>
    Public Sub AtrasDevuelveLosPasosContados(ByVal tipoMotor As Integer, ByVal esperado As String)
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("motor"))
                      frmPrincipal.cfg.EngineType = tipoMotor
                      f.edPasos.Text = "00000003"
                      ' The button is enabled by hand because btAtras_Click is called directly
                      ' with a preset count of three steps.
                      f.btAtras.Enabled = True
                      Llamar(f, "btAtras_Click")
                      Assert.Equal(esperado.Split("|"c), BytesMotor())
                      ' After stepping back, the count is reset to zero and the button is
                      ' disabled.
                      Assert.Equal("00000000", f.edPasos.Text)
                      Assert.False(f.btAtras.Enabled)
                  End Sub)
    End Sub

    ''' <summary>
    ''' An end after the start, one before it and one on it.
    ''' </summary>
    <Theory>
    <InlineData(-1, 10)>
    <InlineData(1, 10)>
    <InlineData(0, 0)>
    Public Sub UsarValoresRepartePasosEntreFotogramas(ByVal sentido As Integer, ByVal indice As Integer)
        EnVentana(Sub()
                      Dim f As frmPrincipal = Principal(CarpetaNueva("motor"))
                      Llamar(f, "btSetIni_Click")
                      ' Start at 0 and an end 101 steps away, in either direction, or no move at
                      ' all when sentido is 0.
                      f.UP100.Value = 100 * sentido
                      f.UP01.Value = sentido
                      Llamar(f, "btSetFin_Click")
                      ' Returns to the start before btUsarValores_Click is called.
                      Llamar(f, "btIrIni_Click")
                      f.edFotogramas.Text = "10"
                      Llamar(f, "btUsarValores_Click")
                      ' 101 pasos en 10 fotogramas: 11 pasos por fotograma (1.8 × 11 = 19.8 grados);
                      ' sin recorrido, el paso más pequeño
                      Assert.Equal(indice, f.listaGrados.SelectedIndex)
                      ' Item k of listaGrados is 1.8 × (k + 1) degrees, compared to six decimals.
                      ' Index 10 is 19.8, and index 0 is 1.8.
                      Assert.Equal(1.8 * (indice + 1), CDbl(f.listaGrados.SelectedItem), 6)
                      ' The frame count typed in is kept unchanged.
                      Assert.Equal("10", f.edFotogramas.Text)
                  End Sub)
    End Sub

End Class

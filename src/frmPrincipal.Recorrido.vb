' Runs the capture tabs of the main form. It moves the motor to stored start and end positions,
' works out per-frame and total displacement for multi-image capture, cancels a run and steps the
' motor back. The position buttons share the Busy guard, dbPosAnt and the UP spin boxes, whose
' negated sum is read as the current position. Cancel and reverse are linked through edPasos and
' mIndice: cancel enables btAtras when edPasos holds a nonzero step count, and btAtras replays
' that many steps backwards from the phase held in mIndice.
Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form
    Implements Observer

#Region "Objetos"
    '  ========================================================================
    '  Objetos utilizados
    '  ========================================================================
    '**********************
    '**********************
#End Region

#Region "Pestaña captura"
    '  ========================================================================
    '  Control de la pestaña "captura" 
    '  ========================================================================
    Private Sub btIrIni_Click(sender As System.Object, e As System.EventArgs) Handles btIrIni.Click
        Dim returnMsg As Integer = OK, TotalImp As Double = 0
        ' Busy stops another position click from starting a second move until this handler has
        ' finished.
        If Busy Then Return Else Busy = True
        ' The spin boxes are read as the current position with the sign flipped, so values summing
        ' to 3 give TotalImp = -3.
        TotalImp = -UP01.Value - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
        ' Example with TotalImp = -3: a start of -5 moves back by dbPosAnt - dbPosIni, a start of
        ' 0 moves forward by 0 - (-3) = 3, and an equal start sends no move.
        If dbPosIni < TotalImp Then
            returnMsg = MoverMotor((dbPosAnt - dbPosIni), movRetrocede)
        ElseIf dbPosIni > TotalImp Then
            returnMsg = MoverMotor((dbPosIni - TotalImp), movAvanza)
        End If
        ' Also true when no move was needed, because returnMsg starts at OK; the spin boxes and
        ' dbPosAnt are updated only in this case.
        If returnMsg = OK Then
            UP01.Value = UP01Ini
            UP05.Value = UP05Ini
            UP10.Value = UP10Ini
            UP20.Value = UP20Ini
            UP50.Value = UP50Ini
            UP100.Value = UP100Ini
            UP200.Value = UP200Ini
            UP500.Value = UP500Ini
            dbPosAnt = dbPosIni
        End If
        ' The shown position is recalculated even when the move failed and the spin boxes kept
        ' their old values.
        CalculaPosicionActual()
        Busy = False
    End Sub

    Private Sub btIrFin_Click(sender As System.Object, e As System.EventArgs) Handles btIrFin.Click
        ' Same as btIrIni_Click, but it uses the stored end position and the Fin spin-box values.
        Dim returnMsg As Integer = OK, TotalImp As Double = 0
        If Busy Then Return Else Busy = True
        TotalImp = -UP01.Value - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
        If dbPosFin < TotalImp Then
            returnMsg = MoverMotor((dbPosAnt - dbPosFin), movRetrocede)
        ElseIf dbPosFin > TotalImp Then
            returnMsg = MoverMotor((dbPosFin - TotalImp), movAvanza)
        End If
        If returnMsg = OK Then
            UP01.Value = UP01Fin
            UP05.Value = UP05Fin
            UP10.Value = UP10Fin
            UP20.Value = UP20Fin
            UP50.Value = UP50Fin
            UP100.Value = UP100Fin
            UP200.Value = UP200Fin
            UP500.Value = UP500Fin
            dbPosAnt = dbPosFin
        End If
        CalculaPosicionActual()
        Busy = False
    End Sub

#End Region

#Region "Pestaña captura de varias imágenes"
    '  ========================================================================
    '  Control de la pestaña "captura de varias imágenes" 
    '  ========================================================================
    Private Sub listaGrados_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles listaGrados.SelectedIndexChanged
        visualizaDesplazamientos()
    End Sub

    Private Sub btAntihorario_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles btAntihorario.CheckedChanged
        visualizaDesplazamientos()
    End Sub

    Private Sub edFotogramas_ValueChanged(sender As System.Object, e As System.EventArgs) Handles edFotogramas.ValueChanged
        ' The progress label goes back to zero frames whenever the frame count changes.
        lbTotal.Text = "0/" & Me.edFotogramas.Text & " " & RM.GetString("String04")
        visualizaDesplazamientos()
    End Sub

    ''' <summary>
    ''' MouseUp and KeyUp run the same update as ValueChanged, so clicking or typing refreshes the
    ''' label and displacement from the control's current Text.
    ''' </summary>
    Private Sub edFotogramas_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles edFotogramas.MouseUp
        lbTotal.Text = "0/" & Me.edFotogramas.Text & " " & RM.GetString("String04")
        visualizaDesplazamientos()
    End Sub

    Private Sub edFotogramas_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles edFotogramas.KeyUp
        lbTotal.Text = "0/" & Me.edFotogramas.Text & " " & RM.GetString("String04")
        visualizaDesplazamientos()
    End Sub

    Public Sub visualizaDesplazamientos()
        Dim dbRecorrido As Double = 0
        Try
            '  =========================================================================================
            '  visualizamos cantidad de desplazamiento
            '  Formula para el desplazamiento (diente a diente al redondear, si el desplazamiento es menor de 99 milimetros con un engranaje de 3mm de recorrido obtenemos un error menor de 1mm)
            '  Recorrido varilla = el recorrido de la varilla (Mercurio 22mm, Venus 12mm, Tierra 5mm...)
            '  Dientes rueda = los dientes que tiene la rueda mayor de la transmisión
            '  =========================================================================================
            If (Not frmConfiguracion.edRecorridoVarilla.Text = "" And Not frmConfiguracion.edDientesRueda.Text = "") And listaGrados.SelectedItem <> 0 Then
                ' This runs only when both configuration fields are filled and the selected angle
                ' is nonzero; otherwise the displacement fields keep their earlier values.
                ' Example: rod travel 5 and 50 teeth give 0.1 per wheel turn; at 90 degrees that
                ' is 0.1 / 360 * 90 = 0.025 per frame, and 10 frames give 0.25 in total.
                dbRecorrido = ((Convert.ToDouble(frmConfiguracion.edRecorridoVarilla.Text) / Convert.ToDouble(frmConfiguracion.edDientesRueda.Text)) / 360.0 * listaGrados.SelectedItem)
                edDesplazamiento.Text = Format(dbRecorrido, "##,##0.0000000")
                lbDespMin.Text = edDesplazamiento.Text
                edDesplazamientoTotal.Text = Format(Convert.ToInt32(edFotogramas.Text) * dbRecorrido, "##,##0.0000000")
                lbDespMax.Text = edDesplazamientoTotal.Text
            End If
            ' The frame slider is reset to span 1 to the frame count. If any Convert call fails,
            ' the exception is caught silently and the remaining steps do not run.
            lbDespAct.Text = "0.0"
            DespFotograma.Minimum = 1
            DespFotograma.Maximum = Convert.ToInt32(edFotogramas.Text)
            DespFotograma.Value = DespFotograma.Minimum
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Cancelar proceso"
    '  ========================================================================
    '  Abandonar proceso 
    '  ========================================================================
    Private Sub btCancelar_Click(sender As System.Object, e As System.EventArgs) Handles btCancelar.Click
        Dim msg As String
        ' Disabling the button lets a run be cancelled only once.
        btCancelar.Enabled = False
        ' mCancelar is a form-level flag that cancel sets to True.
        mCancelar = True
        lbTotal.Text = "0/" & Me.edFotogramas.Text & " " & RM.GetString("String04")
        ' Refresh repaints the label at once, before the modal message box blocks the UI thread.
        lbTotal.Refresh()
        ' edPasos holds the step count, and only a nonzero count enables stepping back.
        If CInt(Me.edPasos.Text) > 0 Then
            btAtras.Enabled = True
        End If
        MessageBox.Show(RM.GetString("String11"))

        ' The licence is checked again here. Any reply other than the exact literal opens the
        ' licence dialog modally and then closes this form.
        msg = Lic.VerificaLicencia(cfg.mLicencia, cfg.NumSerie)
        If msg <> "Licencia correcta" Then
            frmLic.ShowDialog()
            Me.Close()
        Else
        End If
    End Sub

    Public Sub Pausa(ByVal dblSecs As Double)
        Dim dPauseTime As Double
        ' Seconds become milliseconds, so 1.5 becomes 1500.
        dPauseTime = dblSecs * 1000 'seg a ms
        D2XX_Unit_NET.Sleep(dPauseTime)
    End Sub

    Public Sub PausaMS(ByVal dblMs As Double)
        Dim sw As New Stopwatch()
        Dim dPauseTime As Double
        dPauseTime = dblMs
        ' The loop checks every 10 ms or so, so the wait ends at the first check after dblMs.
        ' DoEvents keeps the form responsive, so other handlers such as cancel can run during the
        ' wait.
        sw.Start()
        While sw.ElapsedMilliseconds < dPauseTime
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
            Threading.Thread.Sleep(10)
            Application.DoEvents()
            Application.DoEvents()
            Application.DoEvents()
        End While
        sw.Stop()
    End Sub

    Private Sub btAtras_Click(sender As System.Object, e As System.EventArgs) Handles btAtras.Click
        Dim AngIndex As Integer = 1, mPasos As Integer
        ' Each table lists the output patterns for one motor type's phase cycle. mVueltas is the
        ' cycle length: 4, or 2 for type 3, whose table has two entries.
        Dim SM_Pasos() As Integer = {3, 6, 12, 9}
        Dim SM_PasosInv() As Integer = {6, 3, 9, 12}
        Dim W1_3529_Pasos() As Integer = {10, 12, 05, 03}
        Dim JK42HM48_Pasos() As Integer = {12, 15}
        Dim MTR32_Pasos() As Integer = {6, 7}
        Dim mVueltas As Integer = 4

        If cfg.EngineType = 3 Then mVueltas = 2
        mPasos = edPasos.Text
        Try
            If cfg.EngineType = frmCompartido.StackShotModel.StackShot Then
                ' StackShot moves the whole count in one call and then resets the counter to zero.
                StackShot_Move(mPasos, movRetrocede)
                edPasos.Text = Format(0, "00000000")
                edPasos.Refresh()
            Else
                ' The loop counts from mPasos down to 0 inclusive, so it sends mPasos + 1
                ' patterns; a count of 3 gives 4 pulses.
                For i As Integer = mPasos To 0 Step -1
                    If cfg.EngineType = 1 Then  '  SM
                        ' mIndice is a 1-based phase index shared with forward stepping, so the
                        ' reverse run continues from the last phase used.
                        outUSBDirecto(SM_PasosInv(mIndice - 1))
                    ElseIf cfg.EngineType = 2 Then '  28BYJ-48
                        outUSBDirecto(W1_3529_Pasos(mIndice - 1))
                    ElseIf cfg.EngineType = 3 Then
                        outUSBDirecto(JK42HM48_Pasos(mIndice - 1))
                        ' For type 3, the value 8 is also sent after each phase pattern.
                        outUSBDirecto(8)
                    End If
                    mIndice -= 1
                    ' Example: with mIndice = 1 the code writes table[0], the index drops to 0 and
                    ' wraps to 4, or to 2 for type 3.
                    If mIndice <= 0 Then mIndice = mVueltas
                    edPasos.Text = Format(i, "00000000")
                    edPasos.Refresh()
                Next
            End If
            ' The button is disabled only after a successful reverse; after an exception it stays
            ' enabled.
            Me.btAtras.Enabled = False
        Catch ex As Exception
            MessageBox.Show(RM.GetString("String08") & " " & ex.Message & ". " & ex.ToString)
        End Try

    End Sub

#End Region

End Class

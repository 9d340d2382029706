Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Management
Imports System.Threading
Imports Microsoft.VisualBasic.DateAndTime

Partial Public Class frmPrincipal
    Inherits Form
    Implements Observer

    ''' <summary>
    ''' Handles a change of UP05: moves the rail to the new summed position, or puts UP05 back when
    ''' the move fails.
    ''' </summary>
    Private Sub UP05_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UP05.ValueChanged
        Dim PosicionActual As Double = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
        Dim result As Integer

        ' Busy is set while btPosReset_Click zeroes the eight controls. Each of those assignments
        ' raises this event, and without this exit each one would move the motor and change
        ' btSetFin.
        If Busy Then Exit Sub

        ' The end point can be set only after a start point exists (btSetIni_Click enables
        ' btIrIni) and while the position differs from it.
        If PosicionActual <> dbPosIni And btIrIni.Enabled Then
            btSetFin.Enabled = True
        Else
            btSetFin.Enabled = False
        End If

        result = CalculaPosicionActual()
        If result = OK Then
            UP05Ant = UP05.Value 'Actualiza la posición del UP
            ' The preview shot is requested only after a successful move, 250 ms after it returns.
            PausaMS(250)
            If cfg.LiveViewModo = 2 And Not LiveViewRunning Then
                'Tomar foto previa
                bFotoPrevia = True
                controller.actionPerformed("takepicture", IIf(Me.btBloqueoEspejo.Checked, 3, 0))
            End If

        Else
            ' Assigning Value raises ValueChanged again for this control. With the other controls
            ' unchanged, the nested call finds the sum back at dbPosAnt and sends no steps.
            UP05.Value = UP05Ant 'Si el usuario visualiza que no hay movimiento, restaura el valor anterior
            PosicionActual = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
            If PosicionActual <> dbPosIni And btIrIni.Enabled Then
                btSetFin.Enabled = True
            Else
                btSetFin.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps as UP05_ValueChanged, for UP10.
    ''' </summary>
    Private Sub UP10_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UP10.ValueChanged
        Dim PosicionActual As Double = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
        Dim result As Integer

        If Busy Then Exit Sub

        If PosicionActual <> dbPosIni And btIrIni.Enabled Then
            btSetFin.Enabled = True
        Else
            btSetFin.Enabled = False
        End If

        result = CalculaPosicionActual()
        If result = OK Then
            UP10Ant = UP10.Value    'Actualiza la posición del UP
            PausaMS(250)
            If cfg.LiveViewModo = 2 And Not LiveViewRunning Then
                'Tomar foto previa
                bFotoPrevia = True
                controller.actionPerformed("takepicture", IIf(Me.btBloqueoEspejo.Checked, 3, 0))
            End If

        Else
            UP10.Value = UP10Ant   'Si el usuario visualiza que no hay movimiento, restaura el valor anterior
            PosicionActual = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
            If PosicionActual <> dbPosIni And btIrIni.Enabled Then
                btSetFin.Enabled = True
            Else
                btSetFin.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same steps as UP05_ValueChanged, for UP20.
    ''' </summary>
    Private Sub UP20_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UP20.ValueChanged
        Dim PosicionActual As Double = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
        Dim result As Integer

        If Busy Then Exit Sub

        If PosicionActual <> dbPosIni And btIrIni.Enabled Then
            btSetFin.Enabled = True
        Else
            btSetFin.Enabled = False
        End If

        result = CalculaPosicionActual()
        If result = OK Then
            UP20Ant = UP20.Value    'Actualiza la posición del UP
            PausaMS(250)
            If cfg.LiveViewModo = 2 And Not LiveViewRunning Then
                'Tomar foto previa
                bFotoPrevia = True
                controller.actionPerformed("takepicture", IIf(Me.btBloqueoEspejo.Checked, 3, 0))
            End If

        Else
            UP20.Value = UP20Ant   'Si el usuario visualiza que no hay movimiento, restaura el valor anterior
            PosicionActual = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
            If PosicionActual <> dbPosIni And btIrIni.Enabled Then
                btSetFin.Enabled = True
            Else
                btSetFin.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same steps as UP05_ValueChanged, for UP50.
    ''' </summary>
    Private Sub UP50_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UP50.ValueChanged
        Dim PosicionActual As Double = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
        Dim result As Integer

        If Busy Then Exit Sub

        If PosicionActual <> dbPosIni And btIrIni.Enabled Then
            btSetFin.Enabled = True
        Else
            btSetFin.Enabled = False
        End If

        result = CalculaPosicionActual()
        If result = OK Then
            UP50Ant = UP50.Value    'Actualiza la posición del UP
            PausaMS(250)
            If cfg.LiveViewModo = 2 And Not LiveViewRunning Then
                'Tomar foto previa
                bFotoPrevia = True
                controller.actionPerformed("takepicture", IIf(Me.btBloqueoEspejo.Checked, 3, 0))
            End If

        Else
            UP50.Value = UP50Ant   'Si el usuario visualiza que no hay movimiento, restaura el valor anterior
            PosicionActual = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
            If PosicionActual <> dbPosIni And btIrIni.Enabled Then
                btSetFin.Enabled = True
            Else
                btSetFin.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same steps as UP05_ValueChanged, for UP100.
    ''' </summary>
    Private Sub UP100_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UP100.ValueChanged
        Dim PosicionActual As Double = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
        Dim result As Integer

        If Busy Then Exit Sub

        If PosicionActual <> dbPosIni And btIrIni.Enabled Then
            btSetFin.Enabled = True
        Else
            btSetFin.Enabled = False
        End If

        result = CalculaPosicionActual()
        If result = OK Then
            UP100Ant = UP100.Value    'Actualiza la posición del UP
            PausaMS(250)
            If cfg.LiveViewModo = 2 And Not LiveViewRunning Then
                'Tomar foto previa
                bFotoPrevia = True
                controller.actionPerformed("takepicture", IIf(Me.btBloqueoEspejo.Checked, 3, 0))
            End If

        Else
            UP100.Value = UP100Ant   'Si el usuario visualiza que no hay movimiento, restaura el valor anterior
            PosicionActual = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
            If PosicionActual <> dbPosIni And btIrIni.Enabled Then
                btSetFin.Enabled = True
            Else
                btSetFin.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same steps as UP05_ValueChanged, for UP200.
    ''' </summary>
    Private Sub UP200_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UP200.ValueChanged
        Dim PosicionActual As Double = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
        Dim result As Integer

        If Busy Then Exit Sub

        If PosicionActual <> dbPosIni And btIrIni.Enabled Then
            btSetFin.Enabled = True
        Else
            btSetFin.Enabled = False
        End If

        result = CalculaPosicionActual()
        If result = OK Then
            UP200Ant = UP200.Value    'Actualiza la posición del UP
            PausaMS(250)
            If cfg.LiveViewModo = 2 And Not LiveViewRunning Then
                'Tomar foto previa
                bFotoPrevia = True
                controller.actionPerformed("takepicture", IIf(Me.btBloqueoEspejo.Checked, 3, 0))
            End If

        Else
            UP200.Value = UP200Ant   'Si el usuario visualiza que no hay movimiento, restaura el valor anterior
            PosicionActual = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
            If PosicionActual <> dbPosIni And btIrIni.Enabled Then
                btSetFin.Enabled = True
            Else
                btSetFin.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same steps as UP05_ValueChanged, for UP500.
    ''' </summary>
    Private Sub UP500_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UP500.ValueChanged
        Dim PosicionActual As Double = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
        Dim result As Integer

        If Busy Then Exit Sub
        If PosicionActual <> dbPosIni And btIrIni.Enabled Then
            btSetFin.Enabled = True
        Else
            btSetFin.Enabled = False
        End If

        result = CalculaPosicionActual()
        If result = OK Then
            PausaMS(250)
            UP500Ant = UP500.Value   'Actualiza la posición del UP
            If cfg.LiveViewModo = 2 And Not LiveViewRunning Then
                'Tomar foto previa
                bFotoPrevia = True
                controller.actionPerformed("takepicture", IIf(Me.btBloqueoEspejo.Checked, 3, 0))
            End If

        Else
            UP500.Value = UP500Ant   'Si el usuario visualiza que no hay movimiento, restaura el valor anterior
            PosicionActual = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
            If PosicionActual <> dbPosIni And btIrIni.Enabled Then
                btSetFin.Enabled = True
            Else
                btSetFin.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Refreshes the labels, then sends the motor the difference between the control sum and
    ''' dbPosAnt. Returns the result of MoverMotor, or OK when nothing moves.
    ''' </summary>
    Private Function CalculaPosicionActual()
        Dim PasoRad As Double = 0
        Dim PasoPos As Double = 0
        Dim PasoNeg As Double = 0
        Dim PosicionActual As Double
        Dim result As Integer = OK

        ' Scale from steps to displayed units. Example: PasosHusillo 400, DientesRueda 20 and a
        ' first listaGrados item of 1.8 give 400 / 20 / 360 * 1.8 = 0.1 per step. An empty
        ' listaGrados throws here; a DientesRueda of 0 gives Infinity instead of an exception.
        PasoRad = Convert.ToDouble(cfg.PasosHusillo) / Convert.ToDouble(cfg.DientesRueda) / 360.0 * Me.listaGrados.Items.Item(0)

        ' Every control adds to the position with a minus sign, so UP01 = 3 and UP10 = 20 give -23
        ' steps, shown as -2.3 with the scale above.
        PosicionActual = (UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value) * PasoRad
        ' btPosReset is only ever enabled here; btPosReset_Click disables it.
        If PosicionActual <> 0 Then     'si la diferencia es 0, no permitas el ajuste de 0 pasos
            btPosReset.Enabled = True
        End If

        Me.lbPosAct.Text = Format(PosicionActual, "##,##0.0000000")
        ' Once an end point above 0 is stored, the label shows end minus start; otherwise it shows
        ' current minus start, both scaled.
        If dbPosFin > 0 Then
            Me.lbPosActDiff.Text = Format((dbPosFin - dbPosIni) * PasoRad, "##,##0.0000000")
        Else
            Me.lbPosActDiff.Text = Format(PosicionActual - (dbPosIni * PasoRad), "##,##0.0000000")
        End If

        ' While Busy only the labels are refreshed; no steps are sent and dbPosAnt stays as it is.
        If Busy Then Return OK          'si no existe arduino salte esta parte

        PosicionActual = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value
        ' Direction comes from comparing the sum with dbPosAnt, not from which control changed.
        ' Equal positions send nothing and keep result at OK.
        If PosicionActual < dbPosAnt Then
            result = MoverMotor(dbPosAnt - PosicionActual, movRetrocede)

        ElseIf PosicionActual > dbPosAnt Then
            result = MoverMotor(PosicionActual - dbPosAnt, movAvanza)
        End If
        ' dbPosAnt changes only after a successful move, so after a failure the next call measures
        ' from the last position actually reached.
        If result = OK Then dbPosAnt = UP01.Value * (-1) - UP05.Value - UP10.Value - UP20.Value - UP50.Value - UP100.Value - UP200.Value - UP500.Value


        CalculaPosicionActual = result

    End Function

    ''' <summary>
    ''' Moves Pasos steps in direction Sentido. Returns OK on success, or NOTOK when a write throws.
    ''' </summary>
    Private Function MoverMotor(ByVal Pasos As Integer, ByVal Sentido As Integer)
        Dim Numpasos As Integer
        'Para el motor con 4 cables
        Dim Secuencia1() As Integer = {3, 6, 12, 9}
        Dim Secuencia2() As Integer = {6, 3, 9, 12}

        'Para el motor de 6 cables
        Dim Secuencia1p1() As Integer = {10, 12, 5, 3}
        Dim Secuencia1p2() As Integer = {12, 15}
        Dim Secuencia2p1() As Integer = {6, 7}

        Dim I As Integer

        If Not USBOpen Then
            ' A return of NOTOK from abrirUSB closes the form, and End stops the process at once, so
            ' the caller never gets a result.
            If abrirUSB() = NOTOK Then
                Me.Close()
                End
            End If
            Log("Abierto USB")
        End If

        ' StackShot moves go out as one command and skip the stepping loop, so mIndice is left
        ' untouched. This path returns what StackShot_Move returns.
        If cfg.EngineType = frmCompartido.StackShotModel.StackShot Then
            Return StackShot_Move(Pasos, Sentido)
        End If

        Try

            Numpasos = 4
            ' With EngineType 3, mIndice cycles over 1..2, matching the two-entry Secuencia1p2 and
            ' Secuencia2p1.
            If cfg.EngineType = 3 Then Numpasos = 2                    'Si es S9 solo hay 2 secuencias de pasos
            ' Disabling the controls keeps the user from changing them while Application.DoEvents
            ' pumps messages during the move. Finally re-enables them even when Catch returns NOTOK.
            Me.UP01.Enabled = False
            Me.UP05.Enabled = False
            Me.UP10.Enabled = False
            Me.UP20.Enabled = False
            Me.UP50.Enabled = False
            Me.UP100.Enabled = False
            Me.UP200.Enabled = False
            Me.UP500.Enabled = False
            Me.LedVerde.Hide()
            Me.LedRojo.Show()
            Me.LedVerde.Refresh()
            Application.DoEvents()

            ' mIndice is a field, so the coil phase carries over between calls and each move
            ' resumes from the pattern the motor was left in. It runs 1..Numpasos: movRetrocede
            ' counts down and wraps to Numpasos, any other direction counts up and wraps to 1.
            For I = 1 To Pasos
                If Sentido = movRetrocede Then
                    mIndice -= 1
                    If mIndice <= 0 Then
                        mIndice = Numpasos

                    End If

                Else
                    mIndice += 1
                    If mIndice > Numpasos Then
                        mIndice = 1

                    End If

                End If

                If cfg.EngineType = 1 Then                          'UP autónomo con motor de 4 pasos
                    ' Each write sleeps 20 ms, so a move takes at least 20 ms per step. For
                    ' example, 500 steps take 10 s here, and 20 s with EngineType 3, which writes
                    ' twice per step.
                    Call outUSBDirecto(Secuencia2(mIndice - 1))

                ElseIf cfg.EngineType = 2 Then                      'StackShot-UP con motor de 6 pasos
                    Call outUSBDirecto(Secuencia1p1(mIndice - 1))
                ElseIf cfg.EngineType = 3 Then                      'Lumixshot con S9 (Todo se realiza a través de un pin en el puerto serie)
                    If Sentido = movRetrocede Then
                        Call outUSBDirecto(Secuencia1p2(mIndice - 1))
                        Call outUSBDirecto(8)

                    Else
                        Call outUSBDirecto(Secuencia2p1(mIndice - 1))
                        Call outUSBDirecto(2)

                    End If

                End If
            Next

        Catch ex As Exception
            MessageBox.Show(RM.GetString("String08") & " " & ex.Message & ". " & ex.ToString)
            Return NOTOK

        Finally
            Me.UP01.Enabled = True
            Me.UP05.Enabled = True
            Me.UP10.Enabled = True
            Me.UP20.Enabled = True
            Me.UP50.Enabled = True
            Me.UP100.Enabled = True
            Me.UP200.Enabled = True
            Me.UP500.Enabled = True

            Me.LedRojo.Hide()
            Me.LedVerde.Show()
            Application.DoEvents()

        End Try


        Return OK
    End Function

    Private Sub outUSB(ByVal valor As Short)
        Dim valorbinario As Byte = valor
        Dim BytesEscritos As Integer

        If Not USBOpen Then
            If abrirUSB() = NOTOK Then
                Me.Close()
                End
            End If
            Log("Abierto USB")
        End If

        ' Len of a Byte is 1, so exactly one byte is written, then 20 ms pass before the next
        ' write.
        FT_Write_Bytes(FT_Handle, valorbinario, Len(valorbinario), BytesEscritos)
        Thread.Sleep(20)

    End Sub

    Private Sub outUSBDirecto(ByVal valor As Short)
        Dim valorbinario As Byte = valor
        Dim BytesEscritos As Integer

        If Not USBOpen Then
            If abrirUSB() = NOTOK Then
                Me.Close()
                End
            End If
            Log("Abierto USB")
        End If

        ' Writes one byte and waits 20 ms. Every value MoverMotor sends through here fits in a
        ' byte.
        FT_Write_Bytes(FT_Handle, valorbinario, Len(valorbinario), BytesEscritos)
        Thread.Sleep(20)

    End Sub

    ''' <summary>
    ''' Sends one 13-byte move command; returns NOTOK when an exception is thrown or the write stays
    ''' short after one retry.
    ''' </summary>
    Private Function StackShot_Move(ByVal Pasos As Integer, ByVal Sentido As Integer)
        Dim BytesEscritos As Integer
        Dim bytes() As Byte
        Dim totalbytes As Integer
        Dim auxBytes() As Byte
        Dim auxSingle As Single

        Try
            If Not USBOpen Then
                If abrirUSB() = NOTOK Then
                    Me.Close()
                    End
                End If
                Log("Abierto USB")
            End If

            Me.UP01.Enabled = False
            Me.UP05.Enabled = False
            Me.UP10.Enabled = False
            Me.UP20.Enabled = False
            Me.UP50.Enabled = False
            Me.UP100.Enabled = False
            Me.UP200.Enabled = False
            Me.UP500.Enabled = False

            Me.LedVerde.Hide()
            Me.LedRojo.Show()
            Me.LedVerde.Refresh()
            Application.DoEvents()

            ' bytes has 14 slots (0..13), but only the first 13 are sent.
            ReDim bytes(13)
            ReDim auxBytes(4)
            ' The step count travels as a 4-byte Single in the machine's byte order, little-endian
            ' on Windows x86/x64. For example, 100 steps give 00 00 C8 42.
            auxSingle = Convert.ToSingle(Pasos)
            auxBytes = BitConverter.GetBytes(auxSingle)

            bytes(0) = &H55     '<Header(1)> = &H55                     'N.B Encabezado es siempre 55
            bytes(1) = &H10     '<Type(1)> = &H10
            bytes(2) = &H0      '<Command_Data_Length(1)> = 0 
            bytes(3) = &H1      '<Numbytes(1)>1
            bytes(4) = &H7      '<Motor(1)>7
            ' movAvanza gives 0 and movRetrocede gives 1.
            bytes(5) = Sentido - 1   '<Direction(1)>0 = forward; 1 = backward
            bytes(6) = &H2      '<Rate(1)>Traverse rate 1 to 5 (0x01 to 0x05)
            bytes(7) = &H1      '<Delay_type(1)>: 0=dont use; 1=number of increments (Direction value not used) 
            '4 byte Delay (bidirectional) OR   4 byte Num of Micrometers       Little-endian
            bytes(8) = auxBytes(0)
            bytes(9) = auxBytes(1)
            bytes(10) = auxBytes(2)
            bytes(11) = auxBytes(3)
            bytes(12) = &H69     '<Checksum(1)> = (multiples of 0x55 all bytes XORed
            totalbytes = 13
            BytesEscritos = 0

            D2XX_Unit_NET.Set_USB_Device_Timeouts(1000, 1000)

            Call FT_Write_Bytes(FT_Handle, bytes(0), totalbytes, BytesEscritos)

            ' One retry after reopening the device and a 200 ms pause. A second short write shows
            ' a message and returns NOTOK, as the rail did not move.
            If totalbytes <> BytesEscritos Then
                MessageBox.Show(RM.GetString("String09"))
                Call cerrarUSB()
                Call abrirUSB()
                Call PausaMS(200)
                Call FT_Write_Bytes(FT_Handle, bytes(0), totalbytes, BytesEscritos)
                If totalbytes <> BytesEscritos Then
                    MessageBox.Show(RM.GetString("String10"))
                    Return NOTOK
                End If

            End If

            System.Threading.Thread.Sleep(10)

        Catch ex As Exception
            MessageBox.Show(RM.GetString("String08") & " " & ex.Message & ". " & ex.ToString)
            Return NOTOK

        Finally
            Me.UP01.Enabled = True
            Me.UP05.Enabled = True
            Me.UP10.Enabled = True
            Me.UP20.Enabled = True
            Me.UP50.Enabled = True
            Me.UP100.Enabled = True
            Me.UP200.Enabled = True
            Me.UP500.Enabled = True

            Me.LedRojo.Hide()
            Me.LedVerde.Show()
            Application.DoEvents()
        End Try

        Return OK

    End Function

    Private Sub btPosReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btPosReset.Click
        Busy = True

        'Inicializamos todas las variables destinadas a controlar los ups
        Me.UP01.Value = 0
        Me.UP05.Value = 0
        Me.UP10.Value = 0
        Me.UP20.Value = 0
        Me.UP50.Value = 0
        Me.UP100.Value = 0
        Me.UP200.Value = 0
        Me.UP500.Value = 0
        UP01Ini = 0
        UP05Ini = 0
        UP10Ini = 0
        UP20Ini = 0
        UP50Ini = 0
        UP100Ini = 0
        UP200Ini = 0
        UP500Ini = 0
        UP01Fin = 0
        UP05Fin = 0
        UP10Fin = 0
        UP20Fin = 0
        UP50Fin = 0
        UP100Fin = 0
        UP200Fin = 0
        UP500Fin = 0
        UP01Ant = 0
        UP05Ant = 0
        UP10Ant = 0
        UP20Ant = 0
        UP50Ant = 0
        UP100Ant = 0
        UP200Ant = 0
        UP500Ant = 0
        dbPosIni = 0
        dbPosFin = 0
        dbPosAnt = 0

        Me.lbPosIni.Text = "0.0000000"
        Me.lbPosFin.Text = "0.0000000"
        Me.lbPosActDiff.Text = "0.0000000"
        Me.btIrIni.Enabled = False
        Me.btIrFin.Enabled = False
        Me.btSetFin.Enabled = False
        Me.btPosReset.Enabled = False
        Me.btUsarValores.Enabled = False
        ' With Busy set, this call only redraws the labels at zero. dbPosAnt is 0 too, so the
        ' rail's present spot becomes the new zero without moving the motor, and a zero position
        ' leaves btPosReset disabled.
        CalculaPosicionActual()

        Busy = False
    End Sub

    Private Sub btSetIni_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSetIni.Click
        UP01Ini = UP01.Value
        UP05Ini = UP05.Value
        UP10Ini = UP10.Value
        UP20Ini = UP20.Value
        UP50Ini = UP50.Value
        UP100Ini = UP100.Value
        UP200Ini = UP200.Value
        UP500Ini = UP500.Value

        ' dbPosIni is kept in steps with the same signed sum as the current position, while
        ' lbPosIni copies the scaled text.
        dbPosIni = UP01Ini * (-1) - UP05Ini - UP10Ini - UP20Ini - UP50Ini - UP100Ini - UP200Ini - UP500Ini
        Me.lbPosIni.Text = Me.lbPosAct.Text
        ' Refreshes lbPosActDiff; no steps are sent when the position already equals dbPosAnt.
        CalculaPosicionActual()

        Me.btIrIni.Enabled = True
    End Sub


    Private Sub btSetFin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btSetFin.Click
        UP01Fin = UP01.Value
        UP05Fin = UP05.Value
        UP10Fin = UP10.Value
        UP20Fin = UP20.Value
        UP50Fin = UP50.Value
        UP100Fin = UP100.Value
        UP200Fin = UP200.Value
        UP500Fin = UP500.Value

        dbPosFin = UP01Fin * (-1) - UP05Fin - UP10Fin - UP20Fin - UP50Fin - UP100Fin - UP200Fin - UP500Fin
        Me.lbPosFin.Text = Me.lbPosAct.Text
        CalculaPosicionActual()

        Me.btIrFin.Enabled = True
        Me.btUsarValores.Enabled = True
    End Sub


End Class

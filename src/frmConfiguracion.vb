''' <summary>
''' Edits the settings held in frmPrincipal.cfg. Load reads them with LeerConfiguracion and copies
''' each value into a control, and FormClosed copies the controls back and calls
''' GuardarConfiguracion, so closing the form by any route saves it. Several choices are stored as
''' small integers tied to radio buttons, and both methods must use the same numbering. While the
''' form is shown, edits to the step list, rod travel or wheel teeth make frmPrincipal redraw its
''' displacements.
''' </summary>
Public Class frmConfiguracion

    Private Sub frmConfiguracion_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The list position itself is stored, so reordering the list's items changes what saved
        ' values mean.
        frmPrincipal.cfg.PasosMotor = listaPasos.SelectedIndex
        ' A text box that holds no number keeps the value saved before.
        If IsNumeric(edRecorridoVarilla.Text) Then frmPrincipal.cfg.PasosHusillo = edRecorridoVarilla.Text
        If IsNumeric(edDientesRueda.Text) Then frmPrincipal.cfg.DientesRueda = edDientesRueda.Text
        If IsNumeric(edTEstabilizacion.Text) Then frmPrincipal.cfg.TiempoEstabilizacion = edTEstabilizacion.Text

        ' Nested IIf picks the first checked button: rbBipolarB alone gives 3, and none of the
        ' first three gives 4, which Load shows as rbStackShot.
        frmPrincipal.cfg.EngineType = IIf(rbUnipolar.Checked, 1, IIf(rbBipolarA.Checked, 2, IIf(rbBipolarB.Checked, 3, 4)))

        frmPrincipal.cfg.PathFotos = edPathFotos.Text
        If IsNumeric(edNumFoto.Text) Then frmPrincipal.cfg.NumFoto = edNumFoto.Text
        ' Load checks rbLiveViewAuto only when the stored value equals LiveViewMode.Magnifier, so
        ' that member must be 1 for the setting to survive a reopen.
        frmPrincipal.cfg.LiveViewModo = IIf(rbLiveViewAuto.Checked, 1, 2)
        ' This value comes from the main form's button, not from a control on this form.
        frmPrincipal.cfg.Fotografia = frmPrincipal.btFotografia.Checked
        frmPrincipal.cfg.HeliconDir = edDirHelicon.Text
        ' Load maps any value other than 1 or 2 to rbHeliconMetodoC.
        frmPrincipal.cfg.HeliconMetodo = IIf(rbHeliconMetodoA.Checked, 1, IIf(rbHeliconMetodoB.Checked, 2, 3))
        frmPrincipal.cfg.HeliconRadio = edHeliconRadio.Value
        frmPrincipal.cfg.HeliconSuavizado = edHeliconSuavizado.Value
        frmPrincipal.cfg.CombineZPDir = edDirCombineZP.Text
        frmPrincipal.cfg.CombineZPMetodo = edCombineZPMetodo.Text
        frmPrincipal.cfg.ZereneDir = edDirZerene.Text
        frmPrincipal.cfg.ZereneMetodo = edZereneMetodo.Text

        frmPrincipal.cfg.ModoDebug = btDebug.Checked
        frmPrincipal.cfg.InvertirImagenes = btInvertirImagenes.Checked

        frmPrincipal.cfg.TamSalida = edTamSalida.Text

        frmPrincipal.cfg.GuardarConfiguracion()
    End Sub

    Private Sub frmConfiguracion_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Reading first makes the controls show the stored values.
        frmPrincipal.cfg.LeerConfiguracion()
        ' Setting SelectedIndex raises SelectedIndexChanged when the index changes, so loading can
        ' already rebuild the main form's lists.
        listaPasos.SelectedIndex = frmPrincipal.cfg.PasosMotor
        ' These assignments raise TextChanged, but the form is not yet visible during Load, so the
        ' Visible guards skip the redraw.
        edRecorridoVarilla.Text = frmPrincipal.cfg.PasosHusillo
        edDientesRueda.Text = frmPrincipal.cfg.DientesRueda
        edTEstabilizacion.Text = frmPrincipal.cfg.TiempoEstabilizacion

        If frmPrincipal.cfg.EngineType = 1 Then
            rbUnipolar.Checked = True
            rbBipolarA.Checked = False
            rbBipolarB.Checked = False
            rbStackShot.Checked = False
        ElseIf frmPrincipal.cfg.EngineType = 2 Then
            rbUnipolar.Checked = False
            rbBipolarA.Checked = True
            rbBipolarB.Checked = False
            rbStackShot.Checked = False
        ElseIf frmPrincipal.cfg.EngineType = 3 Then
            rbUnipolar.Checked = False
            rbBipolarA.Checked = False
            rbBipolarB.Checked = True
            rbStackShot.Checked = False
        Else
            rbUnipolar.Checked = False
            rbBipolarA.Checked = False
            rbBipolarB.Checked = False
            rbStackShot.Checked = True
        End If


        edPathFotos.Text = frmPrincipal.cfg.PathFotos
        edNumFoto.Text = frmPrincipal.cfg.NumFoto
        If frmPrincipal.cfg.LiveViewModo = frmCompartido.LiveViewMode.Magnifier Then
            rbLiveViewAuto.Checked = True
            rbLiveViewSemi.Checked = False
        Else
            rbLiveViewAuto.Checked = False
            rbLiveViewSemi.Checked = True
        End If
        edDirHelicon.Text = frmPrincipal.cfg.HeliconDir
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
        edDirCombineZP.Text = frmPrincipal.cfg.CombineZPDir
        edCombineZPMetodo.Text = frmPrincipal.cfg.CombineZPMetodo
        edDirZerene.Text = frmPrincipal.cfg.ZereneDir
        edZereneMetodo.Text = frmPrincipal.cfg.ZereneMetodo

        btDebug.Checked = frmPrincipal.cfg.ModoDebug
        btInvertirImagenes.Checked = frmPrincipal.cfg.InvertirImagenes

        ' Clearing first keeps the list from gaining duplicate entries if Load runs again.
        edTamSalida.Items.Clear()
        edTamSalida.Items.Add(frmPrincipal.RM.GetString("String184"))
        edTamSalida.Items.Add("1/2")
        edTamSalida.Items.Add("1/4")
        edTamSalida.Items.Add("1/8")
        ' The stored text is shown even when it matches none of the four entries.
        edTamSalida.Text = frmPrincipal.cfg.TamSalida


    End Sub

    Private Sub listaPasos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles listaPasos.SelectedIndexChanged
        ' Rebuilds the main form's degree list, selects its first entry and then redraws the
        ' displacements for the new step setting.
        frmPrincipal.InicializalistaPasos()
        frmPrincipal.listaGrados.Text = frmPrincipal.listaGrados.Items(0)
        frmPrincipal.visualizaDesplazamientos()
    End Sub


    Private Sub edRecorridoVarilla_TextChanged(sender As Object, e As EventArgs) Handles edRecorridoVarilla.TextChanged
        If Me.Visible Then frmPrincipal.visualizaDesplazamientos()
    End Sub

    Private Sub edDientesRueda_TextChanged(sender As Object, e As EventArgs) Handles edDientesRueda.TextChanged
        If Me.Visible Then frmPrincipal.visualizaDesplazamientos()
    End Sub
End Class

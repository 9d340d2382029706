''' <summary>
''' Loads the name, email, serial number and licence from frmPrincipal.cfg, lets the user generate a
''' serial number and check the licence through frmPrincipal.Lic, then writes all four fields back
''' and saves them when the form closes, even after a failed check.
''' </summary>
Public Class frmLicencia

    Private Sub frmLicencia_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        edNombre.Text =frmPrincipal.cfg.Usuario
        edEmail.Text =frmPrincipal.cfg.Email
        edNumSerie.Text =frmPrincipal.cfg.NumSerie
        edLicencia.Text =frmPrincipal.cfg.mLicencia
        ' A stored serial number disables generation, so this form cannot replace it.
        If edNumSerie.Text <> "" Then btGeneraNumSerie.Enabled = False
    End Sub

    Private Sub btVerificaLicencia_Click(sender As System.Object, e As System.EventArgs) Handles btVerificaLicencia.Click
        Dim mensaje As String

        mensaje=frmPrincipal.Lic.VerificaLicencia(edLicencia.Text, edNumSerie.Text)
        ' Only the exact text "Licencia correcta" counts as success; any other message is shown
        ' and the form stays open.
        If mensaje <> "Licencia correcta" Then
            MessageBox.Show(mensaje)
            Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub btGeneraNumSerie_Click(sender As System.Object, e As System.EventArgs) Handles btGeneraNumSerie.Click
        ' Each field needs at least five characters, and an invalid email does nothing.
        If edNombre.Text.Length > 4 And edEmail.Text.Length > 4 Then
            If frmPrincipal.Lic.validarEmail(edEmail.Text) Then
                edNumSerie.Text =frmPrincipal.Lic.GeneraNumSerie(edNombre.Text, edEmail.Text)
                btGeneraNumSerie.Enabled = False
            End If
        End If
    End Sub

    Private Sub frmLicencia_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        frmPrincipal.cfg.Usuario=edNombre.Text
        frmPrincipal.cfg.Email=edEmail.Text
        frmPrincipal.cfg.NumSerie=edNumSerie.Text
        frmPrincipal.cfg.mLicencia=edLicencia.Text
        frmPrincipal.cfg.GuardarConfiguracion()
        Me.Close()
    End Sub
End Class

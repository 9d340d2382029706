<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicencia
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicencia))
        Me.btGeneraNumSerie = New System.Windows.Forms.Button()
        Me.edEmail = New System.Windows.Forms.TextBox()
        Me.edNombre = New System.Windows.Forms.TextBox()
        Me.edLicencia = New System.Windows.Forms.TextBox()
        Me.btVerificaLicencia = New System.Windows.Forms.Button()
        Me.edNumSerie = New System.Windows.Forms.TextBox()
        Me.lbEmail = New System.Windows.Forms.Label()
        Me.lbNombre = New System.Windows.Forms.Label()
        Me.lbLicencia = New System.Windows.Forms.Label()
        Me.lbNumSerie = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btGeneraNumSerie
        '
        resources.ApplyResources(Me.btGeneraNumSerie, "btGeneraNumSerie")
        Me.btGeneraNumSerie.Name = "btGeneraNumSerie"
        Me.btGeneraNumSerie.UseVisualStyleBackColor = True
        '
        'edEmail
        '
        resources.ApplyResources(Me.edEmail, "edEmail")
        Me.edEmail.Name = "edEmail"
        '
        'edNombre
        '
        resources.ApplyResources(Me.edNombre, "edNombre")
        Me.edNombre.Name = "edNombre"
        '
        'edLicencia
        '
        resources.ApplyResources(Me.edLicencia, "edLicencia")
        Me.edLicencia.Name = "edLicencia"
        '
        'btVerificaLicencia
        '
        resources.ApplyResources(Me.btVerificaLicencia, "btVerificaLicencia")
        Me.btVerificaLicencia.Name = "btVerificaLicencia"
        Me.btVerificaLicencia.UseVisualStyleBackColor = True
        '
        'edNumSerie
        '
        resources.ApplyResources(Me.edNumSerie, "edNumSerie")
        Me.edNumSerie.Name = "edNumSerie"
        '
        'lbEmail
        '
        resources.ApplyResources(Me.lbEmail, "lbEmail")
        Me.lbEmail.Name = "lbEmail"
        '
        'lbNombre
        '
        resources.ApplyResources(Me.lbNombre, "lbNombre")
        Me.lbNombre.Name = "lbNombre"
        '
        'lbLicencia
        '
        resources.ApplyResources(Me.lbLicencia, "lbLicencia")
        Me.lbLicencia.Name = "lbLicencia"
        '
        'lbNumSerie
        '
        resources.ApplyResources(Me.lbNumSerie, "lbNumSerie")
        Me.lbNumSerie.Name = "lbNumSerie"
        '
        'frmLicencia
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lbEmail)
        Me.Controls.Add(Me.lbNombre)
        Me.Controls.Add(Me.lbLicencia)
        Me.Controls.Add(Me.lbNumSerie)
        Me.Controls.Add(Me.btGeneraNumSerie)
        Me.Controls.Add(Me.edEmail)
        Me.Controls.Add(Me.edNombre)
        Me.Controls.Add(Me.edLicencia)
        Me.Controls.Add(Me.btVerificaLicencia)
        Me.Controls.Add(Me.edNumSerie)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLicencia"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btGeneraNumSerie As System.Windows.Forms.Button
    Friend WithEvents edEmail As System.Windows.Forms.TextBox
    Friend WithEvents edNombre As System.Windows.Forms.TextBox
    Friend WithEvents edLicencia As System.Windows.Forms.TextBox
    Friend WithEvents btVerificaLicencia As System.Windows.Forms.Button
    Friend WithEvents edNumSerie As System.Windows.Forms.TextBox
    Friend WithEvents lbEmail As System.Windows.Forms.Label
    Friend WithEvents lbNombre As System.Windows.Forms.Label
    Friend WithEvents lbLicencia As System.Windows.Forms.Label
    Friend WithEvents lbNumSerie As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSubApilado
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSubApilado))
        Me.edSubapiladoContraste = New System.Windows.Forms.NumericUpDown()
        Me.lbSubapiladoContraste = New System.Windows.Forms.Label()
        Me.edApiladoContraste = New System.Windows.Forms.NumericUpDown()
        Me.lbApiladoContraste = New System.Windows.Forms.Label()
        Me.lbEstado = New System.Windows.Forms.TextBox()
        Me.btCancelar = New System.Windows.Forms.Button()
        Me.BarraProgreso = New System.Windows.Forms.PictureBox()
        Me.edSubapilado = New System.Windows.Forms.ComboBox()
        Me.lbSubapiladoHeliconSuavizado = New System.Windows.Forms.Label()
        Me.edSubapiladoHeliconSuavizado = New System.Windows.Forms.NumericUpDown()
        Me.lbSubapiladoHeliconRadio = New System.Windows.Forms.Label()
        Me.edSubapiladoHeliconRadio = New System.Windows.Forms.NumericUpDown()
        Me.edApilado = New System.Windows.Forms.ComboBox()
        Me.lbApiladoHeliconSuavizado = New System.Windows.Forms.Label()
        Me.edApiladoHeliconSuavizado = New System.Windows.Forms.NumericUpDown()
        Me.lbApiladoHeliconRadio = New System.Windows.Forms.Label()
        Me.edApiladoHeliconRadio = New System.Windows.Forms.NumericUpDown()
        Me.lbApilado = New System.Windows.Forms.Label()
        Me.lbSolapamiento = New System.Windows.Forms.Label()
        Me.edSolapamientoValor = New System.Windows.Forms.NumericUpDown()
        Me.lbSubapilado = New System.Windows.Forms.Label()
        Me.edSubapiladoValor = New System.Windows.Forms.NumericUpDown()
        CType(Me.edSubapiladoContraste, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.edApiladoContraste, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarraProgreso, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.edSubapiladoHeliconSuavizado, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.edSubapiladoHeliconRadio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.edApiladoHeliconSuavizado, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.edApiladoHeliconRadio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.edSolapamientoValor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.edSubapiladoValor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'edSubapiladoContraste
        '
        resources.ApplyResources(Me.edSubapiladoContraste, "edSubapiladoContraste")
        Me.edSubapiladoContraste.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.edSubapiladoContraste.Name = "edSubapiladoContraste"
        Me.edSubapiladoContraste.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'lbSubapiladoContraste
        '
        resources.ApplyResources(Me.lbSubapiladoContraste, "lbSubapiladoContraste")
        Me.lbSubapiladoContraste.Name = "lbSubapiladoContraste"
        '
        'edApiladoContraste
        '
        resources.ApplyResources(Me.edApiladoContraste, "edApiladoContraste")
        Me.edApiladoContraste.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.edApiladoContraste.Name = "edApiladoContraste"
        Me.edApiladoContraste.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'lbApiladoContraste
        '
        resources.ApplyResources(Me.lbApiladoContraste, "lbApiladoContraste")
        Me.lbApiladoContraste.Name = "lbApiladoContraste"
        '
        'lbEstado
        '
        resources.ApplyResources(Me.lbEstado, "lbEstado")
        Me.lbEstado.Name = "lbEstado"
        Me.lbEstado.ReadOnly = True
        '
        'btCancelar
        '
        resources.ApplyResources(Me.btCancelar, "btCancelar")
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'BarraProgreso
        '
        Me.BarraProgreso.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.BarraProgreso, "BarraProgreso")
        Me.BarraProgreso.Name = "BarraProgreso"
        Me.BarraProgreso.TabStop = False
        '
        'edSubapilado
        '
        Me.edSubapilado.FormattingEnabled = True
        Me.edSubapilado.Items.AddRange(New Object() {resources.GetString("edSubapilado.Items"), resources.GetString("edSubapilado.Items1"), resources.GetString("edSubapilado.Items2"), resources.GetString("edSubapilado.Items3"), resources.GetString("edSubapilado.Items4"), resources.GetString("edSubapilado.Items5"), resources.GetString("edSubapilado.Items6"), resources.GetString("edSubapilado.Items7"), resources.GetString("edSubapilado.Items8"), resources.GetString("edSubapilado.Items9"), resources.GetString("edSubapilado.Items10")})
        resources.ApplyResources(Me.edSubapilado, "edSubapilado")
        Me.edSubapilado.Name = "edSubapilado"
        '
        'lbSubapiladoHeliconSuavizado
        '
        resources.ApplyResources(Me.lbSubapiladoHeliconSuavizado, "lbSubapiladoHeliconSuavizado")
        Me.lbSubapiladoHeliconSuavizado.Name = "lbSubapiladoHeliconSuavizado"
        '
        'edSubapiladoHeliconSuavizado
        '
        resources.ApplyResources(Me.edSubapiladoHeliconSuavizado, "edSubapiladoHeliconSuavizado")
        Me.edSubapiladoHeliconSuavizado.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.edSubapiladoHeliconSuavizado.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.edSubapiladoHeliconSuavizado.Name = "edSubapiladoHeliconSuavizado"
        Me.edSubapiladoHeliconSuavizado.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'lbSubapiladoHeliconRadio
        '
        resources.ApplyResources(Me.lbSubapiladoHeliconRadio, "lbSubapiladoHeliconRadio")
        Me.lbSubapiladoHeliconRadio.Name = "lbSubapiladoHeliconRadio"
        '
        'edSubapiladoHeliconRadio
        '
        resources.ApplyResources(Me.edSubapiladoHeliconRadio, "edSubapiladoHeliconRadio")
        Me.edSubapiladoHeliconRadio.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.edSubapiladoHeliconRadio.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.edSubapiladoHeliconRadio.Name = "edSubapiladoHeliconRadio"
        Me.edSubapiladoHeliconRadio.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'edApilado
        '
        Me.edApilado.FormattingEnabled = True
        Me.edApilado.Items.AddRange(New Object() {resources.GetString("edApilado.Items"), resources.GetString("edApilado.Items1"), resources.GetString("edApilado.Items2"), resources.GetString("edApilado.Items3"), resources.GetString("edApilado.Items4"), resources.GetString("edApilado.Items5"), resources.GetString("edApilado.Items6"), resources.GetString("edApilado.Items7"), resources.GetString("edApilado.Items8"), resources.GetString("edApilado.Items9"), resources.GetString("edApilado.Items10")})
        resources.ApplyResources(Me.edApilado, "edApilado")
        Me.edApilado.Name = "edApilado"
        '
        'lbApiladoHeliconSuavizado
        '
        resources.ApplyResources(Me.lbApiladoHeliconSuavizado, "lbApiladoHeliconSuavizado")
        Me.lbApiladoHeliconSuavizado.Name = "lbApiladoHeliconSuavizado"
        '
        'edApiladoHeliconSuavizado
        '
        resources.ApplyResources(Me.edApiladoHeliconSuavizado, "edApiladoHeliconSuavizado")
        Me.edApiladoHeliconSuavizado.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.edApiladoHeliconSuavizado.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.edApiladoHeliconSuavizado.Name = "edApiladoHeliconSuavizado"
        Me.edApiladoHeliconSuavizado.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'lbApiladoHeliconRadio
        '
        resources.ApplyResources(Me.lbApiladoHeliconRadio, "lbApiladoHeliconRadio")
        Me.lbApiladoHeliconRadio.Name = "lbApiladoHeliconRadio"
        '
        'edApiladoHeliconRadio
        '
        resources.ApplyResources(Me.edApiladoHeliconRadio, "edApiladoHeliconRadio")
        Me.edApiladoHeliconRadio.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.edApiladoHeliconRadio.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.edApiladoHeliconRadio.Name = "edApiladoHeliconRadio"
        Me.edApiladoHeliconRadio.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'lbApilado
        '
        resources.ApplyResources(Me.lbApilado, "lbApilado")
        Me.lbApilado.Name = "lbApilado"
        '
        'lbSolapamiento
        '
        resources.ApplyResources(Me.lbSolapamiento, "lbSolapamiento")
        Me.lbSolapamiento.Name = "lbSolapamiento"
        '
        'edSolapamientoValor
        '
        resources.ApplyResources(Me.edSolapamientoValor, "edSolapamientoValor")
        Me.edSolapamientoValor.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.edSolapamientoValor.Name = "edSolapamientoValor"
        Me.edSolapamientoValor.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'lbSubapilado
        '
        resources.ApplyResources(Me.lbSubapilado, "lbSubapilado")
        Me.lbSubapilado.Name = "lbSubapilado"
        '
        'edSubapiladoValor
        '
        resources.ApplyResources(Me.edSubapiladoValor, "edSubapiladoValor")
        Me.edSubapiladoValor.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.edSubapiladoValor.Name = "edSubapiladoValor"
        Me.edSubapiladoValor.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'frmSubApilado
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.edSubapiladoContraste)
        Me.Controls.Add(Me.lbSubapiladoContraste)
        Me.Controls.Add(Me.edApiladoContraste)
        Me.Controls.Add(Me.lbApiladoContraste)
        Me.Controls.Add(Me.lbEstado)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.BarraProgreso)
        Me.Controls.Add(Me.edSubapilado)
        Me.Controls.Add(Me.lbSubapiladoHeliconSuavizado)
        Me.Controls.Add(Me.edSubapiladoHeliconSuavizado)
        Me.Controls.Add(Me.lbSubapiladoHeliconRadio)
        Me.Controls.Add(Me.edSubapiladoHeliconRadio)
        Me.Controls.Add(Me.edApilado)
        Me.Controls.Add(Me.lbApiladoHeliconSuavizado)
        Me.Controls.Add(Me.edApiladoHeliconSuavizado)
        Me.Controls.Add(Me.lbApiladoHeliconRadio)
        Me.Controls.Add(Me.edApiladoHeliconRadio)
        Me.Controls.Add(Me.lbApilado)
        Me.Controls.Add(Me.lbSolapamiento)
        Me.Controls.Add(Me.edSolapamientoValor)
        Me.Controls.Add(Me.lbSubapilado)
        Me.Controls.Add(Me.edSubapiladoValor)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSubApilado"
        CType(Me.edSubapiladoContraste, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.edApiladoContraste, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarraProgreso, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.edSubapiladoHeliconSuavizado, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.edSubapiladoHeliconRadio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.edApiladoHeliconSuavizado, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.edApiladoHeliconRadio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.edSolapamientoValor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.edSubapiladoValor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents edSubapiladoContraste As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbSubapiladoContraste As System.Windows.Forms.Label
    Friend WithEvents edApiladoContraste As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbApiladoContraste As System.Windows.Forms.Label
    Private WithEvents lbEstado As System.Windows.Forms.TextBox
    Friend WithEvents btCancelar As System.Windows.Forms.Button
    Private WithEvents BarraProgreso As System.Windows.Forms.PictureBox
    Friend WithEvents edSubapilado As System.Windows.Forms.ComboBox
    Friend WithEvents lbSubapiladoHeliconSuavizado As System.Windows.Forms.Label
    Friend WithEvents edSubapiladoHeliconSuavizado As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbSubapiladoHeliconRadio As System.Windows.Forms.Label
    Friend WithEvents edSubapiladoHeliconRadio As System.Windows.Forms.NumericUpDown
    Friend WithEvents edApilado As System.Windows.Forms.ComboBox
    Friend WithEvents lbApiladoHeliconSuavizado As System.Windows.Forms.Label
    Friend WithEvents edApiladoHeliconSuavizado As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbApiladoHeliconRadio As System.Windows.Forms.Label
    Friend WithEvents edApiladoHeliconRadio As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbApilado As System.Windows.Forms.Label
    Friend WithEvents lbSolapamiento As System.Windows.Forms.Label
    Friend WithEvents edSolapamientoValor As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbSubapilado As System.Windows.Forms.Label
    Friend WithEvents edSubapiladoValor As System.Windows.Forms.NumericUpDown
End Class

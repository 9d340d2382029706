<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfiguracion
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfiguracion))
        Me.edDientesRueda = New System.Windows.Forms.TextBox()
        Me.lbDientesRueda = New System.Windows.Forms.Label()
        Me.lbRVmm = New System.Windows.Forms.Label()
        Me.edRecorridoVarilla = New System.Windows.Forms.TextBox()
        Me.lbRecorridoVarilla = New System.Windows.Forms.Label()
        Me.listaPasos = New System.Windows.Forms.ListBox()
        Me.lbPasosMotor = New System.Windows.Forms.Label()
        Me.RectangleShape3 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.RectangleShape6 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.RectangleShape5 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.RectangleShape4 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.RectangleShape2 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.RectangleShape1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.lbDispositivo = New System.Windows.Forms.Label()
        Me.lbFotografia = New System.Windows.Forms.Label()
        Me.edNumFoto = New System.Windows.Forms.TextBox()
        Me.lbNumFoto = New System.Windows.Forms.Label()
        Me.edPathFotos = New System.Windows.Forms.TextBox()
        Me.lbPathFotos = New System.Windows.Forms.Label()
        Me.lbLiveView = New System.Windows.Forms.Label()
        Me.lbHeliconFocus = New System.Windows.Forms.Label()
        Me.edDirHelicon = New System.Windows.Forms.TextBox()
        Me.lbDirHelicon = New System.Windows.Forms.Label()
        Me.lbHeliconMetodo = New System.Windows.Forms.Label()
        Me.edHeliconRadio = New System.Windows.Forms.NumericUpDown()
        Me.lbHeliconRadio = New System.Windows.Forms.Label()
        Me.lbHeliconSuavizado = New System.Windows.Forms.Label()
        Me.edHeliconSuavizado = New System.Windows.Forms.NumericUpDown()
        Me.edDirCombineZP = New System.Windows.Forms.TextBox()
        Me.lbDirCombineZP = New System.Windows.Forms.Label()
        Me.lbCombineZP = New System.Windows.Forms.Label()
        Me.edDirZerene = New System.Windows.Forms.TextBox()
        Me.lbDirZerene = New System.Windows.Forms.Label()
        Me.lbZerene = New System.Windows.Forms.Label()
        Me.gbLiveView = New System.Windows.Forms.GroupBox()
        Me.rbLiveViewSemi = New System.Windows.Forms.RadioButton()
        Me.rbLiveViewAuto = New System.Windows.Forms.RadioButton()
        Me.gbHeliconMetodo = New System.Windows.Forms.GroupBox()
        Me.rbHeliconMetodoC = New System.Windows.Forms.RadioButton()
        Me.rbHeliconMetodoB = New System.Windows.Forms.RadioButton()
        Me.rbHeliconMetodoA = New System.Windows.Forms.RadioButton()
        Me.lbCombineZPMetodo = New System.Windows.Forms.Label()
        Me.edCombineZPMetodo = New System.Windows.Forms.ComboBox()
        Me.btDebug = New System.Windows.Forms.CheckBox()
        Me.edZereneMetodo = New System.Windows.Forms.ComboBox()
        Me.lbZereneMetodo = New System.Windows.Forms.Label()
        Me.lbDepuracion = New System.Windows.Forms.Label()
        Me.btInvertirImagenes = New System.Windows.Forms.CheckBox()
        Me.lbEngine = New System.Windows.Forms.Label()
        Me.gbEngineType = New System.Windows.Forms.GroupBox()
        Me.rbStackShot = New System.Windows.Forms.RadioButton()
        Me.rbBipolarB = New System.Windows.Forms.RadioButton()
        Me.rbBipolarA = New System.Windows.Forms.RadioButton()
        Me.rbUnipolar = New System.Windows.Forms.RadioButton()
        Me.lbTEms = New System.Windows.Forms.Label()
        Me.edTEstabilizacion = New System.Windows.Forms.TextBox()
        Me.lbTEstabilizacion = New System.Windows.Forms.Label()
        Me.edTamSalida = New System.Windows.Forms.ComboBox()
        Me.lbTamSalida = New System.Windows.Forms.Label()
        CType(Me.edHeliconRadio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.edHeliconSuavizado, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbLiveView.SuspendLayout()
        Me.gbHeliconMetodo.SuspendLayout()
        Me.gbEngineType.SuspendLayout()
        Me.SuspendLayout()
        '
        'edDientesRueda
        '
        resources.ApplyResources(Me.edDientesRueda, "edDientesRueda")
        Me.edDientesRueda.Name = "edDientesRueda"
        '
        'lbDientesRueda
        '
        resources.ApplyResources(Me.lbDientesRueda, "lbDientesRueda")
        Me.lbDientesRueda.Name = "lbDientesRueda"
        '
        'lbRVmm
        '
        resources.ApplyResources(Me.lbRVmm, "lbRVmm")
        Me.lbRVmm.Name = "lbRVmm"
        '
        'edRecorridoVarilla
        '
        resources.ApplyResources(Me.edRecorridoVarilla, "edRecorridoVarilla")
        Me.edRecorridoVarilla.Name = "edRecorridoVarilla"
        '
        'lbRecorridoVarilla
        '
        resources.ApplyResources(Me.lbRecorridoVarilla, "lbRecorridoVarilla")
        Me.lbRecorridoVarilla.Name = "lbRecorridoVarilla"
        '
        'listaPasos
        '
        Me.listaPasos.FormattingEnabled = True
        Me.listaPasos.Items.AddRange(New Object() {resources.GetString("listaPasos.Items"), resources.GetString("listaPasos.Items1"), resources.GetString("listaPasos.Items2"), resources.GetString("listaPasos.Items3"), resources.GetString("listaPasos.Items4"), resources.GetString("listaPasos.Items5"), resources.GetString("listaPasos.Items6")})
        resources.ApplyResources(Me.listaPasos, "listaPasos")
        Me.listaPasos.Name = "listaPasos"
        '
        'lbPasosMotor
        '
        resources.ApplyResources(Me.lbPasosMotor, "lbPasosMotor")
        Me.lbPasosMotor.Name = "lbPasosMotor"
        '
        'RectangleShape3
        '
        resources.ApplyResources(Me.RectangleShape3, "RectangleShape3")
        Me.RectangleShape3.Name = "RectangleShape3"
        '
        'ShapeContainer1
        '
        resources.ApplyResources(Me.ShapeContainer1, "ShapeContainer1")
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.RectangleShape6, Me.RectangleShape5, Me.RectangleShape4, Me.RectangleShape2, Me.RectangleShape1, Me.RectangleShape3})
        Me.ShapeContainer1.TabStop = False
        '
        'RectangleShape6
        '
        resources.ApplyResources(Me.RectangleShape6, "RectangleShape6")
        Me.RectangleShape6.Name = "RectangleShape6"
        '
        'RectangleShape5
        '
        resources.ApplyResources(Me.RectangleShape5, "RectangleShape5")
        Me.RectangleShape5.Name = "RectangleShape5"
        '
        'RectangleShape4
        '
        resources.ApplyResources(Me.RectangleShape4, "RectangleShape4")
        Me.RectangleShape4.Name = "RectangleShape4"
        '
        'RectangleShape2
        '
        resources.ApplyResources(Me.RectangleShape2, "RectangleShape2")
        Me.RectangleShape2.Name = "RectangleShape2"
        '
        'RectangleShape1
        '
        resources.ApplyResources(Me.RectangleShape1, "RectangleShape1")
        Me.RectangleShape1.Name = "RectangleShape1"
        '
        'lbDispositivo
        '
        resources.ApplyResources(Me.lbDispositivo, "lbDispositivo")
        Me.lbDispositivo.Name = "lbDispositivo"
        '
        'lbFotografia
        '
        resources.ApplyResources(Me.lbFotografia, "lbFotografia")
        Me.lbFotografia.Name = "lbFotografia"
        '
        'edNumFoto
        '
        resources.ApplyResources(Me.edNumFoto, "edNumFoto")
        Me.edNumFoto.Name = "edNumFoto"
        '
        'lbNumFoto
        '
        resources.ApplyResources(Me.lbNumFoto, "lbNumFoto")
        Me.lbNumFoto.Name = "lbNumFoto"
        '
        'edPathFotos
        '
        resources.ApplyResources(Me.edPathFotos, "edPathFotos")
        Me.edPathFotos.Name = "edPathFotos"
        '
        'lbPathFotos
        '
        resources.ApplyResources(Me.lbPathFotos, "lbPathFotos")
        Me.lbPathFotos.Name = "lbPathFotos"
        '
        'lbLiveView
        '
        resources.ApplyResources(Me.lbLiveView, "lbLiveView")
        Me.lbLiveView.Name = "lbLiveView"
        '
        'lbHeliconFocus
        '
        resources.ApplyResources(Me.lbHeliconFocus, "lbHeliconFocus")
        Me.lbHeliconFocus.Name = "lbHeliconFocus"
        '
        'edDirHelicon
        '
        resources.ApplyResources(Me.edDirHelicon, "edDirHelicon")
        Me.edDirHelicon.Name = "edDirHelicon"
        '
        'lbDirHelicon
        '
        resources.ApplyResources(Me.lbDirHelicon, "lbDirHelicon")
        Me.lbDirHelicon.Name = "lbDirHelicon"
        '
        'lbHeliconMetodo
        '
        resources.ApplyResources(Me.lbHeliconMetodo, "lbHeliconMetodo")
        Me.lbHeliconMetodo.Name = "lbHeliconMetodo"
        '
        'edHeliconRadio
        '
        resources.ApplyResources(Me.edHeliconRadio, "edHeliconRadio")
        Me.edHeliconRadio.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.edHeliconRadio.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.edHeliconRadio.Name = "edHeliconRadio"
        Me.edHeliconRadio.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'lbHeliconRadio
        '
        resources.ApplyResources(Me.lbHeliconRadio, "lbHeliconRadio")
        Me.lbHeliconRadio.Name = "lbHeliconRadio"
        '
        'lbHeliconSuavizado
        '
        resources.ApplyResources(Me.lbHeliconSuavizado, "lbHeliconSuavizado")
        Me.lbHeliconSuavizado.Name = "lbHeliconSuavizado"
        '
        'edHeliconSuavizado
        '
        resources.ApplyResources(Me.edHeliconSuavizado, "edHeliconSuavizado")
        Me.edHeliconSuavizado.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.edHeliconSuavizado.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.edHeliconSuavizado.Name = "edHeliconSuavizado"
        Me.edHeliconSuavizado.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'edDirCombineZP
        '
        resources.ApplyResources(Me.edDirCombineZP, "edDirCombineZP")
        Me.edDirCombineZP.Name = "edDirCombineZP"
        '
        'lbDirCombineZP
        '
        resources.ApplyResources(Me.lbDirCombineZP, "lbDirCombineZP")
        Me.lbDirCombineZP.Name = "lbDirCombineZP"
        '
        'lbCombineZP
        '
        resources.ApplyResources(Me.lbCombineZP, "lbCombineZP")
        Me.lbCombineZP.Name = "lbCombineZP"
        '
        'edDirZerene
        '
        resources.ApplyResources(Me.edDirZerene, "edDirZerene")
        Me.edDirZerene.Name = "edDirZerene"
        '
        'lbDirZerene
        '
        resources.ApplyResources(Me.lbDirZerene, "lbDirZerene")
        Me.lbDirZerene.Name = "lbDirZerene"
        '
        'lbZerene
        '
        resources.ApplyResources(Me.lbZerene, "lbZerene")
        Me.lbZerene.Name = "lbZerene"
        '
        'gbLiveView
        '
        Me.gbLiveView.Controls.Add(Me.rbLiveViewSemi)
        Me.gbLiveView.Controls.Add(Me.rbLiveViewAuto)
        resources.ApplyResources(Me.gbLiveView, "gbLiveView")
        Me.gbLiveView.Name = "gbLiveView"
        Me.gbLiveView.TabStop = False
        '
        'rbLiveViewSemi
        '
        resources.ApplyResources(Me.rbLiveViewSemi, "rbLiveViewSemi")
        Me.rbLiveViewSemi.Name = "rbLiveViewSemi"
        Me.rbLiveViewSemi.UseVisualStyleBackColor = True
        '
        'rbLiveViewAuto
        '
        resources.ApplyResources(Me.rbLiveViewAuto, "rbLiveViewAuto")
        Me.rbLiveViewAuto.Name = "rbLiveViewAuto"
        Me.rbLiveViewAuto.UseVisualStyleBackColor = True
        '
        'gbHeliconMetodo
        '
        Me.gbHeliconMetodo.Controls.Add(Me.rbHeliconMetodoC)
        Me.gbHeliconMetodo.Controls.Add(Me.rbHeliconMetodoB)
        Me.gbHeliconMetodo.Controls.Add(Me.rbHeliconMetodoA)
        resources.ApplyResources(Me.gbHeliconMetodo, "gbHeliconMetodo")
        Me.gbHeliconMetodo.Name = "gbHeliconMetodo"
        Me.gbHeliconMetodo.TabStop = False
        '
        'rbHeliconMetodoC
        '
        resources.ApplyResources(Me.rbHeliconMetodoC, "rbHeliconMetodoC")
        Me.rbHeliconMetodoC.Name = "rbHeliconMetodoC"
        Me.rbHeliconMetodoC.UseVisualStyleBackColor = True
        '
        'rbHeliconMetodoB
        '
        resources.ApplyResources(Me.rbHeliconMetodoB, "rbHeliconMetodoB")
        Me.rbHeliconMetodoB.Name = "rbHeliconMetodoB"
        Me.rbHeliconMetodoB.UseVisualStyleBackColor = True
        '
        'rbHeliconMetodoA
        '
        resources.ApplyResources(Me.rbHeliconMetodoA, "rbHeliconMetodoA")
        Me.rbHeliconMetodoA.Name = "rbHeliconMetodoA"
        Me.rbHeliconMetodoA.UseVisualStyleBackColor = True
        '
        'lbCombineZPMetodo
        '
        resources.ApplyResources(Me.lbCombineZPMetodo, "lbCombineZPMetodo")
        Me.lbCombineZPMetodo.Name = "lbCombineZPMetodo"
        '
        'edCombineZPMetodo
        '
        Me.edCombineZPMetodo.FormattingEnabled = True
        Me.edCombineZPMetodo.Items.AddRange(New Object() {resources.GetString("edCombineZPMetodo.Items"), resources.GetString("edCombineZPMetodo.Items1"), resources.GetString("edCombineZPMetodo.Items2"), resources.GetString("edCombineZPMetodo.Items3"), resources.GetString("edCombineZPMetodo.Items4"), resources.GetString("edCombineZPMetodo.Items5")})
        resources.ApplyResources(Me.edCombineZPMetodo, "edCombineZPMetodo")
        Me.edCombineZPMetodo.Name = "edCombineZPMetodo"
        '
        'btDebug
        '
        resources.ApplyResources(Me.btDebug, "btDebug")
        Me.btDebug.BackColor = System.Drawing.Color.Transparent
        Me.btDebug.Checked = True
        Me.btDebug.CheckState = System.Windows.Forms.CheckState.Checked
        Me.btDebug.Name = "btDebug"
        Me.btDebug.UseVisualStyleBackColor = False
        '
        'edZereneMetodo
        '
        Me.edZereneMetodo.FormattingEnabled = True
        Me.edZereneMetodo.Items.AddRange(New Object() {resources.GetString("edZereneMetodo.Items"), resources.GetString("edZereneMetodo.Items1")})
        resources.ApplyResources(Me.edZereneMetodo, "edZereneMetodo")
        Me.edZereneMetodo.Name = "edZereneMetodo"
        '
        'lbZereneMetodo
        '
        resources.ApplyResources(Me.lbZereneMetodo, "lbZereneMetodo")
        Me.lbZereneMetodo.Name = "lbZereneMetodo"
        '
        'lbDepuracion
        '
        resources.ApplyResources(Me.lbDepuracion, "lbDepuracion")
        Me.lbDepuracion.Name = "lbDepuracion"
        '
        'btInvertirImagenes
        '
        resources.ApplyResources(Me.btInvertirImagenes, "btInvertirImagenes")
        Me.btInvertirImagenes.BackColor = System.Drawing.Color.Transparent
        Me.btInvertirImagenes.Name = "btInvertirImagenes"
        Me.btInvertirImagenes.UseVisualStyleBackColor = False
        '
        'lbEngine
        '
        resources.ApplyResources(Me.lbEngine, "lbEngine")
        Me.lbEngine.Name = "lbEngine"
        '
        'gbEngineType
        '
        Me.gbEngineType.Controls.Add(Me.rbStackShot)
        Me.gbEngineType.Controls.Add(Me.rbBipolarB)
        Me.gbEngineType.Controls.Add(Me.rbBipolarA)
        Me.gbEngineType.Controls.Add(Me.rbUnipolar)
        resources.ApplyResources(Me.gbEngineType, "gbEngineType")
        Me.gbEngineType.Name = "gbEngineType"
        Me.gbEngineType.TabStop = False
        '
        'rbStackShot
        '
        resources.ApplyResources(Me.rbStackShot, "rbStackShot")
        Me.rbStackShot.Name = "rbStackShot"
        Me.rbStackShot.UseVisualStyleBackColor = True
        '
        'rbBipolarB
        '
        resources.ApplyResources(Me.rbBipolarB, "rbBipolarB")
        Me.rbBipolarB.Name = "rbBipolarB"
        Me.rbBipolarB.UseVisualStyleBackColor = True
        '
        'rbBipolarA
        '
        resources.ApplyResources(Me.rbBipolarA, "rbBipolarA")
        Me.rbBipolarA.Name = "rbBipolarA"
        Me.rbBipolarA.UseVisualStyleBackColor = True
        '
        'rbUnipolar
        '
        resources.ApplyResources(Me.rbUnipolar, "rbUnipolar")
        Me.rbUnipolar.Checked = True
        Me.rbUnipolar.Name = "rbUnipolar"
        Me.rbUnipolar.TabStop = True
        Me.rbUnipolar.UseVisualStyleBackColor = True
        '
        'lbTEms
        '
        resources.ApplyResources(Me.lbTEms, "lbTEms")
        Me.lbTEms.Name = "lbTEms"
        '
        'edTEstabilizacion
        '
        resources.ApplyResources(Me.edTEstabilizacion, "edTEstabilizacion")
        Me.edTEstabilizacion.Name = "edTEstabilizacion"
        '
        'lbTEstabilizacion
        '
        resources.ApplyResources(Me.lbTEstabilizacion, "lbTEstabilizacion")
        Me.lbTEstabilizacion.Name = "lbTEstabilizacion"
        '
        'edTamSalida
        '
        Me.edTamSalida.FormattingEnabled = True
        Me.edTamSalida.Items.AddRange(New Object() {resources.GetString("edTamSalida.Items"), resources.GetString("edTamSalida.Items1"), resources.GetString("edTamSalida.Items2"), resources.GetString("edTamSalida.Items3")})
        resources.ApplyResources(Me.edTamSalida, "edTamSalida")
        Me.edTamSalida.Name = "edTamSalida"
        '
        'lbTamSalida
        '
        resources.ApplyResources(Me.lbTamSalida, "lbTamSalida")
        Me.lbTamSalida.Name = "lbTamSalida"
        '
        'frmConfiguracion
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.edTamSalida)
        Me.Controls.Add(Me.lbTamSalida)
        Me.Controls.Add(Me.lbTEms)
        Me.Controls.Add(Me.edTEstabilizacion)
        Me.Controls.Add(Me.lbTEstabilizacion)
        Me.Controls.Add(Me.gbEngineType)
        Me.Controls.Add(Me.lbEngine)
        Me.Controls.Add(Me.btInvertirImagenes)
        Me.Controls.Add(Me.lbDepuracion)
        Me.Controls.Add(Me.edZereneMetodo)
        Me.Controls.Add(Me.lbZereneMetodo)
        Me.Controls.Add(Me.btDebug)
        Me.Controls.Add(Me.edCombineZPMetodo)
        Me.Controls.Add(Me.lbCombineZPMetodo)
        Me.Controls.Add(Me.gbHeliconMetodo)
        Me.Controls.Add(Me.edDirZerene)
        Me.Controls.Add(Me.lbDirZerene)
        Me.Controls.Add(Me.lbZerene)
        Me.Controls.Add(Me.edDirCombineZP)
        Me.Controls.Add(Me.lbDirCombineZP)
        Me.Controls.Add(Me.lbCombineZP)
        Me.Controls.Add(Me.lbHeliconSuavizado)
        Me.Controls.Add(Me.edHeliconSuavizado)
        Me.Controls.Add(Me.lbHeliconRadio)
        Me.Controls.Add(Me.edHeliconRadio)
        Me.Controls.Add(Me.lbHeliconMetodo)
        Me.Controls.Add(Me.edDirHelicon)
        Me.Controls.Add(Me.lbDirHelicon)
        Me.Controls.Add(Me.lbHeliconFocus)
        Me.Controls.Add(Me.lbLiveView)
        Me.Controls.Add(Me.edPathFotos)
        Me.Controls.Add(Me.lbPathFotos)
        Me.Controls.Add(Me.edNumFoto)
        Me.Controls.Add(Me.lbNumFoto)
        Me.Controls.Add(Me.lbFotografia)
        Me.Controls.Add(Me.lbDispositivo)
        Me.Controls.Add(Me.edDientesRueda)
        Me.Controls.Add(Me.lbDientesRueda)
        Me.Controls.Add(Me.lbRVmm)
        Me.Controls.Add(Me.edRecorridoVarilla)
        Me.Controls.Add(Me.lbRecorridoVarilla)
        Me.Controls.Add(Me.listaPasos)
        Me.Controls.Add(Me.lbPasosMotor)
        Me.Controls.Add(Me.gbLiveView)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfiguracion"
        CType(Me.edHeliconRadio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.edHeliconSuavizado, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbLiveView.ResumeLayout(False)
        Me.gbLiveView.PerformLayout()
        Me.gbHeliconMetodo.ResumeLayout(False)
        Me.gbHeliconMetodo.PerformLayout()
        Me.gbEngineType.ResumeLayout(False)
        Me.gbEngineType.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents edDientesRueda As System.Windows.Forms.TextBox
    Friend WithEvents lbDientesRueda As System.Windows.Forms.Label
    Friend WithEvents lbRVmm As System.Windows.Forms.Label
    Friend WithEvents edRecorridoVarilla As System.Windows.Forms.TextBox
    Friend WithEvents lbRecorridoVarilla As System.Windows.Forms.Label
    Friend WithEvents listaPasos As System.Windows.Forms.ListBox
    Friend WithEvents lbPasosMotor As System.Windows.Forms.Label
    Friend WithEvents RectangleShape3 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents lbDispositivo As System.Windows.Forms.Label
    Friend WithEvents RectangleShape1 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents lbFotografia As System.Windows.Forms.Label
    Friend WithEvents edNumFoto As System.Windows.Forms.TextBox
    Friend WithEvents lbNumFoto As System.Windows.Forms.Label
    Friend WithEvents edPathFotos As System.Windows.Forms.TextBox
    Friend WithEvents lbPathFotos As System.Windows.Forms.Label
    Friend WithEvents lbLiveView As System.Windows.Forms.Label
    Friend WithEvents RectangleShape2 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents lbHeliconFocus As System.Windows.Forms.Label
    Friend WithEvents edDirHelicon As System.Windows.Forms.TextBox
    Friend WithEvents lbDirHelicon As System.Windows.Forms.Label
    Friend WithEvents lbHeliconMetodo As System.Windows.Forms.Label
    Friend WithEvents edHeliconRadio As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbHeliconRadio As System.Windows.Forms.Label
    Friend WithEvents lbHeliconSuavizado As System.Windows.Forms.Label
    Friend WithEvents edHeliconSuavizado As System.Windows.Forms.NumericUpDown
    Friend WithEvents RectangleShape4 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents edDirCombineZP As System.Windows.Forms.TextBox
    Friend WithEvents lbDirCombineZP As System.Windows.Forms.Label
    Friend WithEvents lbCombineZP As System.Windows.Forms.Label
    Friend WithEvents RectangleShape5 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents edDirZerene As System.Windows.Forms.TextBox
    Friend WithEvents lbDirZerene As System.Windows.Forms.Label
    Friend WithEvents lbZerene As System.Windows.Forms.Label
    Friend WithEvents gbLiveView As System.Windows.Forms.GroupBox
    Friend WithEvents rbLiveViewSemi As System.Windows.Forms.RadioButton
    Friend WithEvents rbLiveViewAuto As System.Windows.Forms.RadioButton
    Friend WithEvents gbHeliconMetodo As System.Windows.Forms.GroupBox
    Friend WithEvents rbHeliconMetodoB As System.Windows.Forms.RadioButton
    Friend WithEvents rbHeliconMetodoA As System.Windows.Forms.RadioButton
    Friend WithEvents lbCombineZPMetodo As System.Windows.Forms.Label
    Friend WithEvents edCombineZPMetodo As System.Windows.Forms.ComboBox
    Friend WithEvents btDebug As System.Windows.Forms.CheckBox
    Friend WithEvents rbHeliconMetodoC As System.Windows.Forms.RadioButton
    Friend WithEvents edZereneMetodo As System.Windows.Forms.ComboBox
    Friend WithEvents lbZereneMetodo As System.Windows.Forms.Label
    Friend WithEvents RectangleShape6 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents lbDepuracion As System.Windows.Forms.Label
    Friend WithEvents btInvertirImagenes As System.Windows.Forms.CheckBox
    Private WithEvents lbEngine As System.Windows.Forms.Label
    Friend WithEvents gbEngineType As System.Windows.Forms.GroupBox
    Private WithEvents rbBipolarB As System.Windows.Forms.RadioButton
    Private WithEvents rbBipolarA As System.Windows.Forms.RadioButton
    Private WithEvents rbUnipolar As System.Windows.Forms.RadioButton
    Private WithEvents rbStackShot As System.Windows.Forms.RadioButton
    Friend WithEvents lbTEms As System.Windows.Forms.Label
    Friend WithEvents edTEstabilizacion As System.Windows.Forms.TextBox
    Friend WithEvents lbTEstabilizacion As System.Windows.Forms.Label
    Friend WithEvents edTamSalida As System.Windows.Forms.ComboBox
    Friend WithEvents lbTamSalida As System.Windows.Forms.Label
End Class

Imports System.ComponentModel
Imports System.Security.AccessControl
Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form
    Implements Observer


    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrincipal))
        Me.btEnviar = New System.Windows.Forms.Button()
        Me.lbFotografia = New System.Windows.Forms.Label()
        Me.lbMovimiento = New System.Windows.Forms.Label()
        Me.lbGrados = New System.Windows.Forms.Label()
        Me.lbFotogramas = New System.Windows.Forms.Label()
        Me.lbTotal = New System.Windows.Forms.Label()
        Me.btCancelar = New System.Windows.Forms.Button()
        Me.listaGrados = New System.Windows.Forms.ComboBox()
        Me.btAntihorario = New System.Windows.Forms.CheckBox()
        Me.btFotografia = New System.Windows.Forms.CheckBox()
        Me.lbDesplazamientomm = New System.Windows.Forms.Label()
        Me.edDesplazamiento = New System.Windows.Forms.TextBox()
        Me.lbDesplazamiento = New System.Windows.Forms.Label()
        Me.lbDesplazamientoTotalmm = New System.Windows.Forms.Label()
        Me.edDesplazamientoTotal = New System.Windows.Forms.TextBox()
        Me.lbDesplazamientoTotal = New System.Windows.Forms.Label()
        Me.DespFotograma = New System.Windows.Forms.TrackBar()
        Me.lbDespMax = New System.Windows.Forms.Label()
        Me.lbDespAct = New System.Windows.Forms.Label()
        Me.lbDespMin = New System.Windows.Forms.Label()
        Me.lbDespMaxmm = New System.Windows.Forms.Label()
        Me.lbPosicionamiento = New System.Windows.Forms.Label()
        Me.lbPosAct = New System.Windows.Forms.Label()
        Me.lbPosFin = New System.Windows.Forms.Label()
        Me.lbPosIni = New System.Windows.Forms.Label()
        Me.lbPosIniTxt = New System.Windows.Forms.Label()
        Me.lbPosFinTxt = New System.Windows.Forms.Label()
        Me.lbPosActTxt = New System.Windows.Forms.Label()
        Me.btSetIni = New System.Windows.Forms.Button()
        Me.btSetFin = New System.Windows.Forms.Button()
        Me.btIrIni = New System.Windows.Forms.Button()
        Me.btIrFin = New System.Windows.Forms.Button()
        Me.UP01 = New System.Windows.Forms.NumericUpDown()
        Me.UP05 = New System.Windows.Forms.NumericUpDown()
        Me.UP10 = New System.Windows.Forms.NumericUpDown()
        Me.UP20 = New System.Windows.Forms.NumericUpDown()
        Me.UP50 = New System.Windows.Forms.NumericUpDown()
        Me.lbUP01 = New System.Windows.Forms.Label()
        Me.lbUP05 = New System.Windows.Forms.Label()
        Me.lbUP10 = New System.Windows.Forms.Label()
        Me.lbUP20 = New System.Windows.Forms.Label()
        Me.lbUP50 = New System.Windows.Forms.Label()
        Me.lbPosActnn = New System.Windows.Forms.Label()
        Me.btPosReset = New System.Windows.Forms.Button()
        Me.lbPosActDiffmm = New System.Windows.Forms.Label()
        Me.lbPosActDiffTxt = New System.Windows.Forms.Label()
        Me.lbPosActDiff = New System.Windows.Forms.Label()
        Me.btUsarValores = New System.Windows.Forms.Button()
        Me.btConfigurar = New System.Windows.Forms.Button()
        Me.lbUP100 = New System.Windows.Forms.Label()
        Me.UP100 = New System.Windows.Forms.NumericUpDown()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.RectangleShape5 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.RectangleShape4 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.LedVerde = New Microsoft.VisualBasic.PowerPacks.OvalShape()
        Me.LedRojo = New Microsoft.VisualBasic.PowerPacks.OvalShape()
        Me.RectangleShape3 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.RectangleShape2 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.RectangleShape1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.lbPasos = New System.Windows.Forms.Label()
        Me.edPasos = New System.Windows.Forms.Label()
        Me.btAtras = New System.Windows.Forms.Button()
        Me.lbUP200 = New System.Windows.Forms.Label()
        Me.UP200 = New System.Windows.Forms.NumericUpDown()
        Me.lbUP500 = New System.Windows.Forms.Label()
        Me.UP500 = New System.Windows.Forms.NumericUpDown()
        Me.btBloqueoEspejo = New System.Windows.Forms.CheckBox()
        Me.edCamara = New System.Windows.Forms.TextBox()
        Me.lbCalidadImagen = New System.Windows.Forms.Label()
        Me.ImageQualityCmb = New System.Windows.Forms.ComboBox()
        Me.InfoTextBox = New System.Windows.Forms.TextBox()
        Me.ExposureCompCmb = New System.Windows.Forms.ComboBox()
        Me.lnCompensacionExposicion = New System.Windows.Forms.Label()
        Me.MeteringModeCmb = New System.Windows.Forms.ComboBox()
        Me.lbModoMedicion = New System.Windows.Forms.Label()
        Me.TvCmb = New System.Windows.Forms.ComboBox()
        Me.AvCmb = New System.Windows.Forms.ComboBox()
        Me.ISOSpeedCmb = New System.Windows.Forms.ComboBox()
        Me.AEModeCmb = New System.Windows.Forms.ComboBox()
        Me.lbTv = New System.Windows.Forms.Label()
        Me.lbAv = New System.Windows.Forms.Label()
        Me.lbISO = New System.Windows.Forms.Label()
        Me.lbModoAE = New System.Windows.Forms.Label()
        Me.TakeBtn = New System.Windows.Forms.Button()
        Me.lbCamara = New System.Windows.Forms.Label()
        Me.lbTituloCamara = New System.Windows.Forms.Label()
        Me.lbEstado = New System.Windows.Forms.Label()
        Me.btConectarCamara = New System.Windows.Forms.Button()
        Me.Balance = New System.Windows.Forms.ComboBox()
        Me.lbBalanceBlancos = New System.Windows.Forms.Label()
        Me.Temperatura = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btLiveView = New System.Windows.Forms.CheckBox()
        Me.lbApilado = New System.Windows.Forms.Label()
        Me.btApilado = New System.Windows.Forms.CheckBox()
        Me.verAddFotografias = New System.Windows.Forms.GroupBox()
        Me.lbAddTotal = New System.Windows.Forms.Label()
        Me.BarraProgreso = New System.Windows.Forms.PictureBox()
        Me.edFotogramas = New System.Windows.Forms.NumericUpDown()
        Me.btFoto = New System.Windows.Forms.Button()
        Me.btRecortar = New System.Windows.Forms.CheckBox()
        Me.rbApiladoHelicon = New System.Windows.Forms.CheckBox()
        Me.rbApiladoCombineZP = New System.Windows.Forms.CheckBox()
        Me.rbApiladoZerene = New System.Windows.Forms.CheckBox()
        Me.btSubStackCombineZP = New System.Windows.Forms.CheckBox()
        Me.btSubStackZerene = New System.Windows.Forms.CheckBox()
        Me.btSubStackHelicon = New System.Windows.Forms.CheckBox()
        Me.Imagen = New System.Windows.Forms.PictureBox()
        Me.ImagenOriginal = New System.Windows.Forms.PictureBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.DespFotograma, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UP01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UP05, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UP10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UP20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UP50, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UP100, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UP200, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UP500, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.verAddFotografias.SuspendLayout()
        CType(Me.BarraProgreso, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.edFotogramas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Imagen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImagenOriginal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btEnviar
        '
        resources.ApplyResources(Me.btEnviar, "btEnviar")
        Me.btEnviar.Name = "btEnviar"
        Me.ToolTip.SetToolTip(Me.btEnviar, resources.GetString("btEnviar.ToolTip"))
        Me.btEnviar.UseVisualStyleBackColor = True
        '
        'lbFotografia
        '
        resources.ApplyResources(Me.lbFotografia, "lbFotografia")
        Me.lbFotografia.Name = "lbFotografia"
        Me.ToolTip.SetToolTip(Me.lbFotografia, resources.GetString("lbFotografia.ToolTip"))
        '
        'lbMovimiento
        '
        resources.ApplyResources(Me.lbMovimiento, "lbMovimiento")
        Me.lbMovimiento.Name = "lbMovimiento"
        Me.ToolTip.SetToolTip(Me.lbMovimiento, resources.GetString("lbMovimiento.ToolTip"))
        '
        'lbGrados
        '
        resources.ApplyResources(Me.lbGrados, "lbGrados")
        Me.lbGrados.Name = "lbGrados"
        Me.ToolTip.SetToolTip(Me.lbGrados, resources.GetString("lbGrados.ToolTip"))
        '
        'lbFotogramas
        '
        resources.ApplyResources(Me.lbFotogramas, "lbFotogramas")
        Me.lbFotogramas.Name = "lbFotogramas"
        Me.ToolTip.SetToolTip(Me.lbFotogramas, resources.GetString("lbFotogramas.ToolTip"))
        '
        'lbTotal
        '
        resources.ApplyResources(Me.lbTotal, "lbTotal")
        Me.lbTotal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbTotal.Name = "lbTotal"
        Me.ToolTip.SetToolTip(Me.lbTotal, resources.GetString("lbTotal.ToolTip"))
        '
        'btCancelar
        '
        resources.ApplyResources(Me.btCancelar, "btCancelar")
        Me.btCancelar.Name = "btCancelar"
        Me.ToolTip.SetToolTip(Me.btCancelar, resources.GetString("btCancelar.ToolTip"))
        Me.btCancelar.UseVisualStyleBackColor = True
        '
        'listaGrados
        '
        resources.ApplyResources(Me.listaGrados, "listaGrados")
        Me.listaGrados.FormattingEnabled = True
        Me.listaGrados.Name = "listaGrados"
        Me.ToolTip.SetToolTip(Me.listaGrados, resources.GetString("listaGrados.ToolTip"))
        '
        'btAntihorario
        '
        resources.ApplyResources(Me.btAntihorario, "btAntihorario")
        Me.btAntihorario.Name = "btAntihorario"
        Me.ToolTip.SetToolTip(Me.btAntihorario, resources.GetString("btAntihorario.ToolTip"))
        Me.btAntihorario.UseVisualStyleBackColor = True
        '
        'btFotografia
        '
        resources.ApplyResources(Me.btFotografia, "btFotografia")
        Me.btFotografia.Checked = True
        Me.btFotografia.CheckState = System.Windows.Forms.CheckState.Checked
        Me.btFotografia.Name = "btFotografia"
        Me.ToolTip.SetToolTip(Me.btFotografia, resources.GetString("btFotografia.ToolTip"))
        Me.btFotografia.UseVisualStyleBackColor = True
        '
        'lbDesplazamientomm
        '
        resources.ApplyResources(Me.lbDesplazamientomm, "lbDesplazamientomm")
        Me.lbDesplazamientomm.Name = "lbDesplazamientomm"
        Me.ToolTip.SetToolTip(Me.lbDesplazamientomm, resources.GetString("lbDesplazamientomm.ToolTip"))
        '
        'edDesplazamiento
        '
        resources.ApplyResources(Me.edDesplazamiento, "edDesplazamiento")
        Me.edDesplazamiento.Name = "edDesplazamiento"
        Me.ToolTip.SetToolTip(Me.edDesplazamiento, resources.GetString("edDesplazamiento.ToolTip"))
        '
        'lbDesplazamiento
        '
        resources.ApplyResources(Me.lbDesplazamiento, "lbDesplazamiento")
        Me.lbDesplazamiento.Name = "lbDesplazamiento"
        Me.ToolTip.SetToolTip(Me.lbDesplazamiento, resources.GetString("lbDesplazamiento.ToolTip"))
        '
        'lbDesplazamientoTotalmm
        '
        resources.ApplyResources(Me.lbDesplazamientoTotalmm, "lbDesplazamientoTotalmm")
        Me.lbDesplazamientoTotalmm.Name = "lbDesplazamientoTotalmm"
        Me.ToolTip.SetToolTip(Me.lbDesplazamientoTotalmm, resources.GetString("lbDesplazamientoTotalmm.ToolTip"))
        '
        'edDesplazamientoTotal
        '
        resources.ApplyResources(Me.edDesplazamientoTotal, "edDesplazamientoTotal")
        Me.edDesplazamientoTotal.Name = "edDesplazamientoTotal"
        Me.ToolTip.SetToolTip(Me.edDesplazamientoTotal, resources.GetString("edDesplazamientoTotal.ToolTip"))
        '
        'lbDesplazamientoTotal
        '
        resources.ApplyResources(Me.lbDesplazamientoTotal, "lbDesplazamientoTotal")
        Me.lbDesplazamientoTotal.Name = "lbDesplazamientoTotal"
        Me.ToolTip.SetToolTip(Me.lbDesplazamientoTotal, resources.GetString("lbDesplazamientoTotal.ToolTip"))
        '
        'DespFotograma
        '
        resources.ApplyResources(Me.DespFotograma, "DespFotograma")
        Me.DespFotograma.LargeChange = 1
        Me.DespFotograma.Maximum = 24
        Me.DespFotograma.Minimum = 1
        Me.DespFotograma.Name = "DespFotograma"
        Me.ToolTip.SetToolTip(Me.DespFotograma, resources.GetString("DespFotograma.ToolTip"))
        Me.DespFotograma.Value = 1
        '
        'lbDespMax
        '
        resources.ApplyResources(Me.lbDespMax, "lbDespMax")
        Me.lbDespMax.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbDespMax.Name = "lbDespMax"
        Me.ToolTip.SetToolTip(Me.lbDespMax, resources.GetString("lbDespMax.ToolTip"))
        '
        'lbDespAct
        '
        resources.ApplyResources(Me.lbDespAct, "lbDespAct")
        Me.lbDespAct.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbDespAct.Name = "lbDespAct"
        Me.ToolTip.SetToolTip(Me.lbDespAct, resources.GetString("lbDespAct.ToolTip"))
        '
        'lbDespMin
        '
        resources.ApplyResources(Me.lbDespMin, "lbDespMin")
        Me.lbDespMin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbDespMin.Name = "lbDespMin"
        Me.ToolTip.SetToolTip(Me.lbDespMin, resources.GetString("lbDespMin.ToolTip"))
        '
        'lbDespMaxmm
        '
        resources.ApplyResources(Me.lbDespMaxmm, "lbDespMaxmm")
        Me.lbDespMaxmm.Name = "lbDespMaxmm"
        Me.ToolTip.SetToolTip(Me.lbDespMaxmm, resources.GetString("lbDespMaxmm.ToolTip"))
        '
        'lbPosicionamiento
        '
        resources.ApplyResources(Me.lbPosicionamiento, "lbPosicionamiento")
        Me.lbPosicionamiento.Name = "lbPosicionamiento"
        Me.ToolTip.SetToolTip(Me.lbPosicionamiento, resources.GetString("lbPosicionamiento.ToolTip"))
        '
        'lbPosAct
        '
        resources.ApplyResources(Me.lbPosAct, "lbPosAct")
        Me.lbPosAct.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbPosAct.Name = "lbPosAct"
        Me.ToolTip.SetToolTip(Me.lbPosAct, resources.GetString("lbPosAct.ToolTip"))
        '
        'lbPosFin
        '
        resources.ApplyResources(Me.lbPosFin, "lbPosFin")
        Me.lbPosFin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbPosFin.Name = "lbPosFin"
        Me.ToolTip.SetToolTip(Me.lbPosFin, resources.GetString("lbPosFin.ToolTip"))
        '
        'lbPosIni
        '
        resources.ApplyResources(Me.lbPosIni, "lbPosIni")
        Me.lbPosIni.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbPosIni.Name = "lbPosIni"
        Me.ToolTip.SetToolTip(Me.lbPosIni, resources.GetString("lbPosIni.ToolTip"))
        '
        'lbPosIniTxt
        '
        resources.ApplyResources(Me.lbPosIniTxt, "lbPosIniTxt")
        Me.lbPosIniTxt.Name = "lbPosIniTxt"
        Me.ToolTip.SetToolTip(Me.lbPosIniTxt, resources.GetString("lbPosIniTxt.ToolTip"))
        '
        'lbPosFinTxt
        '
        resources.ApplyResources(Me.lbPosFinTxt, "lbPosFinTxt")
        Me.lbPosFinTxt.Name = "lbPosFinTxt"
        Me.ToolTip.SetToolTip(Me.lbPosFinTxt, resources.GetString("lbPosFinTxt.ToolTip"))
        '
        'lbPosActTxt
        '
        resources.ApplyResources(Me.lbPosActTxt, "lbPosActTxt")
        Me.lbPosActTxt.Name = "lbPosActTxt"
        Me.ToolTip.SetToolTip(Me.lbPosActTxt, resources.GetString("lbPosActTxt.ToolTip"))
        '
        'btSetIni
        '
        resources.ApplyResources(Me.btSetIni, "btSetIni")
        Me.btSetIni.Name = "btSetIni"
        Me.ToolTip.SetToolTip(Me.btSetIni, resources.GetString("btSetIni.ToolTip"))
        Me.btSetIni.UseVisualStyleBackColor = True
        '
        'btSetFin
        '
        resources.ApplyResources(Me.btSetFin, "btSetFin")
        Me.btSetFin.Name = "btSetFin"
        Me.ToolTip.SetToolTip(Me.btSetFin, resources.GetString("btSetFin.ToolTip"))
        Me.btSetFin.UseVisualStyleBackColor = True
        '
        'btIrIni
        '
        resources.ApplyResources(Me.btIrIni, "btIrIni")
        Me.btIrIni.Name = "btIrIni"
        Me.ToolTip.SetToolTip(Me.btIrIni, resources.GetString("btIrIni.ToolTip"))
        Me.btIrIni.UseVisualStyleBackColor = True
        '
        'btIrFin
        '
        resources.ApplyResources(Me.btIrFin, "btIrFin")
        Me.btIrFin.Name = "btIrFin"
        Me.ToolTip.SetToolTip(Me.btIrFin, resources.GetString("btIrFin.ToolTip"))
        Me.btIrFin.UseVisualStyleBackColor = True
        '
        'UP01
        '
        resources.ApplyResources(Me.UP01, "UP01")
        Me.UP01.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.UP01.Minimum = New Decimal(New Integer() {10000000, 0, 0, -2147483648})
        Me.UP01.Name = "UP01"
        Me.ToolTip.SetToolTip(Me.UP01, resources.GetString("UP01.ToolTip"))
        '
        'UP05
        '
        resources.ApplyResources(Me.UP05, "UP05")
        Me.UP05.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.UP05.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.UP05.Minimum = New Decimal(New Integer() {10000000, 0, 0, -2147483648})
        Me.UP05.Name = "UP05"
        Me.ToolTip.SetToolTip(Me.UP05, resources.GetString("UP05.ToolTip"))
        '
        'UP10
        '
        resources.ApplyResources(Me.UP10, "UP10")
        Me.UP10.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.UP10.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.UP10.Minimum = New Decimal(New Integer() {10000000, 0, 0, -2147483648})
        Me.UP10.Name = "UP10"
        Me.ToolTip.SetToolTip(Me.UP10, resources.GetString("UP10.ToolTip"))
        '
        'UP20
        '
        resources.ApplyResources(Me.UP20, "UP20")
        Me.UP20.Increment = New Decimal(New Integer() {20, 0, 0, 0})
        Me.UP20.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.UP20.Minimum = New Decimal(New Integer() {10000000, 0, 0, -2147483648})
        Me.UP20.Name = "UP20"
        Me.ToolTip.SetToolTip(Me.UP20, resources.GetString("UP20.ToolTip"))
        '
        'UP50
        '
        resources.ApplyResources(Me.UP50, "UP50")
        Me.UP50.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.UP50.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.UP50.Minimum = New Decimal(New Integer() {10000000, 0, 0, -2147483648})
        Me.UP50.Name = "UP50"
        Me.ToolTip.SetToolTip(Me.UP50, resources.GetString("UP50.ToolTip"))
        '
        'lbUP01
        '
        resources.ApplyResources(Me.lbUP01, "lbUP01")
        Me.lbUP01.Name = "lbUP01"
        Me.ToolTip.SetToolTip(Me.lbUP01, resources.GetString("lbUP01.ToolTip"))
        '
        'lbUP05
        '
        resources.ApplyResources(Me.lbUP05, "lbUP05")
        Me.lbUP05.Name = "lbUP05"
        Me.ToolTip.SetToolTip(Me.lbUP05, resources.GetString("lbUP05.ToolTip"))
        '
        'lbUP10
        '
        resources.ApplyResources(Me.lbUP10, "lbUP10")
        Me.lbUP10.Name = "lbUP10"
        Me.ToolTip.SetToolTip(Me.lbUP10, resources.GetString("lbUP10.ToolTip"))
        '
        'lbUP20
        '
        resources.ApplyResources(Me.lbUP20, "lbUP20")
        Me.lbUP20.Name = "lbUP20"
        Me.ToolTip.SetToolTip(Me.lbUP20, resources.GetString("lbUP20.ToolTip"))
        '
        'lbUP50
        '
        resources.ApplyResources(Me.lbUP50, "lbUP50")
        Me.lbUP50.Name = "lbUP50"
        Me.ToolTip.SetToolTip(Me.lbUP50, resources.GetString("lbUP50.ToolTip"))
        '
        'lbPosActnn
        '
        resources.ApplyResources(Me.lbPosActnn, "lbPosActnn")
        Me.lbPosActnn.Name = "lbPosActnn"
        Me.ToolTip.SetToolTip(Me.lbPosActnn, resources.GetString("lbPosActnn.ToolTip"))
        '
        'btPosReset
        '
        resources.ApplyResources(Me.btPosReset, "btPosReset")
        Me.btPosReset.Name = "btPosReset"
        Me.ToolTip.SetToolTip(Me.btPosReset, resources.GetString("btPosReset.ToolTip"))
        Me.btPosReset.UseVisualStyleBackColor = True
        '
        'lbPosActDiffmm
        '
        resources.ApplyResources(Me.lbPosActDiffmm, "lbPosActDiffmm")
        Me.lbPosActDiffmm.Name = "lbPosActDiffmm"
        Me.ToolTip.SetToolTip(Me.lbPosActDiffmm, resources.GetString("lbPosActDiffmm.ToolTip"))
        '
        'lbPosActDiffTxt
        '
        resources.ApplyResources(Me.lbPosActDiffTxt, "lbPosActDiffTxt")
        Me.lbPosActDiffTxt.Name = "lbPosActDiffTxt"
        Me.ToolTip.SetToolTip(Me.lbPosActDiffTxt, resources.GetString("lbPosActDiffTxt.ToolTip"))
        '
        'lbPosActDiff
        '
        resources.ApplyResources(Me.lbPosActDiff, "lbPosActDiff")
        Me.lbPosActDiff.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbPosActDiff.Name = "lbPosActDiff"
        Me.ToolTip.SetToolTip(Me.lbPosActDiff, resources.GetString("lbPosActDiff.ToolTip"))
        '
        'btUsarValores
        '
        resources.ApplyResources(Me.btUsarValores, "btUsarValores")
        Me.btUsarValores.Name = "btUsarValores"
        Me.ToolTip.SetToolTip(Me.btUsarValores, resources.GetString("btUsarValores.ToolTip"))
        Me.btUsarValores.UseVisualStyleBackColor = True
        '
        'btConfigurar
        '
        resources.ApplyResources(Me.btConfigurar, "btConfigurar")
        Me.btConfigurar.Name = "btConfigurar"
        Me.ToolTip.SetToolTip(Me.btConfigurar, resources.GetString("btConfigurar.ToolTip"))
        Me.btConfigurar.UseVisualStyleBackColor = True
        '
        'lbUP100
        '
        resources.ApplyResources(Me.lbUP100, "lbUP100")
        Me.lbUP100.Name = "lbUP100"
        Me.ToolTip.SetToolTip(Me.lbUP100, resources.GetString("lbUP100.ToolTip"))
        '
        'UP100
        '
        resources.ApplyResources(Me.UP100, "UP100")
        Me.UP100.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.UP100.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.UP100.Minimum = New Decimal(New Integer() {10000000, 0, 0, -2147483648})
        Me.UP100.Name = "UP100"
        Me.ToolTip.SetToolTip(Me.UP100, resources.GetString("UP100.ToolTip"))
        '
        'ShapeContainer1
        '
        resources.ApplyResources(Me.ShapeContainer1, "ShapeContainer1")
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.RectangleShape5, Me.RectangleShape4, Me.LedVerde, Me.LedRojo, Me.RectangleShape3, Me.RectangleShape2, Me.RectangleShape1})
        Me.ShapeContainer1.TabStop = False
        Me.ToolTip.SetToolTip(Me.ShapeContainer1, resources.GetString("ShapeContainer1.ToolTip"))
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
        'LedVerde
        '
        resources.ApplyResources(Me.LedVerde, "LedVerde")
        Me.LedVerde.Name = "LedVerde"
        '
        'LedRojo
        '
        resources.ApplyResources(Me.LedRojo, "LedRojo")
        Me.LedRojo.Name = "LedRojo"
        '
        'RectangleShape3
        '
        resources.ApplyResources(Me.RectangleShape3, "RectangleShape3")
        Me.RectangleShape3.Name = "RectangleShape3"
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
        'lbPasos
        '
        resources.ApplyResources(Me.lbPasos, "lbPasos")
        Me.lbPasos.Name = "lbPasos"
        Me.ToolTip.SetToolTip(Me.lbPasos, resources.GetString("lbPasos.ToolTip"))
        '
        'edPasos
        '
        resources.ApplyResources(Me.edPasos, "edPasos")
        Me.edPasos.Name = "edPasos"
        Me.ToolTip.SetToolTip(Me.edPasos, resources.GetString("edPasos.ToolTip"))
        '
        'btAtras
        '
        resources.ApplyResources(Me.btAtras, "btAtras")
        Me.btAtras.Name = "btAtras"
        Me.ToolTip.SetToolTip(Me.btAtras, resources.GetString("btAtras.ToolTip"))
        Me.btAtras.UseVisualStyleBackColor = True
        '
        'lbUP200
        '
        resources.ApplyResources(Me.lbUP200, "lbUP200")
        Me.lbUP200.Name = "lbUP200"
        Me.ToolTip.SetToolTip(Me.lbUP200, resources.GetString("lbUP200.ToolTip"))
        '
        'UP200
        '
        resources.ApplyResources(Me.UP200, "UP200")
        Me.UP200.Increment = New Decimal(New Integer() {200, 0, 0, 0})
        Me.UP200.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.UP200.Minimum = New Decimal(New Integer() {10000000, 0, 0, -2147483648})
        Me.UP200.Name = "UP200"
        Me.ToolTip.SetToolTip(Me.UP200, resources.GetString("UP200.ToolTip"))
        '
        'lbUP500
        '
        resources.ApplyResources(Me.lbUP500, "lbUP500")
        Me.lbUP500.Name = "lbUP500"
        Me.ToolTip.SetToolTip(Me.lbUP500, resources.GetString("lbUP500.ToolTip"))
        '
        'UP500
        '
        resources.ApplyResources(Me.UP500, "UP500")
        Me.UP500.Increment = New Decimal(New Integer() {500, 0, 0, 0})
        Me.UP500.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.UP500.Minimum = New Decimal(New Integer() {10000000, 0, 0, -2147483648})
        Me.UP500.Name = "UP500"
        Me.ToolTip.SetToolTip(Me.UP500, resources.GetString("UP500.ToolTip"))
        '
        'btBloqueoEspejo
        '
        resources.ApplyResources(Me.btBloqueoEspejo, "btBloqueoEspejo")
        Me.btBloqueoEspejo.BackColor = System.Drawing.Color.Transparent
        Me.btBloqueoEspejo.Checked = True
        Me.btBloqueoEspejo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.btBloqueoEspejo.Name = "btBloqueoEspejo"
        Me.ToolTip.SetToolTip(Me.btBloqueoEspejo, resources.GetString("btBloqueoEspejo.ToolTip"))
        Me.btBloqueoEspejo.UseVisualStyleBackColor = False
        '
        'edCamara
        '
        resources.ApplyResources(Me.edCamara, "edCamara")
        Me.edCamara.BackColor = System.Drawing.SystemColors.Window
        Me.edCamara.Name = "edCamara"
        Me.ToolTip.SetToolTip(Me.edCamara, resources.GetString("edCamara.ToolTip"))
        '
        'lbCalidadImagen
        '
        resources.ApplyResources(Me.lbCalidadImagen, "lbCalidadImagen")
        Me.lbCalidadImagen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbCalidadImagen.Name = "lbCalidadImagen"
        Me.ToolTip.SetToolTip(Me.lbCalidadImagen, resources.GetString("lbCalidadImagen.ToolTip"))
        '
        'ImageQualityCmb
        '
        resources.ApplyResources(Me.ImageQualityCmb, "ImageQualityCmb")
        Me.ImageQualityCmb.Name = "ImageQualityCmb"
        Me.ToolTip.SetToolTip(Me.ImageQualityCmb, resources.GetString("ImageQualityCmb.ToolTip"))
        '
        'InfoTextBox
        '
        resources.ApplyResources(Me.InfoTextBox, "InfoTextBox")
        Me.InfoTextBox.BackColor = System.Drawing.SystemColors.Control
        Me.InfoTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InfoTextBox.Name = "InfoTextBox"
        Me.ToolTip.SetToolTip(Me.InfoTextBox, resources.GetString("InfoTextBox.ToolTip"))
        '
        'ExposureCompCmb
        '
        resources.ApplyResources(Me.ExposureCompCmb, "ExposureCompCmb")
        Me.ExposureCompCmb.Name = "ExposureCompCmb"
        Me.ToolTip.SetToolTip(Me.ExposureCompCmb, resources.GetString("ExposureCompCmb.ToolTip"))
        '
        'lnCompensacionExposicion
        '
        resources.ApplyResources(Me.lnCompensacionExposicion, "lnCompensacionExposicion")
        Me.lnCompensacionExposicion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lnCompensacionExposicion.Name = "lnCompensacionExposicion"
        Me.ToolTip.SetToolTip(Me.lnCompensacionExposicion, resources.GetString("lnCompensacionExposicion.ToolTip"))
        '
        'MeteringModeCmb
        '
        resources.ApplyResources(Me.MeteringModeCmb, "MeteringModeCmb")
        Me.MeteringModeCmb.Name = "MeteringModeCmb"
        Me.ToolTip.SetToolTip(Me.MeteringModeCmb, resources.GetString("MeteringModeCmb.ToolTip"))
        '
        'lbModoMedicion
        '
        resources.ApplyResources(Me.lbModoMedicion, "lbModoMedicion")
        Me.lbModoMedicion.ForeColor = System.Drawing.Color.Black
        Me.lbModoMedicion.Name = "lbModoMedicion"
        Me.ToolTip.SetToolTip(Me.lbModoMedicion, resources.GetString("lbModoMedicion.ToolTip"))
        '
        'TvCmb
        '
        resources.ApplyResources(Me.TvCmb, "TvCmb")
        Me.TvCmb.Name = "TvCmb"
        Me.ToolTip.SetToolTip(Me.TvCmb, resources.GetString("TvCmb.ToolTip"))
        '
        'AvCmb
        '
        resources.ApplyResources(Me.AvCmb, "AvCmb")
        Me.AvCmb.Name = "AvCmb"
        Me.ToolTip.SetToolTip(Me.AvCmb, resources.GetString("AvCmb.ToolTip"))
        '
        'ISOSpeedCmb
        '
        resources.ApplyResources(Me.ISOSpeedCmb, "ISOSpeedCmb")
        Me.ISOSpeedCmb.Name = "ISOSpeedCmb"
        Me.ToolTip.SetToolTip(Me.ISOSpeedCmb, resources.GetString("ISOSpeedCmb.ToolTip"))
        '
        'AEModeCmb
        '
        resources.ApplyResources(Me.AEModeCmb, "AEModeCmb")
        Me.AEModeCmb.Name = "AEModeCmb"
        Me.ToolTip.SetToolTip(Me.AEModeCmb, resources.GetString("AEModeCmb.ToolTip"))
        '
        'lbTv
        '
        resources.ApplyResources(Me.lbTv, "lbTv")
        Me.lbTv.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbTv.Name = "lbTv"
        Me.ToolTip.SetToolTip(Me.lbTv, resources.GetString("lbTv.ToolTip"))
        '
        'lbAv
        '
        resources.ApplyResources(Me.lbAv, "lbAv")
        Me.lbAv.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbAv.Name = "lbAv"
        Me.ToolTip.SetToolTip(Me.lbAv, resources.GetString("lbAv.ToolTip"))
        '
        'lbISO
        '
        resources.ApplyResources(Me.lbISO, "lbISO")
        Me.lbISO.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbISO.Name = "lbISO"
        Me.ToolTip.SetToolTip(Me.lbISO, resources.GetString("lbISO.ToolTip"))
        '
        'lbModoAE
        '
        resources.ApplyResources(Me.lbModoAE, "lbModoAE")
        Me.lbModoAE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbModoAE.Name = "lbModoAE"
        Me.ToolTip.SetToolTip(Me.lbModoAE, resources.GetString("lbModoAE.ToolTip"))
        '
        'TakeBtn
        '
        resources.ApplyResources(Me.TakeBtn, "TakeBtn")
        Me.TakeBtn.Name = "TakeBtn"
        Me.ToolTip.SetToolTip(Me.TakeBtn, resources.GetString("TakeBtn.ToolTip"))
        '
        'lbCamara
        '
        resources.ApplyResources(Me.lbCamara, "lbCamara")
        Me.lbCamara.Name = "lbCamara"
        Me.ToolTip.SetToolTip(Me.lbCamara, resources.GetString("lbCamara.ToolTip"))
        '
        'lbTituloCamara
        '
        resources.ApplyResources(Me.lbTituloCamara, "lbTituloCamara")
        Me.lbTituloCamara.Name = "lbTituloCamara"
        Me.ToolTip.SetToolTip(Me.lbTituloCamara, resources.GetString("lbTituloCamara.ToolTip"))
        '
        'lbEstado
        '
        resources.ApplyResources(Me.lbEstado, "lbEstado")
        Me.lbEstado.Name = "lbEstado"
        Me.ToolTip.SetToolTip(Me.lbEstado, resources.GetString("lbEstado.ToolTip"))
        '
        'btConectarCamara
        '
        resources.ApplyResources(Me.btConectarCamara, "btConectarCamara")
        Me.btConectarCamara.Name = "btConectarCamara"
        Me.ToolTip.SetToolTip(Me.btConectarCamara, resources.GetString("btConectarCamara.ToolTip"))
        '
        'Balance
        '
        resources.ApplyResources(Me.Balance, "Balance")
        Me.Balance.Name = "Balance"
        Me.ToolTip.SetToolTip(Me.Balance, resources.GetString("Balance.ToolTip"))
        '
        'lbBalanceBlancos
        '
        resources.ApplyResources(Me.lbBalanceBlancos, "lbBalanceBlancos")
        Me.lbBalanceBlancos.ForeColor = System.Drawing.Color.Black
        Me.lbBalanceBlancos.Name = "lbBalanceBlancos"
        Me.ToolTip.SetToolTip(Me.lbBalanceBlancos, resources.GetString("lbBalanceBlancos.ToolTip"))
        '
        'Temperatura
        '
        resources.ApplyResources(Me.Temperatura, "Temperatura")
        Me.Temperatura.Name = "Temperatura"
        Me.ToolTip.SetToolTip(Me.Temperatura, resources.GetString("Temperatura.ToolTip"))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Name = "Label2"
        Me.ToolTip.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'btLiveView
        '
        resources.ApplyResources(Me.btLiveView, "btLiveView")
        Me.btLiveView.BackColor = System.Drawing.SystemColors.Control
        Me.btLiveView.Name = "btLiveView"
        Me.ToolTip.SetToolTip(Me.btLiveView, resources.GetString("btLiveView.ToolTip"))
        Me.btLiveView.UseVisualStyleBackColor = False
        '
        'lbApilado
        '
        resources.ApplyResources(Me.lbApilado, "lbApilado")
        Me.lbApilado.Name = "lbApilado"
        Me.ToolTip.SetToolTip(Me.lbApilado, resources.GetString("lbApilado.ToolTip"))
        '
        'btApilado
        '
        resources.ApplyResources(Me.btApilado, "btApilado")
        Me.btApilado.Checked = True
        Me.btApilado.CheckState = System.Windows.Forms.CheckState.Checked
        Me.btApilado.Name = "btApilado"
        Me.ToolTip.SetToolTip(Me.btApilado, resources.GetString("btApilado.ToolTip"))
        Me.btApilado.UseVisualStyleBackColor = True
        '
        'verAddFotografias
        '
        resources.ApplyResources(Me.verAddFotografias, "verAddFotografias")
        Me.verAddFotografias.Controls.Add(Me.lbAddTotal)
        Me.verAddFotografias.Controls.Add(Me.BarraProgreso)
        Me.verAddFotografias.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.verAddFotografias.Name = "verAddFotografias"
        Me.verAddFotografias.TabStop = False
        Me.ToolTip.SetToolTip(Me.verAddFotografias, resources.GetString("verAddFotografias.ToolTip"))
        '
        'lbAddTotal
        '
        resources.ApplyResources(Me.lbAddTotal, "lbAddTotal")
        Me.lbAddTotal.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbAddTotal.Name = "lbAddTotal"
        Me.ToolTip.SetToolTip(Me.lbAddTotal, resources.GetString("lbAddTotal.ToolTip"))
        '
        'BarraProgreso
        '
        resources.ApplyResources(Me.BarraProgreso, "BarraProgreso")
        Me.BarraProgreso.BackColor = System.Drawing.Color.Transparent
        Me.BarraProgreso.Name = "BarraProgreso"
        Me.BarraProgreso.TabStop = False
        Me.ToolTip.SetToolTip(Me.BarraProgreso, resources.GetString("BarraProgreso.ToolTip"))
        '
        'edFotogramas
        '
        resources.ApplyResources(Me.edFotogramas, "edFotogramas")
        Me.edFotogramas.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.edFotogramas.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.edFotogramas.Name = "edFotogramas"
        Me.ToolTip.SetToolTip(Me.edFotogramas, resources.GetString("edFotogramas.ToolTip"))
        Me.edFotogramas.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btFoto
        '
        resources.ApplyResources(Me.btFoto, "btFoto")
        Me.btFoto.Name = "btFoto"
        Me.ToolTip.SetToolTip(Me.btFoto, resources.GetString("btFoto.ToolTip"))
        '
        'btRecortar
        '
        resources.ApplyResources(Me.btRecortar, "btRecortar")
        Me.btRecortar.BackColor = System.Drawing.Color.Transparent
        Me.btRecortar.Name = "btRecortar"
        Me.ToolTip.SetToolTip(Me.btRecortar, resources.GetString("btRecortar.ToolTip"))
        Me.btRecortar.UseVisualStyleBackColor = False
        '
        'rbApiladoHelicon
        '
        resources.ApplyResources(Me.rbApiladoHelicon, "rbApiladoHelicon")
        Me.rbApiladoHelicon.Name = "rbApiladoHelicon"
        Me.ToolTip.SetToolTip(Me.rbApiladoHelicon, resources.GetString("rbApiladoHelicon.ToolTip"))
        Me.rbApiladoHelicon.UseVisualStyleBackColor = True
        '
        'rbApiladoCombineZP
        '
        resources.ApplyResources(Me.rbApiladoCombineZP, "rbApiladoCombineZP")
        Me.rbApiladoCombineZP.Name = "rbApiladoCombineZP"
        Me.ToolTip.SetToolTip(Me.rbApiladoCombineZP, resources.GetString("rbApiladoCombineZP.ToolTip"))
        Me.rbApiladoCombineZP.UseVisualStyleBackColor = True
        '
        'rbApiladoZerene
        '
        resources.ApplyResources(Me.rbApiladoZerene, "rbApiladoZerene")
        Me.rbApiladoZerene.Name = "rbApiladoZerene"
        Me.ToolTip.SetToolTip(Me.rbApiladoZerene, resources.GetString("rbApiladoZerene.ToolTip"))
        Me.rbApiladoZerene.UseVisualStyleBackColor = True
        '
        'btSubStackCombineZP
        '
        resources.ApplyResources(Me.btSubStackCombineZP, "btSubStackCombineZP")
        Me.btSubStackCombineZP.BackColor = System.Drawing.SystemColors.Control
        Me.btSubStackCombineZP.Image = My.Resources.SubApilado
        Me.btSubStackCombineZP.Name = "btSubStackCombineZP"
        Me.ToolTip.SetToolTip(Me.btSubStackCombineZP, resources.GetString("btSubStackCombineZP.ToolTip"))
        Me.btSubStackCombineZP.UseVisualStyleBackColor = False
        '
        'btSubStackZerene
        '
        resources.ApplyResources(Me.btSubStackZerene, "btSubStackZerene")
        Me.btSubStackZerene.BackColor = System.Drawing.SystemColors.Control
        Me.btSubStackZerene.Image = My.Resources.SubApilado
        Me.btSubStackZerene.Name = "btSubStackZerene"
        Me.ToolTip.SetToolTip(Me.btSubStackZerene, resources.GetString("btSubStackZerene.ToolTip"))
        Me.btSubStackZerene.UseVisualStyleBackColor = False
        '
        'btSubStackHelicon
        '
        resources.ApplyResources(Me.btSubStackHelicon, "btSubStackHelicon")
        Me.btSubStackHelicon.BackColor = System.Drawing.SystemColors.Control
        Me.btSubStackHelicon.Image = My.Resources.SubApilado
        Me.btSubStackHelicon.Name = "btSubStackHelicon"
        Me.ToolTip.SetToolTip(Me.btSubStackHelicon, resources.GetString("btSubStackHelicon.ToolTip"))
        Me.btSubStackHelicon.UseVisualStyleBackColor = False
        '
        'Imagen
        '
        resources.ApplyResources(Me.Imagen, "Imagen")
        Me.Imagen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Imagen.Name = "Imagen"
        Me.Imagen.TabStop = False
        Me.ToolTip.SetToolTip(Me.Imagen, resources.GetString("Imagen.ToolTip"))
        '
        'ImagenOriginal
        '
        resources.ApplyResources(Me.ImagenOriginal, "ImagenOriginal")
        Me.ImagenOriginal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ImagenOriginal.Name = "ImagenOriginal"
        Me.ImagenOriginal.TabStop = False
        Me.ToolTip.SetToolTip(Me.ImagenOriginal, resources.GetString("ImagenOriginal.ToolTip"))
        '
        'frmPrincipal
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btSubStackZerene)
        Me.Controls.Add(Me.btSubStackCombineZP)
        Me.Controls.Add(Me.btSubStackHelicon)
        Me.Controls.Add(Me.rbApiladoZerene)
        Me.Controls.Add(Me.rbApiladoCombineZP)
        Me.Controls.Add(Me.rbApiladoHelicon)
        Me.Controls.Add(Me.btRecortar)
        Me.Controls.Add(Me.btFoto)
        Me.Controls.Add(Me.edFotogramas)
        Me.Controls.Add(Me.verAddFotografias)
        Me.Controls.Add(Me.Imagen)
        Me.Controls.Add(Me.btApilado)
        Me.Controls.Add(Me.lbApilado)
        Me.Controls.Add(Me.btLiveView)
        Me.Controls.Add(Me.Temperatura)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Balance)
        Me.Controls.Add(Me.lbBalanceBlancos)
        Me.Controls.Add(Me.ImagenOriginal)
        Me.Controls.Add(Me.btConectarCamara)
        Me.Controls.Add(Me.lbEstado)
        Me.Controls.Add(Me.lbTituloCamara)
        Me.Controls.Add(Me.edCamara)
        Me.Controls.Add(Me.lbCalidadImagen)
        Me.Controls.Add(Me.ImageQualityCmb)
        Me.Controls.Add(Me.InfoTextBox)
        Me.Controls.Add(Me.ExposureCompCmb)
        Me.Controls.Add(Me.lnCompensacionExposicion)
        Me.Controls.Add(Me.MeteringModeCmb)
        Me.Controls.Add(Me.lbModoMedicion)
        Me.Controls.Add(Me.TvCmb)
        Me.Controls.Add(Me.AvCmb)
        Me.Controls.Add(Me.ISOSpeedCmb)
        Me.Controls.Add(Me.AEModeCmb)
        Me.Controls.Add(Me.lbTv)
        Me.Controls.Add(Me.lbAv)
        Me.Controls.Add(Me.lbISO)
        Me.Controls.Add(Me.lbModoAE)
        Me.Controls.Add(Me.TakeBtn)
        Me.Controls.Add(Me.lbCamara)
        Me.Controls.Add(Me.lbUP500)
        Me.Controls.Add(Me.UP500)
        Me.Controls.Add(Me.lbUP200)
        Me.Controls.Add(Me.UP200)
        Me.Controls.Add(Me.btAtras)
        Me.Controls.Add(Me.edPasos)
        Me.Controls.Add(Me.lbPasos)
        Me.Controls.Add(Me.lbUP100)
        Me.Controls.Add(Me.UP100)
        Me.Controls.Add(Me.btConfigurar)
        Me.Controls.Add(Me.btUsarValores)
        Me.Controls.Add(Me.lbPosActDiffmm)
        Me.Controls.Add(Me.lbPosActDiffTxt)
        Me.Controls.Add(Me.lbPosActDiff)
        Me.Controls.Add(Me.btPosReset)
        Me.Controls.Add(Me.lbPosActnn)
        Me.Controls.Add(Me.lbUP50)
        Me.Controls.Add(Me.lbUP20)
        Me.Controls.Add(Me.lbUP10)
        Me.Controls.Add(Me.lbUP05)
        Me.Controls.Add(Me.lbUP01)
        Me.Controls.Add(Me.UP50)
        Me.Controls.Add(Me.UP20)
        Me.Controls.Add(Me.UP10)
        Me.Controls.Add(Me.UP05)
        Me.Controls.Add(Me.UP01)
        Me.Controls.Add(Me.btIrFin)
        Me.Controls.Add(Me.btIrIni)
        Me.Controls.Add(Me.btSetFin)
        Me.Controls.Add(Me.btSetIni)
        Me.Controls.Add(Me.lbPosActTxt)
        Me.Controls.Add(Me.lbPosFinTxt)
        Me.Controls.Add(Me.lbPosIniTxt)
        Me.Controls.Add(Me.lbPosAct)
        Me.Controls.Add(Me.lbPosFin)
        Me.Controls.Add(Me.lbPosIni)
        Me.Controls.Add(Me.lbPosicionamiento)
        Me.Controls.Add(Me.lbDesplazamientoTotalmm)
        Me.Controls.Add(Me.edDesplazamientoTotal)
        Me.Controls.Add(Me.lbDesplazamientoTotal)
        Me.Controls.Add(Me.lbDesplazamientomm)
        Me.Controls.Add(Me.edDesplazamiento)
        Me.Controls.Add(Me.lbDesplazamiento)
        Me.Controls.Add(Me.btFotografia)
        Me.Controls.Add(Me.btAntihorario)
        Me.Controls.Add(Me.listaGrados)
        Me.Controls.Add(Me.lbTotal)
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.lbFotogramas)
        Me.Controls.Add(Me.lbGrados)
        Me.Controls.Add(Me.lbMovimiento)
        Me.Controls.Add(Me.lbFotografia)
        Me.Controls.Add(Me.btEnviar)
        Me.Controls.Add(Me.lbDespMaxmm)
        Me.Controls.Add(Me.lbDespAct)
        Me.Controls.Add(Me.lbDespMax)
        Me.Controls.Add(Me.lbDespMin)
        Me.Controls.Add(Me.DespFotograma)
        Me.Controls.Add(Me.btBloqueoEspejo)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.Name = "frmPrincipal"
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.DespFotograma, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UP01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UP05, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UP10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UP20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UP50, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UP100, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UP200, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UP500, System.ComponentModel.ISupportInitialize).EndInit()
        Me.verAddFotografias.ResumeLayout(False)
        CType(Me.BarraProgreso, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.edFotogramas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Imagen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImagenOriginal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

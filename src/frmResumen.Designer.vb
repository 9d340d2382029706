Partial Class frmResumen
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmResumen))
		Me.btSalir = New System.Windows.Forms.Button
		Me.ImagenOriginal = New System.Windows.Forms.PictureBox
		Me.btApilar = New System.Windows.Forms.Button
		Me.lbEstado = New System.Windows.Forms.Label
		Me.gbApilamiento = New System.Windows.Forms.GroupBox
		Me.btSubStackZerene = New System.Windows.Forms.CheckBox
		Me.btSubStackHelicon = New System.Windows.Forms.CheckBox
		Me.btSubStackCombineZP = New System.Windows.Forms.CheckBox
		Me.edTamSalida = New System.Windows.Forms.ComboBox
		Me.lbTamSalida = New System.Windows.Forms.Label
		Me.rbApiladoZerene = New System.Windows.Forms.CheckBox
		Me.rbApiladoHelicon = New System.Windows.Forms.CheckBox
		Me.rbApiladoCombineZP = New System.Windows.Forms.CheckBox
		Me.btRecortarAntes = New System.Windows.Forms.CheckBox
		Me.btAddFotos = New System.Windows.Forms.Button
		Me.lbAddFin = New System.Windows.Forms.Label
		Me.edAddFin = New System.Windows.Forms.NumericUpDown
		Me.ListaApilados = New System.Windows.Forms.ListView
		Me.ListaFotos = New System.Windows.Forms.ListView
		Me.btBorrarApilados = New System.Windows.Forms.CheckBox
		Me.btGuardarCfg = New System.Windows.Forms.Button
		Me.lbApilados = New System.Windows.Forms.Label
		Me.lbFotografias = New System.Windows.Forms.Label
		Me.gbHeliconMetodo = New System.Windows.Forms.GroupBox
		Me.rbHeliconMetodoC = New System.Windows.Forms.RadioButton
		Me.rbHeliconMetodoB = New System.Windows.Forms.RadioButton
		Me.rbHeliconMetodoA = New System.Windows.Forms.RadioButton
		Me.lbApilado = New System.Windows.Forms.Label
		Me.edZereneMetodo = New System.Windows.Forms.ComboBox
		Me.lbZereneMetodo = New System.Windows.Forms.Label
		Me.edCombineZPMetodo = New System.Windows.Forms.ComboBox
		Me.lbZerene = New System.Windows.Forms.Label
		Me.lbCombineZPMetodo = New System.Windows.Forms.Label
		Me.lbCombineZP = New System.Windows.Forms.Label
		Me.lbHeliconSuavizado = New System.Windows.Forms.Label
		Me.edHeliconSuavizado = New System.Windows.Forms.NumericUpDown
		Me.lbHeliconRadio = New System.Windows.Forms.Label
		Me.lbHeliconMetodo = New System.Windows.Forms.Label
		Me.edHeliconRadio = New System.Windows.Forms.NumericUpDown
		Me.lbHeliconFocus = New System.Windows.Forms.Label
		Me.btTituloResumen = New System.Windows.Forms.Label
		Me.edResumen = New System.Windows.Forms.Label
		Me.lbResumen = New System.Windows.Forms.Label
		Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
		Me.RectangleShape5 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
		Me.RectangleShape4 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
		Me.RectangleShape2 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
		Me.RectangleShape3 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
		Me.RectangleShape6 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
		Me.RectangleShape1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
		Me.btCuadricula = New System.Windows.Forms.CheckBox
		Me.gbFiltros = New System.Windows.Forms.GroupBox
		Me.btPrevisualizarRecorte = New System.Windows.Forms.CheckBox
		Me.btAccionRecortar = New System.Windows.Forms.Button
		Me.btRecortar = New System.Windows.Forms.CheckBox
		Me.lbRecortar = New System.Windows.Forms.Label
		Me.lbEnfocar = New System.Windows.Forms.Label
		Me.btEnfocar = New System.Windows.Forms.CheckBox
		Me.lbTituloEnfocar = New System.Windows.Forms.Label
		Me.edEnfocar = New System.Windows.Forms.TextBox
		Me.Enfocar = New System.Windows.Forms.TrackBar
		Me.btAplicar = New System.Windows.Forms.Button
		Me.btEquilibrioDeColor = New System.Windows.Forms.CheckBox
		Me.btBrilloContraste = New System.Windows.Forms.CheckBox
		Me.btReset = New System.Windows.Forms.Button
		Me.lbEquilibrioDeColor = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Azul = New System.Windows.Forms.TrackBar
		Me.edAzul = New System.Windows.Forms.TextBox
		Me.lbAmarillo = New System.Windows.Forms.Label
		Me.Verde = New System.Windows.Forms.TrackBar
		Me.edVerde = New System.Windows.Forms.TextBox
		Me.edRojo = New System.Windows.Forms.TextBox
		Me.Rojo = New System.Windows.Forms.TrackBar
		Me.lbMagenta = New System.Windows.Forms.Label
		Me.lbCian = New System.Windows.Forms.Label
		Me.btTituloBrilloContraste = New System.Windows.Forms.Label
		Me.edContraste = New System.Windows.Forms.TextBox
		Me.edBrillo = New System.Windows.Forms.TextBox
		Me.Contraste = New System.Windows.Forms.TrackBar
		Me.Brillo = New System.Windows.Forms.TrackBar
		Me.lbContraste = New System.Windows.Forms.Label
		Me.lbBrillo = New System.Windows.Forms.Label
		Me.ImagenOriginalRedim = New System.Windows.Forms.PictureBox
		Me.PictureBox1 = New System.Windows.Forms.PictureBox
		Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
		Me.RectangleShape10 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
		Me.RectangleShape7 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
		Me.RectangleShape8 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
		Me.RectangleShape9 = New Microsoft.VisualBasic.PowerPacks.RectangleShape
		Me.btFiltros = New System.Windows.Forms.CheckBox
		Me.BarraProgreso = New System.Windows.Forms.PictureBox
		Me.Imagen = New System.Windows.Forms.PictureBox
		Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
		CType(Me.ImagenOriginal, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.gbApilamiento.SuspendLayout()
		CType(Me.edAddFin, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.gbHeliconMetodo.SuspendLayout()
		CType(Me.edHeliconSuavizado, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.edHeliconRadio, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.gbFiltros.SuspendLayout()
		CType(Me.Enfocar, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Azul, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Verde, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Rojo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Contraste, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Brillo, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.ImagenOriginalRedim, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.BarraProgreso, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Imagen, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'btSalir
		'
		resources.ApplyResources(Me.btSalir, "btSalir")
		Me.btSalir.Name = "btSalir"
		Me.ToolTip.SetToolTip(Me.btSalir, resources.GetString("btSalir.ToolTip"))
		Me.btSalir.UseVisualStyleBackColor = True
		'
		'ImagenOriginal
		'
		resources.ApplyResources(Me.ImagenOriginal, "ImagenOriginal")
		Me.ImagenOriginal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.ImagenOriginal.Name = "ImagenOriginal"
		Me.ImagenOriginal.TabStop = False
		Me.ToolTip.SetToolTip(Me.ImagenOriginal, resources.GetString("ImagenOriginal.ToolTip"))
		'
		'btApilar
		'
		resources.ApplyResources(Me.btApilar, "btApilar")
		Me.btApilar.Name = "btApilar"
		Me.ToolTip.SetToolTip(Me.btApilar, resources.GetString("btApilar.ToolTip"))
		Me.btApilar.UseVisualStyleBackColor = True
		'
		'lbEstado
		'
		resources.ApplyResources(Me.lbEstado, "lbEstado")
		Me.lbEstado.Name = "lbEstado"
		Me.ToolTip.SetToolTip(Me.lbEstado, resources.GetString("lbEstado.ToolTip"))
		'
		'gbApilamiento
		'
		resources.ApplyResources(Me.gbApilamiento, "gbApilamiento")
		Me.gbApilamiento.Controls.Add(Me.btSubStackZerene)
		Me.gbApilamiento.Controls.Add(Me.btSubStackHelicon)
		Me.gbApilamiento.Controls.Add(Me.btSubStackCombineZP)
		Me.gbApilamiento.Controls.Add(Me.edTamSalida)
		Me.gbApilamiento.Controls.Add(Me.lbTamSalida)
		Me.gbApilamiento.Controls.Add(Me.rbApiladoZerene)
		Me.gbApilamiento.Controls.Add(Me.rbApiladoHelicon)
		Me.gbApilamiento.Controls.Add(Me.rbApiladoCombineZP)
		Me.gbApilamiento.Controls.Add(Me.btRecortarAntes)
		Me.gbApilamiento.Controls.Add(Me.btAddFotos)
		Me.gbApilamiento.Controls.Add(Me.lbAddFin)
		Me.gbApilamiento.Controls.Add(Me.edAddFin)
		Me.gbApilamiento.Controls.Add(Me.ListaApilados)
		Me.gbApilamiento.Controls.Add(Me.ListaFotos)
		Me.gbApilamiento.Controls.Add(Me.btBorrarApilados)
		Me.gbApilamiento.Controls.Add(Me.btGuardarCfg)
		Me.gbApilamiento.Controls.Add(Me.lbApilados)
		Me.gbApilamiento.Controls.Add(Me.lbFotografias)
		Me.gbApilamiento.Controls.Add(Me.gbHeliconMetodo)
		Me.gbApilamiento.Controls.Add(Me.lbApilado)
		Me.gbApilamiento.Controls.Add(Me.edZereneMetodo)
		Me.gbApilamiento.Controls.Add(Me.lbZereneMetodo)
		Me.gbApilamiento.Controls.Add(Me.edCombineZPMetodo)
		Me.gbApilamiento.Controls.Add(Me.lbZerene)
		Me.gbApilamiento.Controls.Add(Me.lbCombineZPMetodo)
		Me.gbApilamiento.Controls.Add(Me.lbCombineZP)
		Me.gbApilamiento.Controls.Add(Me.lbHeliconSuavizado)
		Me.gbApilamiento.Controls.Add(Me.edHeliconSuavizado)
		Me.gbApilamiento.Controls.Add(Me.lbHeliconRadio)
		Me.gbApilamiento.Controls.Add(Me.lbHeliconMetodo)
		Me.gbApilamiento.Controls.Add(Me.edHeliconRadio)
		Me.gbApilamiento.Controls.Add(Me.lbHeliconFocus)
		Me.gbApilamiento.Controls.Add(Me.btTituloResumen)
		Me.gbApilamiento.Controls.Add(Me.edResumen)
		Me.gbApilamiento.Controls.Add(Me.lbResumen)
		Me.gbApilamiento.Controls.Add(Me.ShapeContainer1)
		Me.gbApilamiento.Name = "gbApilamiento"
		Me.gbApilamiento.TabStop = False
		Me.ToolTip.SetToolTip(Me.gbApilamiento, resources.GetString("gbApilamiento.ToolTip"))
		'
		'btSubStackZerene
		'
		resources.ApplyResources(Me.btSubStackZerene, "btSubStackZerene")
		Me.btSubStackZerene.BackColor = System.Drawing.SystemColors.Control
		Me.btSubStackZerene.Image = My.Resources.Resources.SubApilado
		Me.btSubStackZerene.Name = "btSubStackZerene"
		Me.ToolTip.SetToolTip(Me.btSubStackZerene, resources.GetString("btSubStackZerene.ToolTip"))
		Me.btSubStackZerene.UseVisualStyleBackColor = False
		'
		'btSubStackHelicon
		'
		resources.ApplyResources(Me.btSubStackHelicon, "btSubStackHelicon")
		Me.btSubStackHelicon.BackColor = System.Drawing.SystemColors.Control
		Me.btSubStackHelicon.Image = My.Resources.Resources.SubApilado
		Me.btSubStackHelicon.Name = "btSubStackHelicon"
		Me.ToolTip.SetToolTip(Me.btSubStackHelicon, resources.GetString("btSubStackHelicon.ToolTip"))
		Me.btSubStackHelicon.UseVisualStyleBackColor = False
		'
		'btSubStackCombineZP
		'
		resources.ApplyResources(Me.btSubStackCombineZP, "btSubStackCombineZP")
		Me.btSubStackCombineZP.BackColor = System.Drawing.SystemColors.Control
		Me.btSubStackCombineZP.Image = My.Resources.Resources.SubApilado
		Me.btSubStackCombineZP.Name = "btSubStackCombineZP"
		Me.ToolTip.SetToolTip(Me.btSubStackCombineZP, resources.GetString("btSubStackCombineZP.ToolTip"))
		Me.btSubStackCombineZP.UseVisualStyleBackColor = False
		'
		'edTamSalida
		'
		resources.ApplyResources(Me.edTamSalida, "edTamSalida")
		Me.edTamSalida.FormattingEnabled = True
		Me.edTamSalida.Items.AddRange(New Object() {resources.GetString("edTamSalida.Items"), resources.GetString("edTamSalida.Items1"), resources.GetString("edTamSalida.Items2"), resources.GetString("edTamSalida.Items3")})
		Me.edTamSalida.Name = "edTamSalida"
		Me.ToolTip.SetToolTip(Me.edTamSalida, resources.GetString("edTamSalida.ToolTip"))
		'
		'lbTamSalida
		'
		resources.ApplyResources(Me.lbTamSalida, "lbTamSalida")
		Me.lbTamSalida.Name = "lbTamSalida"
		Me.ToolTip.SetToolTip(Me.lbTamSalida, resources.GetString("lbTamSalida.ToolTip"))
		'
		'rbApiladoZerene
		'
		resources.ApplyResources(Me.rbApiladoZerene, "rbApiladoZerene")
		Me.rbApiladoZerene.Name = "rbApiladoZerene"
		Me.ToolTip.SetToolTip(Me.rbApiladoZerene, resources.GetString("rbApiladoZerene.ToolTip"))
		Me.rbApiladoZerene.UseVisualStyleBackColor = True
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
		'btRecortarAntes
		'
		resources.ApplyResources(Me.btRecortarAntes, "btRecortarAntes")
		Me.btRecortarAntes.BackColor = System.Drawing.Color.Transparent
		Me.btRecortarAntes.Name = "btRecortarAntes"
		Me.ToolTip.SetToolTip(Me.btRecortarAntes, resources.GetString("btRecortarAntes.ToolTip"))
		Me.btRecortarAntes.UseVisualStyleBackColor = False
		'
		'btAddFotos
		'
		resources.ApplyResources(Me.btAddFotos, "btAddFotos")
		Me.btAddFotos.Name = "btAddFotos"
		Me.ToolTip.SetToolTip(Me.btAddFotos, resources.GetString("btAddFotos.ToolTip"))
		Me.btAddFotos.UseVisualStyleBackColor = True
		'
		'lbAddFin
		'
		resources.ApplyResources(Me.lbAddFin, "lbAddFin")
		Me.lbAddFin.Name = "lbAddFin"
		Me.ToolTip.SetToolTip(Me.lbAddFin, resources.GetString("lbAddFin.ToolTip"))
		'
		'edAddFin
		'
		resources.ApplyResources(Me.edAddFin, "edAddFin")
		Me.edAddFin.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
		Me.edAddFin.Name = "edAddFin"
		Me.ToolTip.SetToolTip(Me.edAddFin, resources.GetString("edAddFin.ToolTip"))
		'
		'ListaApilados
		'
		resources.ApplyResources(Me.ListaApilados, "ListaApilados")
		Me.ListaApilados.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.ListaApilados.CheckBoxes = True
		Me.ListaApilados.MultiSelect = False
		Me.ListaApilados.Name = "ListaApilados"
		Me.ToolTip.SetToolTip(Me.ListaApilados, resources.GetString("ListaApilados.ToolTip"))
		Me.ListaApilados.UseCompatibleStateImageBehavior = False
		Me.ListaApilados.View = System.Windows.Forms.View.List
		'
		'ListaFotos
		'
		resources.ApplyResources(Me.ListaFotos, "ListaFotos")
		Me.ListaFotos.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.ListaFotos.CheckBoxes = True
		Me.ListaFotos.MultiSelect = False
		Me.ListaFotos.Name = "ListaFotos"
		Me.ToolTip.SetToolTip(Me.ListaFotos, resources.GetString("ListaFotos.ToolTip"))
		Me.ListaFotos.UseCompatibleStateImageBehavior = False
		Me.ListaFotos.View = System.Windows.Forms.View.List
		'
		'btBorrarApilados
		'
		resources.ApplyResources(Me.btBorrarApilados, "btBorrarApilados")
		Me.btBorrarApilados.BackColor = System.Drawing.Color.Transparent
		Me.btBorrarApilados.Checked = True
		Me.btBorrarApilados.CheckState = System.Windows.Forms.CheckState.Checked
		Me.btBorrarApilados.Name = "btBorrarApilados"
		Me.ToolTip.SetToolTip(Me.btBorrarApilados, resources.GetString("btBorrarApilados.ToolTip"))
		Me.btBorrarApilados.UseVisualStyleBackColor = False
		'
		'btGuardarCfg
		'
		resources.ApplyResources(Me.btGuardarCfg, "btGuardarCfg")
		Me.btGuardarCfg.Name = "btGuardarCfg"
		Me.ToolTip.SetToolTip(Me.btGuardarCfg, resources.GetString("btGuardarCfg.ToolTip"))
		Me.btGuardarCfg.UseVisualStyleBackColor = True
		'
		'lbApilados
		'
		resources.ApplyResources(Me.lbApilados, "lbApilados")
		Me.lbApilados.Name = "lbApilados"
		Me.ToolTip.SetToolTip(Me.lbApilados, resources.GetString("lbApilados.ToolTip"))
		'
		'lbFotografias
		'
		resources.ApplyResources(Me.lbFotografias, "lbFotografias")
		Me.lbFotografias.Name = "lbFotografias"
		Me.ToolTip.SetToolTip(Me.lbFotografias, resources.GetString("lbFotografias.ToolTip"))
		'
		'gbHeliconMetodo
		'
		resources.ApplyResources(Me.gbHeliconMetodo, "gbHeliconMetodo")
		Me.gbHeliconMetodo.Controls.Add(Me.rbHeliconMetodoC)
		Me.gbHeliconMetodo.Controls.Add(Me.rbHeliconMetodoB)
		Me.gbHeliconMetodo.Controls.Add(Me.rbHeliconMetodoA)
		Me.gbHeliconMetodo.Name = "gbHeliconMetodo"
		Me.gbHeliconMetodo.TabStop = False
		Me.ToolTip.SetToolTip(Me.gbHeliconMetodo, resources.GetString("gbHeliconMetodo.ToolTip"))
		'
		'rbHeliconMetodoC
		'
		resources.ApplyResources(Me.rbHeliconMetodoC, "rbHeliconMetodoC")
		Me.rbHeliconMetodoC.Name = "rbHeliconMetodoC"
		Me.ToolTip.SetToolTip(Me.rbHeliconMetodoC, resources.GetString("rbHeliconMetodoC.ToolTip"))
		Me.rbHeliconMetodoC.UseVisualStyleBackColor = True
		'
		'rbHeliconMetodoB
		'
		resources.ApplyResources(Me.rbHeliconMetodoB, "rbHeliconMetodoB")
		Me.rbHeliconMetodoB.Name = "rbHeliconMetodoB"
		Me.ToolTip.SetToolTip(Me.rbHeliconMetodoB, resources.GetString("rbHeliconMetodoB.ToolTip"))
		Me.rbHeliconMetodoB.UseVisualStyleBackColor = True
		'
		'rbHeliconMetodoA
		'
		resources.ApplyResources(Me.rbHeliconMetodoA, "rbHeliconMetodoA")
		Me.rbHeliconMetodoA.Name = "rbHeliconMetodoA"
		Me.ToolTip.SetToolTip(Me.rbHeliconMetodoA, resources.GetString("rbHeliconMetodoA.ToolTip"))
		Me.rbHeliconMetodoA.UseVisualStyleBackColor = True
		'
		'lbApilado
		'
		resources.ApplyResources(Me.lbApilado, "lbApilado")
		Me.lbApilado.Name = "lbApilado"
		Me.ToolTip.SetToolTip(Me.lbApilado, resources.GetString("lbApilado.ToolTip"))
		'
		'edZereneMetodo
		'
		resources.ApplyResources(Me.edZereneMetodo, "edZereneMetodo")
		Me.edZereneMetodo.FormattingEnabled = True
		Me.edZereneMetodo.Items.AddRange(New Object() {resources.GetString("edZereneMetodo.Items"), resources.GetString("edZereneMetodo.Items1")})
		Me.edZereneMetodo.Name = "edZereneMetodo"
		Me.ToolTip.SetToolTip(Me.edZereneMetodo, resources.GetString("edZereneMetodo.ToolTip"))
		'
		'lbZereneMetodo
		'
		resources.ApplyResources(Me.lbZereneMetodo, "lbZereneMetodo")
		Me.lbZereneMetodo.Name = "lbZereneMetodo"
		Me.ToolTip.SetToolTip(Me.lbZereneMetodo, resources.GetString("lbZereneMetodo.ToolTip"))
		'
		'edCombineZPMetodo
		'
		resources.ApplyResources(Me.edCombineZPMetodo, "edCombineZPMetodo")
		Me.edCombineZPMetodo.FormattingEnabled = True
		Me.edCombineZPMetodo.Items.AddRange(New Object() {resources.GetString("edCombineZPMetodo.Items"), resources.GetString("edCombineZPMetodo.Items1"), resources.GetString("edCombineZPMetodo.Items2"), resources.GetString("edCombineZPMetodo.Items3"), resources.GetString("edCombineZPMetodo.Items4"), resources.GetString("edCombineZPMetodo.Items5")})
		Me.edCombineZPMetodo.Name = "edCombineZPMetodo"
		Me.ToolTip.SetToolTip(Me.edCombineZPMetodo, resources.GetString("edCombineZPMetodo.ToolTip"))
		'
		'lbZerene
		'
		resources.ApplyResources(Me.lbZerene, "lbZerene")
		Me.lbZerene.Name = "lbZerene"
		Me.ToolTip.SetToolTip(Me.lbZerene, resources.GetString("lbZerene.ToolTip"))
		'
		'lbCombineZPMetodo
		'
		resources.ApplyResources(Me.lbCombineZPMetodo, "lbCombineZPMetodo")
		Me.lbCombineZPMetodo.Name = "lbCombineZPMetodo"
		Me.ToolTip.SetToolTip(Me.lbCombineZPMetodo, resources.GetString("lbCombineZPMetodo.ToolTip"))
		'
		'lbCombineZP
		'
		resources.ApplyResources(Me.lbCombineZP, "lbCombineZP")
		Me.lbCombineZP.Name = "lbCombineZP"
		Me.ToolTip.SetToolTip(Me.lbCombineZP, resources.GetString("lbCombineZP.ToolTip"))
		'
		'lbHeliconSuavizado
		'
		resources.ApplyResources(Me.lbHeliconSuavizado, "lbHeliconSuavizado")
		Me.lbHeliconSuavizado.Name = "lbHeliconSuavizado"
		Me.ToolTip.SetToolTip(Me.lbHeliconSuavizado, resources.GetString("lbHeliconSuavizado.ToolTip"))
		'
		'edHeliconSuavizado
		'
		resources.ApplyResources(Me.edHeliconSuavizado, "edHeliconSuavizado")
		Me.edHeliconSuavizado.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
		Me.edHeliconSuavizado.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.edHeliconSuavizado.Name = "edHeliconSuavizado"
		Me.ToolTip.SetToolTip(Me.edHeliconSuavizado, resources.GetString("edHeliconSuavizado.ToolTip"))
		Me.edHeliconSuavizado.Value = New Decimal(New Integer() {4, 0, 0, 0})
		'
		'lbHeliconRadio
		'
		resources.ApplyResources(Me.lbHeliconRadio, "lbHeliconRadio")
		Me.lbHeliconRadio.Name = "lbHeliconRadio"
		Me.ToolTip.SetToolTip(Me.lbHeliconRadio, resources.GetString("lbHeliconRadio.ToolTip"))
		'
		'lbHeliconMetodo
		'
		resources.ApplyResources(Me.lbHeliconMetodo, "lbHeliconMetodo")
		Me.lbHeliconMetodo.Name = "lbHeliconMetodo"
		Me.ToolTip.SetToolTip(Me.lbHeliconMetodo, resources.GetString("lbHeliconMetodo.ToolTip"))
		'
		'edHeliconRadio
		'
		resources.ApplyResources(Me.edHeliconRadio, "edHeliconRadio")
		Me.edHeliconRadio.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
		Me.edHeliconRadio.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.edHeliconRadio.Name = "edHeliconRadio"
		Me.ToolTip.SetToolTip(Me.edHeliconRadio, resources.GetString("edHeliconRadio.ToolTip"))
		Me.edHeliconRadio.Value = New Decimal(New Integer() {8, 0, 0, 0})
		'
		'lbHeliconFocus
		'
		resources.ApplyResources(Me.lbHeliconFocus, "lbHeliconFocus")
		Me.lbHeliconFocus.Name = "lbHeliconFocus"
		Me.ToolTip.SetToolTip(Me.lbHeliconFocus, resources.GetString("lbHeliconFocus.ToolTip"))
		'
		'btTituloResumen
		'
		resources.ApplyResources(Me.btTituloResumen, "btTituloResumen")
		Me.btTituloResumen.Name = "btTituloResumen"
		Me.ToolTip.SetToolTip(Me.btTituloResumen, resources.GetString("btTituloResumen.ToolTip"))
		'
		'edResumen
		'
		resources.ApplyResources(Me.edResumen, "edResumen")
		Me.edResumen.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.edResumen.Name = "edResumen"
		Me.ToolTip.SetToolTip(Me.edResumen, resources.GetString("edResumen.ToolTip"))
		'
		'lbResumen
		'
		resources.ApplyResources(Me.lbResumen, "lbResumen")
		Me.lbResumen.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lbResumen.Name = "lbResumen"
		Me.ToolTip.SetToolTip(Me.lbResumen, resources.GetString("lbResumen.ToolTip"))
		'
		'ShapeContainer1
		'
		resources.ApplyResources(Me.ShapeContainer1, "ShapeContainer1")
		Me.ShapeContainer1.Name = "ShapeContainer1"
		Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.RectangleShape5, Me.RectangleShape4, Me.RectangleShape2, Me.RectangleShape3, Me.RectangleShape6, Me.RectangleShape1})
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
		'RectangleShape2
		'
		resources.ApplyResources(Me.RectangleShape2, "RectangleShape2")
		Me.RectangleShape2.Name = "RectangleShape2"
		'
		'RectangleShape3
		'
		resources.ApplyResources(Me.RectangleShape3, "RectangleShape3")
		Me.RectangleShape3.Name = "RectangleShape3"
		'
		'RectangleShape6
		'
		resources.ApplyResources(Me.RectangleShape6, "RectangleShape6")
		Me.RectangleShape6.Name = "RectangleShape6"
		'
		'RectangleShape1
		'
		resources.ApplyResources(Me.RectangleShape1, "RectangleShape1")
		Me.RectangleShape1.Name = "RectangleShape1"
		'
		'btCuadricula
		'
		resources.ApplyResources(Me.btCuadricula, "btCuadricula")
		Me.btCuadricula.BackColor = System.Drawing.Color.Transparent
		Me.btCuadricula.Name = "btCuadricula"
		Me.ToolTip.SetToolTip(Me.btCuadricula, resources.GetString("btCuadricula.ToolTip"))
		Me.btCuadricula.UseVisualStyleBackColor = False
		'
		'gbFiltros
		'
		resources.ApplyResources(Me.gbFiltros, "gbFiltros")
		Me.gbFiltros.Controls.Add(Me.btCuadricula)
		Me.gbFiltros.Controls.Add(Me.btPrevisualizarRecorte)
		Me.gbFiltros.Controls.Add(Me.btAccionRecortar)
		Me.gbFiltros.Controls.Add(Me.btRecortar)
		Me.gbFiltros.Controls.Add(Me.lbRecortar)
		Me.gbFiltros.Controls.Add(Me.lbEnfocar)
		Me.gbFiltros.Controls.Add(Me.btEnfocar)
		Me.gbFiltros.Controls.Add(Me.lbTituloEnfocar)
		Me.gbFiltros.Controls.Add(Me.edEnfocar)
		Me.gbFiltros.Controls.Add(Me.Enfocar)
		Me.gbFiltros.Controls.Add(Me.btAplicar)
		Me.gbFiltros.Controls.Add(Me.btEquilibrioDeColor)
		Me.gbFiltros.Controls.Add(Me.btBrilloContraste)
		Me.gbFiltros.Controls.Add(Me.btReset)
		Me.gbFiltros.Controls.Add(Me.lbEquilibrioDeColor)
		Me.gbFiltros.Controls.Add(Me.Label1)
		Me.gbFiltros.Controls.Add(Me.Label2)
		Me.gbFiltros.Controls.Add(Me.Label3)
		Me.gbFiltros.Controls.Add(Me.Azul)
		Me.gbFiltros.Controls.Add(Me.edAzul)
		Me.gbFiltros.Controls.Add(Me.lbAmarillo)
		Me.gbFiltros.Controls.Add(Me.Verde)
		Me.gbFiltros.Controls.Add(Me.edVerde)
		Me.gbFiltros.Controls.Add(Me.edRojo)
		Me.gbFiltros.Controls.Add(Me.Rojo)
		Me.gbFiltros.Controls.Add(Me.lbMagenta)
		Me.gbFiltros.Controls.Add(Me.lbCian)
		Me.gbFiltros.Controls.Add(Me.btTituloBrilloContraste)
		Me.gbFiltros.Controls.Add(Me.edContraste)
		Me.gbFiltros.Controls.Add(Me.edBrillo)
		Me.gbFiltros.Controls.Add(Me.Contraste)
		Me.gbFiltros.Controls.Add(Me.Brillo)
		Me.gbFiltros.Controls.Add(Me.lbContraste)
		Me.gbFiltros.Controls.Add(Me.lbBrillo)
		Me.gbFiltros.Controls.Add(Me.ImagenOriginalRedim)
		Me.gbFiltros.Controls.Add(Me.PictureBox1)
		Me.gbFiltros.Controls.Add(Me.ShapeContainer2)
		Me.gbFiltros.Name = "gbFiltros"
		Me.gbFiltros.TabStop = False
		Me.ToolTip.SetToolTip(Me.gbFiltros, resources.GetString("gbFiltros.ToolTip"))
		'
		'btPrevisualizarRecorte
		'
		resources.ApplyResources(Me.btPrevisualizarRecorte, "btPrevisualizarRecorte")
		Me.btPrevisualizarRecorte.BackColor = System.Drawing.Color.Transparent
		Me.btPrevisualizarRecorte.Name = "btPrevisualizarRecorte"
		Me.ToolTip.SetToolTip(Me.btPrevisualizarRecorte, resources.GetString("btPrevisualizarRecorte.ToolTip"))
		Me.btPrevisualizarRecorte.UseVisualStyleBackColor = False
		'
		'btAccionRecortar
		'
		resources.ApplyResources(Me.btAccionRecortar, "btAccionRecortar")
		Me.btAccionRecortar.Name = "btAccionRecortar"
		Me.ToolTip.SetToolTip(Me.btAccionRecortar, resources.GetString("btAccionRecortar.ToolTip"))
		Me.btAccionRecortar.UseVisualStyleBackColor = True
		'
		'btRecortar
		'
		resources.ApplyResources(Me.btRecortar, "btRecortar")
		Me.btRecortar.Name = "btRecortar"
		Me.ToolTip.SetToolTip(Me.btRecortar, resources.GetString("btRecortar.ToolTip"))
		Me.btRecortar.UseVisualStyleBackColor = True
		'
		'lbRecortar
		'
		resources.ApplyResources(Me.lbRecortar, "lbRecortar")
		Me.lbRecortar.Name = "lbRecortar"
		Me.ToolTip.SetToolTip(Me.lbRecortar, resources.GetString("lbRecortar.ToolTip"))
		'
		'lbEnfocar
		'
		resources.ApplyResources(Me.lbEnfocar, "lbEnfocar")
		Me.lbEnfocar.Name = "lbEnfocar"
		Me.ToolTip.SetToolTip(Me.lbEnfocar, resources.GetString("lbEnfocar.ToolTip"))
		'
		'btEnfocar
		'
		resources.ApplyResources(Me.btEnfocar, "btEnfocar")
		Me.btEnfocar.Name = "btEnfocar"
		Me.ToolTip.SetToolTip(Me.btEnfocar, resources.GetString("btEnfocar.ToolTip"))
		Me.btEnfocar.UseVisualStyleBackColor = True
		'
		'lbTituloEnfocar
		'
		resources.ApplyResources(Me.lbTituloEnfocar, "lbTituloEnfocar")
		Me.lbTituloEnfocar.Name = "lbTituloEnfocar"
		Me.ToolTip.SetToolTip(Me.lbTituloEnfocar, resources.GetString("lbTituloEnfocar.ToolTip"))
		'
		'edEnfocar
		'
		resources.ApplyResources(Me.edEnfocar, "edEnfocar")
		Me.edEnfocar.Name = "edEnfocar"
		Me.ToolTip.SetToolTip(Me.edEnfocar, resources.GetString("edEnfocar.ToolTip"))
		'
		'Enfocar
		'
		resources.ApplyResources(Me.Enfocar, "Enfocar")
		Me.Enfocar.LargeChange = 1
		Me.Enfocar.Name = "Enfocar"
		Me.ToolTip.SetToolTip(Me.Enfocar, resources.GetString("Enfocar.ToolTip"))
		'
		'btAplicar
		'
		resources.ApplyResources(Me.btAplicar, "btAplicar")
		Me.btAplicar.Name = "btAplicar"
		Me.ToolTip.SetToolTip(Me.btAplicar, resources.GetString("btAplicar.ToolTip"))
		Me.btAplicar.UseVisualStyleBackColor = True
		'
		'btEquilibrioDeColor
		'
		resources.ApplyResources(Me.btEquilibrioDeColor, "btEquilibrioDeColor")
		Me.btEquilibrioDeColor.Name = "btEquilibrioDeColor"
		Me.ToolTip.SetToolTip(Me.btEquilibrioDeColor, resources.GetString("btEquilibrioDeColor.ToolTip"))
		Me.btEquilibrioDeColor.UseVisualStyleBackColor = True
		'
		'btBrilloContraste
		'
		resources.ApplyResources(Me.btBrilloContraste, "btBrilloContraste")
		Me.btBrilloContraste.Name = "btBrilloContraste"
		Me.ToolTip.SetToolTip(Me.btBrilloContraste, resources.GetString("btBrilloContraste.ToolTip"))
		Me.btBrilloContraste.UseVisualStyleBackColor = True
		'
		'btReset
		'
		resources.ApplyResources(Me.btReset, "btReset")
		Me.btReset.Name = "btReset"
		Me.ToolTip.SetToolTip(Me.btReset, resources.GetString("btReset.ToolTip"))
		Me.btReset.UseVisualStyleBackColor = True
		'
		'lbEquilibrioDeColor
		'
		resources.ApplyResources(Me.lbEquilibrioDeColor, "lbEquilibrioDeColor")
		Me.lbEquilibrioDeColor.Name = "lbEquilibrioDeColor"
		Me.ToolTip.SetToolTip(Me.lbEquilibrioDeColor, resources.GetString("lbEquilibrioDeColor.ToolTip"))
		'
		'Label1
		'
		resources.ApplyResources(Me.Label1, "Label1")
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Label1.Name = "Label1"
		Me.ToolTip.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
		'
		'Label2
		'
		resources.ApplyResources(Me.Label2, "Label2")
		Me.Label2.ForeColor = System.Drawing.Color.Green
		Me.Label2.Name = "Label2"
		Me.ToolTip.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
		'
		'Label3
		'
		resources.ApplyResources(Me.Label3, "Label3")
		Me.Label3.ForeColor = System.Drawing.Color.Red
		Me.Label3.Name = "Label3"
		Me.ToolTip.SetToolTip(Me.Label3, resources.GetString("Label3.ToolTip"))
		'
		'Azul
		'
		resources.ApplyResources(Me.Azul, "Azul")
		Me.Azul.Maximum = 60
		Me.Azul.Minimum = -60
		Me.Azul.Name = "Azul"
		Me.Azul.TickFrequency = 25
		Me.ToolTip.SetToolTip(Me.Azul, resources.GetString("Azul.ToolTip"))
		'
		'edAzul
		'
		resources.ApplyResources(Me.edAzul, "edAzul")
		Me.edAzul.Name = "edAzul"
		Me.ToolTip.SetToolTip(Me.edAzul, resources.GetString("edAzul.ToolTip"))
		'
		'lbAmarillo
		'
		resources.ApplyResources(Me.lbAmarillo, "lbAmarillo")
		Me.lbAmarillo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
		Me.lbAmarillo.Name = "lbAmarillo"
		Me.ToolTip.SetToolTip(Me.lbAmarillo, resources.GetString("lbAmarillo.ToolTip"))
		'
		'Verde
		'
		resources.ApplyResources(Me.Verde, "Verde")
		Me.Verde.Maximum = 60
		Me.Verde.Minimum = -60
		Me.Verde.Name = "Verde"
		Me.Verde.TickFrequency = 25
		Me.ToolTip.SetToolTip(Me.Verde, resources.GetString("Verde.ToolTip"))
		'
		'edVerde
		'
		resources.ApplyResources(Me.edVerde, "edVerde")
		Me.edVerde.Name = "edVerde"
		Me.ToolTip.SetToolTip(Me.edVerde, resources.GetString("edVerde.ToolTip"))
		'
		'edRojo
		'
		resources.ApplyResources(Me.edRojo, "edRojo")
		Me.edRojo.Name = "edRojo"
		Me.ToolTip.SetToolTip(Me.edRojo, resources.GetString("edRojo.ToolTip"))
		'
		'Rojo
		'
		resources.ApplyResources(Me.Rojo, "Rojo")
		Me.Rojo.Maximum = 60
		Me.Rojo.Minimum = -60
		Me.Rojo.Name = "Rojo"
		Me.Rojo.TickFrequency = 25
		Me.ToolTip.SetToolTip(Me.Rojo, resources.GetString("Rojo.ToolTip"))
		'
		'lbMagenta
		'
		resources.ApplyResources(Me.lbMagenta, "lbMagenta")
		Me.lbMagenta.ForeColor = System.Drawing.Color.Magenta
		Me.lbMagenta.Name = "lbMagenta"
		Me.ToolTip.SetToolTip(Me.lbMagenta, resources.GetString("lbMagenta.ToolTip"))
		'
		'lbCian
		'
		resources.ApplyResources(Me.lbCian, "lbCian")
		Me.lbCian.ForeColor = System.Drawing.Color.DarkCyan
		Me.lbCian.Name = "lbCian"
		Me.ToolTip.SetToolTip(Me.lbCian, resources.GetString("lbCian.ToolTip"))
		'
		'btTituloBrilloContraste
		'
		resources.ApplyResources(Me.btTituloBrilloContraste, "btTituloBrilloContraste")
		Me.btTituloBrilloContraste.Name = "btTituloBrilloContraste"
		Me.ToolTip.SetToolTip(Me.btTituloBrilloContraste, resources.GetString("btTituloBrilloContraste.ToolTip"))
		'
		'edContraste
		'
		resources.ApplyResources(Me.edContraste, "edContraste")
		Me.edContraste.Name = "edContraste"
		Me.ToolTip.SetToolTip(Me.edContraste, resources.GetString("edContraste.ToolTip"))
		'
		'edBrillo
		'
		resources.ApplyResources(Me.edBrillo, "edBrillo")
		Me.edBrillo.Name = "edBrillo"
		Me.ToolTip.SetToolTip(Me.edBrillo, resources.GetString("edBrillo.ToolTip"))
		'
		'Contraste
		'
		resources.ApplyResources(Me.Contraste, "Contraste")
		Me.Contraste.Maximum = 40
		Me.Contraste.Minimum = -40
		Me.Contraste.Name = "Contraste"
		Me.Contraste.TickFrequency = 5
		Me.ToolTip.SetToolTip(Me.Contraste, resources.GetString("Contraste.ToolTip"))
		'
		'Brillo
		'
		resources.ApplyResources(Me.Brillo, "Brillo")
		Me.Brillo.Maximum = 75
		Me.Brillo.Minimum = -75
		Me.Brillo.Name = "Brillo"
		Me.Brillo.TickFrequency = 10
		Me.ToolTip.SetToolTip(Me.Brillo, resources.GetString("Brillo.ToolTip"))
		'
		'lbContraste
		'
		resources.ApplyResources(Me.lbContraste, "lbContraste")
		Me.lbContraste.Name = "lbContraste"
		Me.ToolTip.SetToolTip(Me.lbContraste, resources.GetString("lbContraste.ToolTip"))
		'
		'lbBrillo
		'
		resources.ApplyResources(Me.lbBrillo, "lbBrillo")
		Me.lbBrillo.Name = "lbBrillo"
		Me.ToolTip.SetToolTip(Me.lbBrillo, resources.GetString("lbBrillo.ToolTip"))
		'
		'ImagenOriginalRedim
		'
		resources.ApplyResources(Me.ImagenOriginalRedim, "ImagenOriginalRedim")
		Me.ImagenOriginalRedim.Name = "ImagenOriginalRedim"
		Me.ImagenOriginalRedim.TabStop = False
		Me.ToolTip.SetToolTip(Me.ImagenOriginalRedim, resources.GetString("ImagenOriginalRedim.ToolTip"))
		'
		'PictureBox1
		'
		resources.ApplyResources(Me.PictureBox1, "PictureBox1")
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.TabStop = False
		Me.ToolTip.SetToolTip(Me.PictureBox1, resources.GetString("PictureBox1.ToolTip"))
		'
		'ShapeContainer2
		'
		resources.ApplyResources(Me.ShapeContainer2, "ShapeContainer2")
		Me.ShapeContainer2.Name = "ShapeContainer2"
		Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.RectangleShape10, Me.RectangleShape7, Me.RectangleShape8, Me.RectangleShape9})
		Me.ShapeContainer2.TabStop = False
		Me.ToolTip.SetToolTip(Me.ShapeContainer2, resources.GetString("ShapeContainer2.ToolTip"))
		'
		'RectangleShape10
		'
		resources.ApplyResources(Me.RectangleShape10, "RectangleShape10")
		Me.RectangleShape10.Name = "RectangleShape10"
		'
		'RectangleShape7
		'
		resources.ApplyResources(Me.RectangleShape7, "RectangleShape7")
		Me.RectangleShape7.Name = "RectangleShape1"
		'
		'RectangleShape8
		'
		resources.ApplyResources(Me.RectangleShape8, "RectangleShape8")
		Me.RectangleShape8.Name = "RectangleShape2"
		'
		'RectangleShape9
		'
		resources.ApplyResources(Me.RectangleShape9, "RectangleShape9")
		Me.RectangleShape9.Name = "RectangleShape3"
		'
		'btFiltros
		'
		resources.ApplyResources(Me.btFiltros, "btFiltros")
		Me.btFiltros.BackColor = System.Drawing.Color.Transparent
		Me.btFiltros.Name = "btFiltros"
		Me.ToolTip.SetToolTip(Me.btFiltros, resources.GetString("btFiltros.ToolTip"))
		Me.btFiltros.UseVisualStyleBackColor = False
		'
		'BarraProgreso
		'
		resources.ApplyResources(Me.BarraProgreso, "BarraProgreso")
		Me.BarraProgreso.BackColor = System.Drawing.Color.Transparent
		Me.BarraProgreso.Name = "BarraProgreso"
		Me.BarraProgreso.TabStop = False
		Me.ToolTip.SetToolTip(Me.BarraProgreso, resources.GetString("BarraProgreso.ToolTip"))
		'
		'Imagen
		'
		resources.ApplyResources(Me.Imagen, "Imagen")
		Me.Imagen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.Imagen.Name = "Imagen"
		Me.Imagen.TabStop = False
		Me.ToolTip.SetToolTip(Me.Imagen, resources.GetString("Imagen.ToolTip"))
		'
		'frmResumen
		'
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.BarraProgreso)
		Me.Controls.Add(Me.gbFiltros)
		Me.Controls.Add(Me.btFiltros)
		Me.Controls.Add(Me.gbApilamiento)
		Me.Controls.Add(Me.lbEstado)
		Me.Controls.Add(Me.btApilar)
		Me.Controls.Add(Me.ImagenOriginal)
		Me.Controls.Add(Me.btSalir)
		Me.Controls.Add(Me.Imagen)
		Me.Name = "frmResumen"
		Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
		Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		CType(Me.ImagenOriginal, System.ComponentModel.ISupportInitialize).EndInit()
		Me.gbApilamiento.ResumeLayout(False)
		Me.gbApilamiento.PerformLayout()
		CType(Me.edAddFin, System.ComponentModel.ISupportInitialize).EndInit()
		Me.gbHeliconMetodo.ResumeLayout(False)
		Me.gbHeliconMetodo.PerformLayout()
		CType(Me.edHeliconSuavizado, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.edHeliconRadio, System.ComponentModel.ISupportInitialize).EndInit()
		Me.gbFiltros.ResumeLayout(False)
		Me.gbFiltros.PerformLayout()
		CType(Me.Enfocar, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Azul, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Verde, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Rojo, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Contraste, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Brillo, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.ImagenOriginalRedim, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.BarraProgreso, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Imagen, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
End Class

Partial Class frmGrid1
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Puede modificarse usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGrid1))
        Me.tmrChangeCap = New System.Windows.Forms.Timer(Me.components)
        Me.mnuOpcionesRejilla = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuOpcionesRejillaCortar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaCopiar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaPegar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaSpecialPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaSeparator0 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOpcionesRejillaInsertar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaEliminar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaMover = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaBuscarAps = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOpcionesRejillaEnviar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaSuma = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaTransformar = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaAplicarPorcentaje = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaImprimirDetalles = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaModificarPrecioP = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaActaPC = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOpcionesRejillaNaturaleza = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNaturaleza1 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNaturaleza2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNaturaleza3 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNaturaleza0 = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaObservaciones = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaAdjuntarArchivos = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaImportancia = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportanciaAlta = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportanciaMedia = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportanciaBaja = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuImportanciaFabricante = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaColor = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmBlanco = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmAmarillo = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmNaranja = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmRosa = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmRojo = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmVerde = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmAzul = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmCyan = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmMagenta = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmMarron = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmNegro = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOpcionesRejillaContieneSubcapitulos = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaContienePartidas = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaCapitulo = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpcionesRejillaPartida = New System.Windows.Forms.ToolStripMenuItem
        Me.tmrDoubleClick = New System.Windows.Forms.Timer(Me.components)
        Me.tmrEditOpen = New System.Windows.Forms.Timer(Me.components)
        Me.flpSubirNivel = New System.Windows.Forms.FlowLayoutPanel
        Me.btSubir = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lbPredict = New System.Windows.Forms.ListBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tmrResize = New System.Windows.Forms.Timer(Me.components)
        Me.tmrNewRow = New System.Windows.Forms.Timer(Me.components)
        Me.tmrBackup = New System.Windows.Forms.Timer(Me.components)
        Me.flpBotones = New System.Windows.Forms.FlowLayoutPanel
        Me.tsBotones = New System.Windows.Forms.ToolStrip
        Me.tsbCerrar = New System.Windows.Forms.ToolStripButton
        Me.tsbMaximizar = New System.Windows.Forms.ToolStripButton
        Me.tsbRestaurar = New System.Windows.Forms.ToolStripButton
        Me.tsbSubir = New System.Windows.Forms.ToolStripButton
        Me.tsbBajar = New System.Windows.Forms.ToolStripButton
        Me.tmrPredict = New System.Windows.Forms.Timer(Me.components)
        Me.mnuOpcionesRejilla.SuspendLayout()
        Me.flpSubirNivel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.flpBotones.SuspendLayout()
        Me.tsBotones.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrChangeCap
        '
        Me.tmrChangeCap.Interval = 10000
        '
        'mnuOpcionesRejilla
        '
        Me.mnuOpcionesRejilla.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpcionesRejillaCortar, Me.mnuOpcionesRejillaCopiar, Me.mnuOpcionesRejillaPegar, Me.mnuOpcionesRejillaSpecialPaste, Me.mnuOpcionesRejillaSeparator0, Me.mnuOpcionesRejillaInsertar, Me.mnuOpcionesRejillaEliminar, Me.mnuOpcionesRejillaMover, Me.mnuOpcionesRejillaBuscarAps, Me.mnuOpcionesRejillaSeparator1, Me.mnuOpcionesRejillaEnviar, Me.mnuOpcionesRejillaSuma, Me.mnuOpcionesRejillaTransformar, Me.mnuOpcionesRejillaAplicarPorcentaje, Me.mnuOpcionesRejillaImprimirDetalles, Me.mnuOpcionesRejillaModificarPrecioP, Me.mnuOpcionesRejillaActaPC, Me.mnuOpcionesRejillaSeparator2, Me.mnuOpcionesRejillaNaturaleza, Me.mnuOpcionesRejillaObservaciones, Me.mnuOpcionesRejillaAdjuntarArchivos, Me.mnuOpcionesRejillaImportancia, Me.mnuOpcionesRejillaColor, Me.mnuOpcionesRejillaSeparator3, Me.mnuOpcionesRejillaContieneSubcapitulos, Me.mnuOpcionesRejillaContienePartidas, Me.mnuOpcionesRejillaCapitulo, Me.mnuOpcionesRejillaPartida})
        Me.mnuOpcionesRejilla.Name = "ContextMenuStrip1"
        Me.mnuOpcionesRejilla.Size = New System.Drawing.Size(244, 556)
        '
        'mnuOpcionesRejillaCortar
        '
        Me.mnuOpcionesRejillaCortar.Image = CType(resources.GetObject("mnuOpcionesRejillaCortar.Image"), System.Drawing.Image)
        Me.mnuOpcionesRejillaCortar.Name = "mnuOpcionesRejillaCortar"
        Me.mnuOpcionesRejillaCortar.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaCortar.Text = "Cortar"
        '
        'mnuOpcionesRejillaCopiar
        '
        Me.mnuOpcionesRejillaCopiar.Image = CType(resources.GetObject("mnuOpcionesRejillaCopiar.Image"), System.Drawing.Image)
        Me.mnuOpcionesRejillaCopiar.Name = "mnuOpcionesRejillaCopiar"
        Me.mnuOpcionesRejillaCopiar.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaCopiar.Text = "Copiar"
        '
        'mnuOpcionesRejillaPegar
        '
        Me.mnuOpcionesRejillaPegar.Image = CType(resources.GetObject("mnuOpcionesRejillaPegar.Image"), System.Drawing.Image)
        Me.mnuOpcionesRejillaPegar.Name = "mnuOpcionesRejillaPegar"
        Me.mnuOpcionesRejillaPegar.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaPegar.Text = "Pegar"
        '
        'mnuOpcionesRejillaSpecialPaste
        '
        Me.mnuOpcionesRejillaSpecialPaste.Name = "mnuOpcionesRejillaSpecialPaste"
        Me.mnuOpcionesRejillaSpecialPaste.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaSpecialPaste.Text = "Pegado especial"
        Me.mnuOpcionesRejillaSpecialPaste.Visible = False
        '
        'mnuOpcionesRejillaSeparator0
        '
        Me.mnuOpcionesRejillaSeparator0.Name = "mnuOpcionesRejillaSeparator0"
        Me.mnuOpcionesRejillaSeparator0.Size = New System.Drawing.Size(240, 6)
        '
        'mnuOpcionesRejillaInsertar
        '
        Me.mnuOpcionesRejillaInsertar.Image = CType(resources.GetObject("mnuOpcionesRejillaInsertar.Image"), System.Drawing.Image)
        Me.mnuOpcionesRejillaInsertar.Name = "mnuOpcionesRejillaInsertar"
        Me.mnuOpcionesRejillaInsertar.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaInsertar.Text = "Insertar fila"
        '
        'mnuOpcionesRejillaEliminar
        '
        Me.mnuOpcionesRejillaEliminar.Name = "mnuOpcionesRejillaEliminar"
        Me.mnuOpcionesRejillaEliminar.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaEliminar.Text = "Eliminar selección"
        '
        'mnuOpcionesRejillaMover
        '
        Me.mnuOpcionesRejillaMover.Name = "mnuOpcionesRejillaMover"
        Me.mnuOpcionesRejillaMover.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaMover.Text = "Mover ..."
        '
        'mnuOpcionesRejillaBuscarAps
        '
        Me.mnuOpcionesRejillaBuscarAps.Name = "mnuOpcionesRejillaBuscarAps"
        Me.mnuOpcionesRejillaBuscarAps.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaBuscarAps.Text = "Buscar apariciones"
        Me.mnuOpcionesRejillaBuscarAps.Visible = False
        '
        'mnuOpcionesRejillaSeparator1
        '
        Me.mnuOpcionesRejillaSeparator1.Name = "mnuOpcionesRejillaSeparator1"
        Me.mnuOpcionesRejillaSeparator1.Size = New System.Drawing.Size(240, 6)
        '
        'mnuOpcionesRejillaEnviar
        '
        Me.mnuOpcionesRejillaEnviar.Name = "mnuOpcionesRejillaEnviar"
        Me.mnuOpcionesRejillaEnviar.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaEnviar.Text = "Enviar a base de precios"
        '
        'mnuOpcionesRejillaSuma
        '
        Me.mnuOpcionesRejillaSuma.Name = "mnuOpcionesRejillaSuma"
        Me.mnuOpcionesRejillaSuma.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaSuma.Text = "Calcular suma"
        '
        'mnuOpcionesRejillaTransformar
        '
        Me.mnuOpcionesRejillaTransformar.Name = "mnuOpcionesRejillaTransformar"
        Me.mnuOpcionesRejillaTransformar.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaTransformar.Text = "Igual medición"
        Me.mnuOpcionesRejillaTransformar.Visible = False
        '
        'mnuOpcionesRejillaAplicarPorcentaje
        '
        Me.mnuOpcionesRejillaAplicarPorcentaje.Name = "mnuOpcionesRejillaAplicarPorcentaje"
        Me.mnuOpcionesRejillaAplicarPorcentaje.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaAplicarPorcentaje.Text = "Aplicar %"
        Me.mnuOpcionesRejillaAplicarPorcentaje.Visible = False
        '
        'mnuOpcionesRejillaImprimirDetalles
        '
        Me.mnuOpcionesRejillaImprimirDetalles.Name = "mnuOpcionesRejillaImprimirDetalles"
        Me.mnuOpcionesRejillaImprimirDetalles.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaImprimirDetalles.Text = "Imprimir detalles de la partida"
        '
        'mnuOpcionesRejillaModificarPrecioP
        '
        Me.mnuOpcionesRejillaModificarPrecioP.Name = "mnuOpcionesRejillaModificarPrecioP"
        Me.mnuOpcionesRejillaModificarPrecioP.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaModificarPrecioP.Text = "Modificar precio paramétrico"
        Me.mnuOpcionesRejillaModificarPrecioP.Visible = False
        '
        'mnuOpcionesRejillaActaPC
        '
        Me.mnuOpcionesRejillaActaPC.Name = "mnuOpcionesRejillaActaPC"
        Me.mnuOpcionesRejillaActaPC.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaActaPC.Text = "Editar acta precio contradictorio"
        '
        'mnuOpcionesRejillaSeparator2
        '
        Me.mnuOpcionesRejillaSeparator2.Name = "mnuOpcionesRejillaSeparator2"
        Me.mnuOpcionesRejillaSeparator2.Size = New System.Drawing.Size(240, 6)
        '
        'mnuOpcionesRejillaNaturaleza
        '
        Me.mnuOpcionesRejillaNaturaleza.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNaturaleza1, Me.mnuNaturaleza2, Me.mnuNaturaleza3, Me.mnuNaturaleza0})
        Me.mnuOpcionesRejillaNaturaleza.Name = "mnuOpcionesRejillaNaturaleza"
        Me.mnuOpcionesRejillaNaturaleza.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaNaturaleza.Text = "Naturaleza"
        '
        'mnuNaturaleza1
        '
        Me.mnuNaturaleza1.Name = "mnuNaturaleza1"
        Me.mnuNaturaleza1.Size = New System.Drawing.Size(148, 22)
        Me.mnuNaturaleza1.Text = "Mano de obra"
        '
        'mnuNaturaleza2
        '
        Me.mnuNaturaleza2.Name = "mnuNaturaleza2"
        Me.mnuNaturaleza2.Size = New System.Drawing.Size(148, 22)
        Me.mnuNaturaleza2.Text = "Maquinaria"
        '
        'mnuNaturaleza3
        '
        Me.mnuNaturaleza3.Name = "mnuNaturaleza3"
        Me.mnuNaturaleza3.Size = New System.Drawing.Size(148, 22)
        Me.mnuNaturaleza3.Text = "Materiales"
        '
        'mnuNaturaleza0
        '
        Me.mnuNaturaleza0.Name = "mnuNaturaleza0"
        Me.mnuNaturaleza0.Size = New System.Drawing.Size(148, 22)
        Me.mnuNaturaleza0.Text = "Sin clasificar"
        '
        'mnuOpcionesRejillaObservaciones
        '
        Me.mnuOpcionesRejillaObservaciones.Name = "mnuOpcionesRejillaObservaciones"
        Me.mnuOpcionesRejillaObservaciones.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaObservaciones.Text = "Observaciones"
        '
        'mnuOpcionesRejillaAdjuntarArchivos
        '
        Me.mnuOpcionesRejillaAdjuntarArchivos.Name = "mnuOpcionesRejillaAdjuntarArchivos"
        Me.mnuOpcionesRejillaAdjuntarArchivos.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaAdjuntarArchivos.Text = "Adjuntar archivo"
        '
        'mnuOpcionesRejillaImportancia
        '
        Me.mnuOpcionesRejillaImportancia.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuImportanciaAlta, Me.mnuImportanciaMedia, Me.mnuImportanciaBaja, Me.mnuImportanciaFabricante})
        Me.mnuOpcionesRejillaImportancia.Name = "mnuOpcionesRejillaImportancia"
        Me.mnuOpcionesRejillaImportancia.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaImportancia.Text = "Importancia"
        Me.mnuOpcionesRejillaImportancia.Visible = False
        '
        'mnuImportanciaAlta
        '
        Me.mnuImportanciaAlta.Name = "mnuImportanciaAlta"
        Me.mnuImportanciaAlta.Size = New System.Drawing.Size(156, 22)
        Me.mnuImportanciaAlta.Text = "Alta"
        '
        'mnuImportanciaMedia
        '
        Me.mnuImportanciaMedia.Name = "mnuImportanciaMedia"
        Me.mnuImportanciaMedia.Size = New System.Drawing.Size(156, 22)
        Me.mnuImportanciaMedia.Text = "Media"
        '
        'mnuImportanciaBaja
        '
        Me.mnuImportanciaBaja.Name = "mnuImportanciaBaja"
        Me.mnuImportanciaBaja.Size = New System.Drawing.Size(156, 22)
        Me.mnuImportanciaBaja.Text = "Baja"
        '
        'mnuImportanciaFabricante
        '
        Me.mnuImportanciaFabricante.Name = "mnuImportanciaFabricante"
        Me.mnuImportanciaFabricante.Size = New System.Drawing.Size(156, 22)
        Me.mnuImportanciaFabricante.Text = "Tipo Fabricante"
        '
        'mnuOpcionesRejillaColor
        '
        Me.mnuOpcionesRejillaColor.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmBlanco, Me.tsmAmarillo, Me.tsmNaranja, Me.tsmRosa, Me.tsmRojo, Me.tsmVerde, Me.tsmAzul, Me.tsmCyan, Me.tsmMagenta, Me.tsmMarron, Me.tsmNegro})
        Me.mnuOpcionesRejillaColor.Name = "mnuOpcionesRejillaColor"
        Me.mnuOpcionesRejillaColor.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaColor.Text = "Color de la celda de control"
        '
        'tsmBlanco
        '
        Me.tsmBlanco.BackColor = System.Drawing.Color.White
        Me.tsmBlanco.ForeColor = System.Drawing.Color.Black
        Me.tsmBlanco.Name = "tsmBlanco"
        Me.tsmBlanco.Size = New System.Drawing.Size(121, 22)
        Me.tsmBlanco.Text = "Blanco"
        '
        'tsmAmarillo
        '
        Me.tsmAmarillo.BackColor = System.Drawing.Color.Yellow
        Me.tsmAmarillo.ForeColor = System.Drawing.Color.Black
        Me.tsmAmarillo.Name = "tsmAmarillo"
        Me.tsmAmarillo.Size = New System.Drawing.Size(121, 22)
        Me.tsmAmarillo.Text = "Amarillo"
        '
        'tsmNaranja
        '
        Me.tsmNaranja.BackColor = System.Drawing.Color.Orange
        Me.tsmNaranja.ForeColor = System.Drawing.Color.Black
        Me.tsmNaranja.Name = "tsmNaranja"
        Me.tsmNaranja.Size = New System.Drawing.Size(121, 22)
        Me.tsmNaranja.Text = "Naranja"
        '
        'tsmRosa
        '
        Me.tsmRosa.BackColor = System.Drawing.Color.Pink
        Me.tsmRosa.ForeColor = System.Drawing.Color.Black
        Me.tsmRosa.Name = "tsmRosa"
        Me.tsmRosa.Size = New System.Drawing.Size(121, 22)
        Me.tsmRosa.Text = "Rosa"
        '
        'tsmRojo
        '
        Me.tsmRojo.BackColor = System.Drawing.Color.Red
        Me.tsmRojo.ForeColor = System.Drawing.Color.Black
        Me.tsmRojo.Name = "tsmRojo"
        Me.tsmRojo.Size = New System.Drawing.Size(121, 22)
        Me.tsmRojo.Text = "Rojo"
        '
        'tsmVerde
        '
        Me.tsmVerde.BackColor = System.Drawing.Color.Green
        Me.tsmVerde.ForeColor = System.Drawing.Color.White
        Me.tsmVerde.Name = "tsmVerde"
        Me.tsmVerde.Size = New System.Drawing.Size(121, 22)
        Me.tsmVerde.Text = "Verde"
        '
        'tsmAzul
        '
        Me.tsmAzul.BackColor = System.Drawing.Color.Blue
        Me.tsmAzul.ForeColor = System.Drawing.Color.White
        Me.tsmAzul.Name = "tsmAzul"
        Me.tsmAzul.Size = New System.Drawing.Size(121, 22)
        Me.tsmAzul.Text = "Azul"
        '
        'tsmCyan
        '
        Me.tsmCyan.BackColor = System.Drawing.Color.Cyan
        Me.tsmCyan.ForeColor = System.Drawing.Color.Black
        Me.tsmCyan.Name = "tsmCyan"
        Me.tsmCyan.Size = New System.Drawing.Size(121, 22)
        Me.tsmCyan.Text = "Cyan"
        '
        'tsmMagenta
        '
        Me.tsmMagenta.BackColor = System.Drawing.Color.Magenta
        Me.tsmMagenta.ForeColor = System.Drawing.Color.Black
        Me.tsmMagenta.Name = "tsmMagenta"
        Me.tsmMagenta.Size = New System.Drawing.Size(121, 22)
        Me.tsmMagenta.Text = "Magenta"
        '
        'tsmMarron
        '
        Me.tsmMarron.BackColor = System.Drawing.Color.Brown
        Me.tsmMarron.ForeColor = System.Drawing.Color.White
        Me.tsmMarron.Name = "tsmMarron"
        Me.tsmMarron.Size = New System.Drawing.Size(121, 22)
        Me.tsmMarron.Text = "Marrón"
        '
        'tsmNegro
        '
        Me.tsmNegro.BackColor = System.Drawing.Color.Black
        Me.tsmNegro.ForeColor = System.Drawing.Color.White
        Me.tsmNegro.Name = "tsmNegro"
        Me.tsmNegro.Size = New System.Drawing.Size(121, 22)
        Me.tsmNegro.Text = "Negro"
        '
        'mnuOpcionesRejillaSeparator3
        '
        Me.mnuOpcionesRejillaSeparator3.Name = "mnuOpcionesRejillaSeparator3"
        Me.mnuOpcionesRejillaSeparator3.Size = New System.Drawing.Size(240, 6)
        Me.mnuOpcionesRejillaSeparator3.Visible = False
        '
        'mnuOpcionesRejillaContieneSubcapitulos
        '
        Me.mnuOpcionesRejillaContieneSubcapitulos.Name = "mnuOpcionesRejillaContieneSubcapitulos"
        Me.mnuOpcionesRejillaContieneSubcapitulos.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaContieneSubcapitulos.Text = "Contiene subcapítulos"
        Me.mnuOpcionesRejillaContieneSubcapitulos.Visible = False
        '
        'mnuOpcionesRejillaContienePartidas
        '
        Me.mnuOpcionesRejillaContienePartidas.Name = "mnuOpcionesRejillaContienePartidas"
        Me.mnuOpcionesRejillaContienePartidas.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaContienePartidas.Text = "Contiene partidas"
        Me.mnuOpcionesRejillaContienePartidas.Visible = False
        '
        'mnuOpcionesRejillaCapitulo
        '
        Me.mnuOpcionesRejillaCapitulo.Name = "mnuOpcionesRejillaCapitulo"
        Me.mnuOpcionesRejillaCapitulo.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaCapitulo.Text = "Capítulo"
        '
        'mnuOpcionesRejillaPartida
        '
        Me.mnuOpcionesRejillaPartida.Name = "mnuOpcionesRejillaPartida"
        Me.mnuOpcionesRejillaPartida.Size = New System.Drawing.Size(243, 22)
        Me.mnuOpcionesRejillaPartida.Text = "Partida"
        '
        'tmrDoubleClick
        '
        '
        'tmrEditOpen
        '
        Me.tmrEditOpen.Interval = 300
        '
        'flpSubirNivel
        '
        Me.flpSubirNivel.BackColor = System.Drawing.Color.LightGray
        Me.flpSubirNivel.Controls.Add(Me.btSubir)
        Me.flpSubirNivel.Location = New System.Drawing.Point(774, 21)
        Me.flpSubirNivel.Name = "flpSubirNivel"
        Me.flpSubirNivel.Size = New System.Drawing.Size(31, 31)
        Me.flpSubirNivel.TabIndex = 14
        Me.flpSubirNivel.Visible = False
        '
        'btSubir
        '
        Me.btSubir.BackColor = System.Drawing.SystemColors.Control
        Me.btSubir.Image = CType(resources.GetObject("btSubir.Image"), System.Drawing.Image)
        Me.btSubir.Location = New System.Drawing.Point(3, 3)
        Me.btSubir.Name = "btSubir"
        Me.btSubir.Size = New System.Drawing.Size(25, 25)
        Me.btSubir.TabIndex = 8
        Me.btSubir.UseVisualStyleBackColor = False
        '
        'lbPredict
        '
        Me.lbPredict.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbPredict.FormattingEnabled = True
        Me.lbPredict.ItemHeight = 15
        Me.lbPredict.Location = New System.Drawing.Point(0, 0)
        Me.lbPredict.Name = "lbPredict"
        Me.lbPredict.Size = New System.Drawing.Size(580, 64)
        Me.lbPredict.TabIndex = 15
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lbPredict)
        Me.Panel1.Location = New System.Drawing.Point(10, 123)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(580, 76)
        Me.Panel1.TabIndex = 16
        Me.Panel1.Visible = False
        '
        'FlexGrid
        '
        Me.FlexGrid.AllowAddNew = True
        Me.FlexGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
        Me.FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.FlexGrid.AutoResize = False
        Me.FlexGrid.BackColor = System.Drawing.Color.LightSteelBlue
        Me.FlexGrid.ColumnInfo = resources.GetString("FlexGrid.ColumnInfo")
        Me.FlexGrid.ContextMenuStrip = Me.mnuOpcionesRejilla
        Me.FlexGrid.EditOptions = CType((((C1.Win.C1FlexGrid.EditFlags.AutoSearch Or C1.Win.C1FlexGrid.EditFlags.CycleOnDoubleClick) _
                    Or C1.Win.C1FlexGrid.EditFlags.MultiCheck) _
                    Or C1.Win.C1FlexGrid.EditFlags.DelayedCommit), C1.Win.C1FlexGrid.EditFlags)
        Me.FlexGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Inset
        Me.FlexGrid.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FlexGrid.ForeColor = System.Drawing.Color.Black
        Me.FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.FlexGrid.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.FlexGrid.Location = New System.Drawing.Point(18, 12)
        Me.FlexGrid.Name = "FlexGrid"
        Me.FlexGrid.Rows.Count = 2
        Me.FlexGrid.Rows.DefaultSize = 18
        Me.FlexGrid.Rows.Fixed = 2
        Me.FlexGrid.ShowCellLabels = True
        Me.FlexGrid.ShowCursor = True
        Me.FlexGrid.ShowSort = False
        Me.FlexGrid.Size = New System.Drawing.Size(739, 177)
        Me.FlexGrid.StyleInfo = resources.GetString("FlexGrid.StyleInfo")
        Me.FlexGrid.TabIndex = 28
        Me.FlexGrid.Visible = False
        '
        'tmrResize
        '
        Me.tmrResize.Interval = 1500
        '
        'tmrNewRow
        '
        '
        'tmrBackup
        '
        Me.tmrBackup.Interval = 600000
        '
        'flpBotones
        '
        Me.flpBotones.BackColor = System.Drawing.Color.Gray
        Me.flpBotones.Controls.Add(Me.tsBotones)
        Me.flpBotones.Location = New System.Drawing.Point(808, 74)
        Me.flpBotones.Name = "flpBotones"
        Me.flpBotones.Size = New System.Drawing.Size(25, 108)
        Me.flpBotones.TabIndex = 48
        Me.flpBotones.Visible = False
        '
        'tsBotones
        '
        Me.tsBotones.BackColor = System.Drawing.Color.Transparent
        Me.tsBotones.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsBotones.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsBotones.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbCerrar, Me.tsbMaximizar, Me.tsbRestaurar, Me.tsbSubir, Me.tsbBajar})
        Me.tsBotones.Location = New System.Drawing.Point(0, 0)
        Me.tsBotones.Name = "tsBotones"
        Me.tsBotones.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsBotones.Size = New System.Drawing.Size(25, 110)
        Me.tsBotones.TabIndex = 0
        Me.tsBotones.Text = "ToolStrip1"
        '
        'tsbCerrar
        '
        Me.tsbCerrar.AutoSize = False
        Me.tsbCerrar.BackColor = System.Drawing.Color.Gray
        Me.tsbCerrar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCerrar.Image = CType(resources.GetObject("tsbCerrar.Image"), System.Drawing.Image)
        Me.tsbCerrar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCerrar.Name = "tsbCerrar"
        Me.tsbCerrar.Size = New System.Drawing.Size(24, 24)
        Me.tsbCerrar.Text = "Cerrar el presupuesto"
        '
        'tsbMaximizar
        '
        Me.tsbMaximizar.AutoSize = False
        Me.tsbMaximizar.BackColor = System.Drawing.Color.Gray
        Me.tsbMaximizar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbMaximizar.Image = CType(resources.GetObject("tsbMaximizar.Image"), System.Drawing.Image)
        Me.tsbMaximizar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMaximizar.Name = "tsbMaximizar"
        Me.tsbMaximizar.Size = New System.Drawing.Size(24, 24)
        Me.tsbMaximizar.Text = "Maximizar"
        '
        'tsbRestaurar
        '
        Me.tsbRestaurar.AutoSize = False
        Me.tsbRestaurar.BackColor = System.Drawing.Color.Gray
        Me.tsbRestaurar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRestaurar.Image = CType(resources.GetObject("tsbRestaurar.Image"), System.Drawing.Image)
        Me.tsbRestaurar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRestaurar.Name = "tsbRestaurar"
        Me.tsbRestaurar.Size = New System.Drawing.Size(24, 24)
        Me.tsbRestaurar.Text = "Restaurar"
        Me.tsbRestaurar.ToolTipText = "Restaurar"
        Me.tsbRestaurar.Visible = False
        '
        'tsbSubir
        '
        Me.tsbSubir.AutoSize = False
        Me.tsbSubir.BackColor = System.Drawing.Color.Gray
        Me.tsbSubir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSubir.Image = CType(resources.GetObject("tsbSubir.Image"), System.Drawing.Image)
        Me.tsbSubir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSubir.Name = "tsbSubir"
        Me.tsbSubir.Size = New System.Drawing.Size(24, 24)
        Me.tsbSubir.Text = "Subir posición"
        Me.tsbSubir.ToolTipText = "Subir posición"
        '
        'tsbBajar
        '
        Me.tsbBajar.AutoSize = False
        Me.tsbBajar.BackColor = System.Drawing.Color.Gray
        Me.tsbBajar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbBajar.Image = CType(resources.GetObject("tsbBajar.Image"), System.Drawing.Image)
        Me.tsbBajar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbBajar.Name = "tsbBajar"
        Me.tsbBajar.Size = New System.Drawing.Size(24, 24)
        Me.tsbBajar.Text = "Bajar posición"
        '
        'tmrPredict
        '
        '
        'frmGrid1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(845, 228)
        Me.ControlBox = False
        Me.Controls.Add(Me.flpBotones)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.FlexGrid)
        Me.Controls.Add(Me.flpSubirNivel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGrid1"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = " Resumen por capítulos"
        Me.mnuOpcionesRejilla.ResumeLayout(False)
        Me.flpSubirNivel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.flpBotones.ResumeLayout(False)
        Me.flpBotones.PerformLayout()
        Me.tsBotones.ResumeLayout(False)
        Me.tsBotones.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.texto_aux = New System.Windows.Forms.RichTextBox
        Me.NotifyIcon2 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Menu1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.IdiomaLanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EspañolToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EnglishToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FrançaisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeutschToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PortuguesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.TS23 = New System.Windows.Forms.ToolStripMenuItem
        Me.TSNotificacion_chip = New System.Windows.Forms.ToolStripMenuItem
        Me.EnviarDatosMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TInicioAutomatico = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.TSBusquedaAutomatica = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.AcercaDeMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.TSalir = New System.Windows.Forms.ToolStripMenuItem
        Me.Menu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'texto_aux
        '
        Me.texto_aux.Location = New System.Drawing.Point(12, 12)
        Me.texto_aux.Name = "texto_aux"
        Me.texto_aux.Size = New System.Drawing.Size(335, 328)
        Me.texto_aux.TabIndex = 2
        Me.texto_aux.Text = ""
        '
        'NotifyIcon2
        '
        Me.NotifyIcon2.ContextMenuStrip = Me.Menu1
        Me.NotifyIcon2.Icon = CType(resources.GetObject("NotifyIcon2.Icon"), System.Drawing.Icon)
        Me.NotifyIcon2.Text = "MIVETO Datatransfer"
        Me.NotifyIcon2.Visible = True
        '
        'Menu1
        '
        Me.Menu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.IdiomaLanguageToolStripMenuItem, Me.ToolStripSeparator3, Me.TS23, Me.TSNotificacion_chip, Me.EnviarDatosMenuItem, Me.TInicioAutomatico, Me.ToolStripSeparator5, Me.TSBusquedaAutomatica, Me.ToolStripSeparator1, Me.AcercaDeMenuItem, Me.ToolStripSeparator4, Me.TSalir})
        Me.Menu1.Name = "Menu1"
        Me.Menu1.Size = New System.Drawing.Size(251, 232)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(247, 6)
        '
        'IdiomaLanguageToolStripMenuItem
        '
        Me.IdiomaLanguageToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EspañolToolStripMenuItem, Me.EnglishToolStripMenuItem, Me.FrançaisToolStripMenuItem, Me.DeutschToolStripMenuItem, Me.PortuguesToolStripMenuItem})
        Me.IdiomaLanguageToolStripMenuItem.Name = "IdiomaLanguageToolStripMenuItem"
        Me.IdiomaLanguageToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.IdiomaLanguageToolStripMenuItem.Text = "Language"
        '
        'EspañolToolStripMenuItem
        '
        Me.EspañolToolStripMenuItem.Image = Global.Datatransfer2.My.Resources.Resources.Esp
        Me.EspañolToolStripMenuItem.Name = "EspañolToolStripMenuItem"
        Me.EspañolToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.EspañolToolStripMenuItem.Text = "Español"
        '
        'EnglishToolStripMenuItem
        '
        Me.EnglishToolStripMenuItem.Image = Global.Datatransfer2.My.Resources.Resources.UK
        Me.EnglishToolStripMenuItem.Name = "EnglishToolStripMenuItem"
        Me.EnglishToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.EnglishToolStripMenuItem.Text = "English"
        '
        'FrançaisToolStripMenuItem
        '
        Me.FrançaisToolStripMenuItem.Image = Global.Datatransfer2.My.Resources.Resources.Fra
        Me.FrançaisToolStripMenuItem.Name = "FrançaisToolStripMenuItem"
        Me.FrançaisToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.FrançaisToolStripMenuItem.Text = "Française"
        '
        'DeutschToolStripMenuItem
        '
        Me.DeutschToolStripMenuItem.Image = Global.Datatransfer2.My.Resources.Resources.Deu
        Me.DeutschToolStripMenuItem.Name = "DeutschToolStripMenuItem"
        Me.DeutschToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.DeutschToolStripMenuItem.Text = "Deutsch"
        '
        'PortuguesToolStripMenuItem
        '
        Me.PortuguesToolStripMenuItem.Image = Global.Datatransfer2.My.Resources.Resources.PT
        Me.PortuguesToolStripMenuItem.Name = "PortuguesToolStripMenuItem"
        Me.PortuguesToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.PortuguesToolStripMenuItem.Text = "Português"
        Me.PortuguesToolStripMenuItem.Visible = False
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(247, 6)
        '
        'TS23
        '
        Me.TS23.Checked = True
        Me.TS23.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TS23.Name = "TS23"
        Me.TS23.Size = New System.Drawing.Size(250, 22)
        Me.TS23.Text = "Mostrar 23 dígitos"
        '
        'TSNotificacion_chip
        '
        Me.TSNotificacion_chip.Checked = True
        Me.TSNotificacion_chip.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TSNotificacion_chip.Name = "TSNotificacion_chip"
        Me.TSNotificacion_chip.Size = New System.Drawing.Size(250, 22)
        Me.TSNotificacion_chip.Text = "Notificar lecturas recibidas"
        '
        'EnviarDatosMenuItem
        '
        Me.EnviarDatosMenuItem.Checked = True
        Me.EnviarDatosMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.EnviarDatosMenuItem.Name = "EnviarDatosMenuItem"
        Me.EnviarDatosMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.EnviarDatosMenuItem.Text = "Enviar datos a la aplicación activa"
        '
        'TInicioAutomatico
        '
        Me.TInicioAutomatico.Name = "TInicioAutomatico"
        Me.TInicioAutomatico.Size = New System.Drawing.Size(250, 22)
        Me.TInicioAutomatico.Text = "Início automático con Windows"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(247, 6)
        Me.ToolStripSeparator5.Visible = False
        '
        'TSBusquedaAutomatica
        '
        Me.TSBusquedaAutomatica.CheckOnClick = True
        Me.TSBusquedaAutomatica.Name = "TSBusquedaAutomatica"
        Me.TSBusquedaAutomatica.Size = New System.Drawing.Size(250, 22)
        Me.TSBusquedaAutomatica.Text = "Búsquedas automáticas"
        Me.TSBusquedaAutomatica.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(247, 6)
        '
        'AcercaDeMenuItem
        '
        Me.AcercaDeMenuItem.Name = "AcercaDeMenuItem"
        Me.AcercaDeMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.AcercaDeMenuItem.Text = "Acerca de Datatransfer 2.0"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(247, 6)
        '
        'TSalir
        '
        Me.TSalir.Name = "TSalir"
        Me.TSalir.Size = New System.Drawing.Size(250, 22)
        Me.TSalir.Text = "Salir"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(526, 361)
        Me.Controls.Add(Me.texto_aux)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "-----"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.Menu1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents texto_aux As System.Windows.Forms.RichTextBox
    Friend WithEvents NotifyIcon2 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Menu1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TS23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSNotificacion_chip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSalir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TInicioAutomatico As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents IdiomaLanguageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EspañolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnglishToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FrançaisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeutschToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PortuguesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AcercaDeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EnviarDatosMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBusquedaAutomatica As System.Windows.Forms.ToolStripMenuItem

End Class

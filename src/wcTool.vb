''' <summary>
''' Hosts two custom panels inside a ToolStrip: one wraps a ControlPanel built from a label and
''' re-raises its InicioDeBusqueda event to this item's own subscribers, the other wraps a PanelLogo
''' on a white background.
''' </summary>
Public Class ToolStripEntry
    Inherits ToolStripControlHost
    Public Sub New(ByVal Etiqueta As String)
        MyBase.New(New ControlPanel(Etiqueta))
        ' The handler is attached in the constructor, so the event is forwarded from the item's
        ' creation onward.
        AddHandler ControlPanelControl.InicioDeBusqueda, AddressOf Inicio_DeBusqueda
    End Sub
    Public ReadOnly Property ControlPanelControl() As ControlPanel
        Get
            Return DirectCast(Control, ControlPanel)
        End Get
    End Property
    Public Event InicioDeBusqueda()
    Private Sub Inicio_DeBusqueda()
        RaiseEvent InicioDeBusqueda()
    End Sub
End Class
Public Class ToolStripLogo
    Inherits ToolStripControlHost
    Dim MiPanel As PanelLogo
    Public Sub New()
        MyBase.New(New PanelLogo)
        Me.BackColor = Color.White
    End Sub
    Public ReadOnly Property ControlPanelControl() As PanelLogo
        Get
            Return DirectCast(Control, PanelLogo)
        End Get
    End Property

End Class

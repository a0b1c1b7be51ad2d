' Wraps a Windows Forms control as a widget so that it sits among widgets on a host surface. The
' control joins the surface's Controls on pre-render, which WidgetCollection triggers on
' insertion. It leaves on post-render at removal, and each layout sets its bounds from
' BoundsInSurface. Changes to Enabled are mirrored onto the control.
Namespace Widgets
    <Widget(True)> _
    Public Class WidgetControlHost
        Inherits WidgetBase

        ''' <summary>
        ''' Initializes a new instance of the WidgetControlHost class.
        ''' </summary>
        ''' <param name="_Ctrl">A System.Windows.Forms.Control.</param>
        Public Sub New(ByVal _Ctrl As Windows.Forms.Control)
            ' A null control is rejected at once, since layout uses it without a check.
            If _Ctrl Is Nothing Then _
                Throw New ArgumentNullException()

            oCtrl = _Ctrl
        End Sub

        Private oCtrl As Windows.Forms.Control
        ''' <summary>
        ''' Gets or sets a value indicating whether the widget allows user interaction.
        ''' </summary>
        <System.ComponentModel.Category("Behavior")> _
        <System.ComponentModel.DefaultValue(True)> _
        Public Overrides Property Enabled() As Boolean
            Get
                Return bEnabled
            End Get
            Set(ByVal value As Boolean)
                If value <> bEnabled Then
                    ' Pushes the new state to the hosted control before the widget updates its own
                    ' flag, repaints and notifies.
                    If oCtrl IsNot Nothing Then _
                        oCtrl.Enabled = value
                    bEnabled = value
                    Invalidate()
                    RaiseOnEnabledChanged()
                    OnEnabledChanged()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Gets the hosted control.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public ReadOnly Property Control() As Windows.Forms.Control
            Get
                Return oCtrl
            End Get
        End Property

        Protected Overrides Sub InternalLayout(ByVal g As System.Drawing.Graphics)
            MyBase.InternalLayout(g)
            ' Uses surface coordinates, matching the surface whose Controls hold the hosted
            ' control.
            oCtrl.Bounds = Me.BoundsInSurface
        End Sub

        Friend Overrides Sub OnPreRender()
            MyBase.OnPreRender()
            If oSurface IsNot Nothing Then _
                oSurface.Controls.Add(oCtrl)
        End Sub

        Friend Overrides Sub OnPostRender()
            MyBase.OnPostRender()
            If oSurface IsNot Nothing Then _
                oSurface.Controls.Remove(oCtrl)
        End Sub
    End Class
End Namespace

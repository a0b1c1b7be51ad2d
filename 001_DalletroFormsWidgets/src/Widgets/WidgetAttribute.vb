Namespace Widgets
    ''' <summary>
    ''' Allows to determine which end users of FCS (Framework Controls Suite) can use your widget.
    ''' </summary>
    ''' <remarks>
    ''' The purpose of the WidgetAttribute class is to differenciate widgets in different domain.
    ''' </remarks>
    <AttributeUsage(AttributeTargets.Class, AllowMultiple:=True, Inherited:=True)> _
    Public Class WidgetAttribute
        Inherits Attribute

        ''' <summary>
        ''' Fixed by the constructor argument but still writable through the property.
        ''' </summary>
        Private bDesignTimeVisible As Boolean

        Public Sub New(ByVal _DesignTimeVisible As Boolean)
            bDesignTimeVisible = _DesignTimeVisible
        End Sub

        ''' <summary>
        ''' Gets or set a value indicating whether your widget is shown or not in the toolbox.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>
        ''' This property determines if developpers using a Framework Controls Suite library can use your tools.
        ''' </remarks>
        Public Property DesignTimeVisible() As Boolean
            Get
                Return bDesignTimeVisible
            End Get
            Set(ByVal value As Boolean)
                bDesignTimeVisible = value
            End Set
        End Property

    End Class
End Namespace

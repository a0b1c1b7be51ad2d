Option Strict On
Option Explicit On 

Namespace Widgets

''' <summary>
''' Handlers may replace Item and ItemBounds, but Graphics is fixed. Unlike DrawEventArgs, this
''' class does not inherit EventArgs.
''' </summary>
Public Class DrawListItemEventArgs
    ''' <summary>
    ''' Set by the constructor and the Item setter, neither of which checks it, so it may be
    ''' Nothing.
    ''' </summary>
    Private oItem As Object
    Private oGraphics As System.Drawing.Graphics
    ''' <summary>
    ''' Rectangle is a value type, so the constructor and setter store a copy, and later changes to
    ''' the caller's rectangle do not reach it.
    ''' </summary>
    Private oBounds As System.Drawing.Rectangle


    Public Sub New(ByVal _Item As Object, ByVal g As System.Drawing.Graphics, ByVal _Bounds As System.Drawing.Rectangle)
        ' No base class is declared, so this runs Object's constructor.
        MyBase.New()
        Me.oItem = _Item
        Me.oGraphics = g
        Me.oBounds = _Bounds
    End Sub


    Public Property Item() As Object
        Get
            Return Me.oItem
        End Get
        Set(ByVal Value As Object)
            Me.oItem = Value
        End Set
    End Property

    Public Property ItemBounds() As System.Drawing.Rectangle
        Get
            Return Me.oBounds
        End Get
        Set(ByVal Value As System.Drawing.Rectangle)
            Me.oBounds = Value
        End Set
    End Property


    ''' <summary>
    ''' This class only holds the caller's Graphics and never creates or disposes it.
    ''' </summary>
    Public ReadOnly Property Graphics() As System.Drawing.Graphics
        Get
            Return Me.oGraphics
        End Get
    End Property

End Class
End Namespace

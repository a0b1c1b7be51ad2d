' A menu item that, once bound to a Ribbon, shows and toggles one ribbon setting chosen by Action:
' minimizing the ribbon, or showing the quick-access toolbar below it. For those two actions,
' Checked reads the live state from the ribbon, so there is no stored flag to keep in sync, and
' DoAction flips that same state. Without a ribbon, or for any other action, it behaves as a plain
' checkable item using its stored flag.
Imports System.ComponentModel

Namespace Widgets.Ribbon

Public Class RibbonActionMenuItem
    Inherits MenuItem

    Private oAction As RibbonMenuItemAction
    Public Property Action() As RibbonMenuItemAction
        Get
            Return Me.oAction
        End Get
        Set(ByVal value As RibbonMenuItemAction)
            Me.oAction = value
        End Set
    End Property

    Private oRibbon As Ribbon
    Public Property Ribbon() As Ribbon
        Get
            Return Me.oRibbon
        End Get
        Set(ByVal value As Ribbon)
            Me.oRibbon = value
        End Set
    End Property

    <DefaultValue(GetType(Boolean), "False")> _
    Public Overrides Property Checked() As Boolean
        Get
            If Me.oRibbon IsNot Nothing Then
                Select Case Me.oAction
                    Case RibbonMenuItemAction.MinimizeRibbon
                        ' Popup mode also counts as minimized here, because it is not Regular.
                        Return Me.oRibbon.GetDisplayMode <> RibbonDisplayMode.Regular
                    Case RibbonMenuItemAction.ShowBelow
                        Return Me.oRibbon.QatPosition = QatPosition.Below
                End Select
            End If

            Return MyBase.bChecked
        End Get
        Set(ByVal value As Boolean)
            ' The setter only updates the stored flag, which the getter ignores for the two
            ' ribbon-backed actions.
            If bChecked <> value Then
                bChecked = value
                Me.Invalidate()
            End If
        End Set
    End Property

    Protected Overrides Sub DoAction()
        If Me.oRibbon IsNot Nothing Then
            Select Case Me.oAction
                Case RibbonMenuItemAction.MinimizeRibbon
                    ' Popup and Minimized both switch to Regular; only Regular switches to
                    ' Minimized.
                    If Me.oRibbon.GetDisplayMode <> RibbonDisplayMode.Regular Then
                        Me.oRibbon.SetDisplayMode(RibbonDisplayMode.Regular)
                    Else
                        Me.oRibbon.SetDisplayMode(RibbonDisplayMode.Minimized)
                    End If
                Case RibbonMenuItemAction.ShowBelow
                    If Me.oRibbon.QatPosition = QatPosition.Below Then
                        Me.oRibbon.QatPosition = QatPosition.TitleBar
                    Else
                        Me.oRibbon.QatPosition = QatPosition.Below
                    End If
            End Select
        End If
    End Sub
End Class

End Namespace

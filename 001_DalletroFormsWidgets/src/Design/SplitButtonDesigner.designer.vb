Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms

Namespace Design
Public Class SplitButtonDesigner
    Inherits WidgetBaseDesigner

    Protected oButton As Widgets.SplitButton
    Protected oCreatePopupVerb As DesignerVerb
    Protected oDestroyPopupVerb As DesignerVerb

    '---------------------------------------------------------------------------
    ' Name:      CreateDesignerVerbCollection
    ' Summary:   Adds verbs to component's context menu
    ' In:        None
    ' Out:       None
    ' Note:      None
    '---------------------------------------------------------------------------
    Protected Overrides Sub CreateDesignerVerbCollection()
        MyBase.CreateDesignerVerbCollection()
        oCreatePopupVerb = New DesignerVerb("&Create PopupSurface", New EventHandler(AddressOf Me.OnCreatePopup))
        oDestroyPopupVerb = New DesignerVerb("&Destroy PopupSurface", New EventHandler(AddressOf Me.OnDestroyPopup))
        oVerbsCollection.Add(oCreatePopupVerb)
        oVerbsCollection.Add(oDestroyPopupVerb)
        UpdatePopupVerbs()
    End Sub

    '---------------------------------------------------------------------------
    ' Name:      Initialize
    ' Summary:   Initializes designer and stores component instance
    ' In:        component: reference to the component instance
    ' Out:       None
    ' Note:      None
    '---------------------------------------------------------------------------
    Public Overloads Overrides Sub Initialize(ByVal component As System.ComponentModel.IComponent)
        oButton = DirectCast(component, Widgets.SplitButton)
        MyBase.Initialize(component)
    End Sub

    '---------------------------------------------------------------------------
    ' Name:      OnCreatePopup
    ' Summary:   Creates a new popup surface and assign it to the button DropDown property
    ' In:        None
    ' Out:       None
    ' Note:      None
    '---------------------------------------------------------------------------
    Protected Sub OnCreatePopup(ByVal sender As Object, ByVal e As EventArgs)

        Dim oTrans As DesignerTransaction = Me.oDesignerHost.CreateTransaction("&Create PopupSurface")
        Dim oPopup As Widgets.Popup = DirectCast(Me.oDesignerHost.CreateComponent(GetType(Widgets.Popup)), Widgets.Popup)

        Me.oComponentChangeService.OnComponentChanging(Me.oButton, TypeDescriptor.GetProperties(Me.oButton)("DropDown"))
        Me.oButton.DropDown = oPopup
        Me.oComponentChangeService.OnComponentChanged(Me.oButton, TypeDescriptor.GetProperties(Me.oButton)("DropDown"), Nothing, oPopup)

        If Me.oButton.SplitButtonStyle = Widgets.SplitButtonStyle.None Then
            Me.oComponentChangeService.OnComponentChanging(Me.oButton, TypeDescriptor.GetProperties(Me.oButton)("SplitButtonStyle"))
            Me.oButton.SplitButtonStyle = Widgets.SplitButtonStyle.Independant
            Me.oComponentChangeService.OnComponentChanged(Me.oButton, TypeDescriptor.GetProperties(Me.oButton)("SplitButtonStyle"), Nothing, Nothing)
        End If

        oTrans.Commit()
        UpdatePopupVerbs()

    End Sub

    '---------------------------------------------------------------------------
    ' Name:      DoPreDrag
    ' Summary:   Collapse the popup surface if it was displayed
    '            before draging a Surface or a Widget
    ' In:        None
    ' Out:       None
    ' Note:      None
    '---------------------------------------------------------------------------
    Protected Overloads Overrides Sub DoPreDrag()
        If Not Me.oButton.DropDown Is Nothing AndAlso Me.oButton.DropDown.IsShown Then
            Dim ButtonDropDownDesigner As PopupDesigner = DirectCast(Me.oButton.DropDown.GetDesigner(), PopupDesigner)
            If Not ButtonDropDownDesigner Is Nothing Then
                ButtonDropDownDesigner.ClosePopup()
            End If
        End If
    End Sub

    '---------------------------------------------------------------------------
    ' Name:      OnSelectionChanged
    ' Summary:   Handles component selection
    ' In:        sender: not used
    '            e: EventArgs not used
    ' Out:       None
    ' Note:      Override of base method
    '---------------------------------------------------------------------------
    Protected Overloads Overrides Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        MyBase.OnSelectionChanged(sender, e)
        If Me.bSelected Then
            UpdatePopupVerbs()
        End If
    End Sub

    Protected Sub OnDestroyPopup(ByVal sender As Object, ByVal e As EventArgs)

        If MessageBox.Show("All associated components will be permanently destroyed ...", "Delete PopupSurface", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
            Dim oTrans As DesignerTransaction
            If Not oDesignerHost Is Nothing Then
                oTrans = oDesignerHost.CreateTransaction("Destroy PopupSurface")
                Try
                    Dim oPopup As Widgets.Popup = DirectCast(oWidget, Widgets.SplitButton).DropDown

                    Me.oComponentChangeService.OnComponentChanging(oPopup, TypeDescriptor.GetProperties(oPopup)("RootWidget"))
                    oPopup.SetRelatedWidget(Nothing)
                    Me.oComponentChangeService.OnComponentChanged(oPopup, TypeDescriptor.GetProperties(oPopup)("RootWidget"), Nothing, Nothing)

                    Me.oComponentChangeService.OnComponentChanging(Me.oButton, TypeDescriptor.GetProperties(Me.oButton)("SplitButtonStyle"))
                    Me.oButton.SplitButtonStyle = Widgets.SplitButtonStyle.None
                    Me.oComponentChangeService.OnComponentChanged(Me.oButton, TypeDescriptor.GetProperties(Me.oButton)("SplitButtonStyle"), Nothing, Nothing)

                    Me.oDesignerHost.DestroyComponent(oPopup)
                    oTrans.Commit()
                    Me.oButton.Layout()
                    UpdatePopupVerbs()
                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                    oTrans.Cancel()
                End Try
            End If

        End If

    End Sub

    Protected Sub UpdatePopupVerbs()
        oCreatePopupVerb.Enabled = Me.oButton.DropDown Is Nothing
        oDestroyPopupVerb.Enabled = Not (Me.oButton.DropDown Is Nothing)
    End Sub

End Class

End Namespace

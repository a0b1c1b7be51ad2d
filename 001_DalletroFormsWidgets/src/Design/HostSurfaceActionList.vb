' Provides the smart-tag panel for a HostSurfaceBase component in the designer. It shows one
' header with a DockStyle property item and a second header with a method item. The Dock property
' reads and writes the component through its TypeDescriptor property descriptors, using names
' returned by StringDecryptor.
Imports System.ComponentModel
Imports System.ComponentModel.Design

Namespace Design
Public Class HostSurfaceActionList
    Inherits DesignerActionList

    Private oDesigner As HostSurfaceBaseDesigner
    Private oComponent As HostSurfaceBase

    Public Sub New(ByVal _Designer As HostSurfaceBaseDesigner)
        MyBase.New(_Designer.Component)
        oDesigner = _Designer
        ' The designer's component must be a HostSurfaceBase; otherwise CType throws an
        ' InvalidCastException here.
        oComponent = CType(oDesigner.Component, HostSurfaceBase)
    End Sub

    Public Property Dock() As DockStyle
        Get
            ' If the property is not found, GetProperty returns Nothing, and CType turns that into
            ' the zero value of DockStyle.
            Return CType(GetProperty(StringDecryptor.GetString(262913736)), DockStyle)
        End Get
        Set(ByVal Value As DockStyle)
            ' Comparing with the current value first skips the descriptor write when nothing
            ' changed.
            If Value <> Dock Then
                SetProperty(StringDecryptor.GetString(262913736), Value)
            End If
        End Set
    End Property

    Public Overrides Function GetSortedActionItems() As DesignerActionItemCollection
        Dim oList As New DesignerActionItemCollection
        oList.Add(New DesignerActionHeaderItem(StringDecryptor.GetString(262913751)))
        oList.Add(New DesignerActionPropertyItem(StringDecryptor.GetString(262913736), StringDecryptor.GetString(262913736), StringDecryptor.GetString(262913751)))
        oList.Add(New DesignerActionHeaderItem(StringDecryptor.GetString(262913312)))
        oList.Add(New DesignerActionMethodItem(Me, StringDecryptor.GetString(262911337), StringDecryptor.GetString(262911337), StringDecryptor.GetString(262913312)))
        Return oList
    End Function

    Private Sub ShowLicenseDialog()
        ' The Using block disposes the form once the modal dialog closes.
        Using oForm As New Dalletro.Forms.Licensing.FormInstallLicense()
            oForm.LoadFromLicense()
            oForm.ShowDialog()
        End Using
    End Sub

    Private Sub SetProperty(ByVal PropName As String, ByVal Value As Object)
        Dim oProperty As System.ComponentModel.PropertyDescriptor
        oProperty = TypeDescriptor.GetProperties(oComponent)(PropName)
        ' An unknown property name is ignored and no value is written.
        If Not (oProperty Is Nothing) Then
            oProperty.SetValue(oComponent, Value)
        End If
    End Sub

    Private Function GetProperty(ByVal PropName As String) As System.Object
        Dim oProperty As System.ComponentModel.PropertyDescriptor
        oProperty = TypeDescriptor.GetProperties(oComponent)(PropName)
        If Not (oProperty Is Nothing) Then
            Return oProperty.GetValue(oComponent)
        End If
        Return Nothing
    End Function

End Class
End Namespace

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Drawing.Design
Imports System.Windows.Forms

''' <summary>
''' The host's part of design time and no more: a DesignSurface loads a Form, a MenuCommandService
''' is added to it, and a HostSurface, a DalletroRibbon and a DalletroStatusBar are created through
''' its designer host as a toolbox drop creates them, so the host attaches the library's designers
''' and runs their new-component setup. The design view is then shown in a window.
''' Under Mono each designer's Initialize stops where it reads ControlDesigner.BehaviorService, which
''' Mono's System.Design does not implement: the host has already added the component and attached
''' its designer, so the example reports the stop and shows the component as the host left it.
''' </summary>
Module DesignHostExample
	<STAThread>
	Sub Main()
		Dim oSurface As New DesignSurface()
		CType(oSurface.GetService(GetType(IServiceContainer)), IServiceContainer).AddService(GetType(IMenuCommandService), New MenuCommandService(oSurface))
		oSurface.BeginLoad(GetType(Form))
		Dim oHost As IDesignerHost = CType(oSurface.GetService(GetType(IDesignerHost)), IDesignerHost)
		Dim oForm As Form = CType(oHost.RootComponent, Form)
		oForm.Text = "Designed form"
		oForm.ClientSize = New Size(640, 400)
		' Fill first, so the ribbon and the status bar take their edges before it.
		Dim colTypes As Type() = {GetType(Dalletro.Forms.Widgets.HostSurface), GetType(Dalletro.Forms.Widgets.Widgets.Ribbon.DalletroRibbon), GetType(Dalletro.Forms.Widgets.Widgets.Ribbon.DalletroStatusBar)}
		Dim colDocks As DockStyle() = {DockStyle.Fill, DockStyle.Top, DockStyle.Bottom}
		For i As Integer = 0 To colTypes.Length - 1
			Dim oType As Type = colTypes(i)
			Try
				Call New ToolboxItem(oType).CreateComponents(oHost, New Hashtable())
			Catch ex As NotImplementedException
				Console.WriteLine(oType.Name & ": Mono's System.Design stopped the designer: " & ex.Message & " (" & ex.StackTrace.Split(ChrW(10))(0).Trim() & ")")
			End Try
			Dim oControl As Control = oHost.Container.Components.OfType(Of Control)().Last(Function(c) oType.IsInstanceOfType(c))
			oControl.Dock = colDocks(i)
			oForm.Controls.Add(oControl)
			Console.WriteLine(oType.Name & " added with " & oHost.GetDesigner(oControl).GetType().Name)
		Next
		Dim oWindow As New Form()
		oWindow.Text = "DesignSurface: design view"
		oWindow.ClientSize = New Size(700, 460)
		Dim oView As Control = CType(oSurface.View, Control)
		oView.Dock = DockStyle.Fill
		oWindow.Controls.Add(oView)
		Application.Run(oWindow)
	End Sub
End Module

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Common
Imports System.Drawing.Imaging
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' Concrete surface that is edited by HostSurfaceDesigner and licensed through
''' ProductLicenseProvider.
''' </summary>
<Designer(GetType(Design.HostSurfaceDesigner))>
<System.ComponentModel.LicenseProvider(GetType(ProductLicenseProvider))>
Public Class HostSurface
	Inherits HostSurfaceBase

End Class

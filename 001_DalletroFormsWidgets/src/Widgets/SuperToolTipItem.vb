Imports System.ComponentModel
Imports System.Drawing.Design

Namespace Widgets

	''' <summary>
	''' Represent an entry in a SuperToolTip.
	''' </summary>
	<Serializable()> _
	<Editor(GetType(SuperToolTipItemEditor), GetType(UITypeEditor))> _
	<TypeConverter(GetType(SuperToolTipItemConverter))> _
	Public Class SuperToolTipItem

		Private sTitle As String
		Private sDescription As String
		Private sFooterText As String
		Private oImage As Bitmap
		Private sContextualHelpId As String

		''' <summary>
		''' Initializes a new instance of the SuperToolTipItem class.
		''' </summary>
		''' <param name="_Title"></param>
		''' <param name="_Desc"></param>
		''' <param name="_FooterText"></param>
		''' <param name="_Image"></param>
		Public Sub New(ByVal _Title As String, ByVal _Desc As String, ByVal _FooterText As String, ByVal _Image As Bitmap)
			' Values are stored as given. Nothing is accepted for every argument.
			MyBase.New()
			sTitle = _Title
			sDescription = _Desc
			sFooterText = _FooterText
			oImage = _Image
		End Sub

		''' <summary>
		''' Initializes a new instance of the SuperToolTipItem class.
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' The value is stored as given, with no validation.
		''' </summary>
		Public Property ContextualHelpId() As String
			Get
				Return sContextualHelpId
			End Get
			Set(ByVal Value As String)
				sContextualHelpId = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the title of this super tooltip item.
		''' </summary>
		Public Property Title() As String
			Get
				Return sTitle
			End Get
			Set(ByVal Value As String)
				sTitle = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the description of this item.
		''' </summary>
		Public Property Description() As String
			Get
				Return sDescription
			End Get
			Set(ByVal Value As String)
				sDescription = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the footer of this item.
		''' </summary>
		Public Property FooterText() As String
			Get
				Return sFooterText
			End Get
			Set(ByVal Value As String)
				sFooterText = Value
			End Set
		End Property

		''' <summary>
		''' Gets or sets the image of this item.
		''' </summary>
		<DefaultValue(GetType(Bitmap), Nothing)> _
		Public Property Image() As Bitmap
			Get
				Return oImage
			End Get
			Set(ByVal Value As Bitmap)
				oImage = Value
			End Set
		End Property

		''' <summary>
		''' Gets a boolean value specifying if this item has a footer text defined.
		''' </summary>
		<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
		Public ReadOnly Property ShowFooter()
			Get
				' The footer counts as present only when the text is neither Nothing nor empty;
				' whitespace counts as text. The property has no declared type, so callers receive
				' an Object holding the Boolean.
				Return Not String.IsNullOrEmpty(sFooterText)
			End Get
		End Property

	End Class

End Namespace

Option Explicit On
Option Strict On

Imports System.Drawing
Imports Dalletro.Forms.Widgets.Widgets
Imports Dalletro.Forms.Widgets.Widgets.Ribbon
Imports Dalletro.Forms.Widgets.Design
Imports Dalletro.Forms.Widgets.Layout
Imports Dalletro.Forms.DalletroForm
Imports Dalletro.Forms.Widgets.Animation

Namespace Rendering
    ''' <summary>
    ''' Provides methods any renderer must implement.
    ''' </summary>
    Public Interface IToolkitRenderer

        ''' <summary>
        ''' The event carries no arguments, so listeners cannot tell what changed and must redraw
        ''' everything they show.
        ''' </summary>
        Event RedrawNeeded()

        ''' <summary>
        ''' Returns free text rather than a System.Version, so callers should not rely on any
        ''' format.
        ''' </summary>
        Function GetVersion() As String

        ''' <summary>
        ''' Gets the renderer for form management.
        ''' </summary>
        ReadOnly Property FormRenderer() As IFormTheme

        ''' <summary>
        ''' Gets the foreground color used for light coloration context.
        ''' </summary>
        ReadOnly Property LightForeColor() As Color

        ''' <summary>
        ''' Gets the hyperlink color.
        ''' </summary>
        ReadOnly Property HyperlinkForeColor() As Color

        ''' <summary>
        ''' Gets the dark forecolor
        ''' </summary>
        ReadOnly Property DarkForeColor() As Color

        ''' <summary>
        ''' Gives access to the animation manager this renderer uses for state transitions.
        ''' </summary>
        ReadOnly Property AnimationManager() As AnimationManager


#Region "Innner-Widget Rendering"


        ''' <summary>
        ''' Draws ribbon's background.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oRibbon">A ribbon Widget.</param>
        ''' <remarks>This method is called to draw ribbon background.</remarks>
        Sub DrawRibbonBackground(ByVal g As System.Drawing.Graphics, ByVal oRibbon As Ribbon)

        ''' <summary>
        ''' Takes the switcher widget rather than a rectangle, so the implementer reads the bounds
        ''' from the widget itself.
        ''' </summary>
        Sub DrawRibbonPageSwitcherBackground(ByVal g As System.Drawing.Graphics, ByVal oPg As RibbonPageSwitcher)

        ''' <summary>
        ''' Draws a ribbon tab button foreground.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oButton">A ribbon tab button.</param>
        ''' <remarks>This method is called to draw foreground of a ribbon tabbutton.</remarks>
        Sub DrawRibbonTabButtonForeground(ByVal g As System.Drawing.Graphics, ByVal oButton As RibbonTabButton)

        ''' <summary>
        ''' Draws a ribbon tab button background.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oButton">A ribbon tab button.</param>
        ''' <remarks>This method is called to draw background of a ribbon tabbutton.</remarks>
        Sub DrawRibbonTabButtonBackground(ByVal g As System.Drawing.Graphics, ByVal oButton As RibbonTabButton)

        ''' <summary>
        ''' Draws ribbon's group background and border.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oGroup">A ribbon group Widget.</param>
        ''' <remarks>This method is called to draw background and border of a ribbon group.</remarks>
        Sub DrawRibbonGroupBackground(ByVal g As System.Drawing.Graphics, ByVal oGroup As RibbonGroup)

        ''' <summary>
        ''' Foreground counterpart of DrawRibbonGroupBackground; both receive the same group.
        ''' </summary>
        Sub DrawRibbonGroupForeground(ByVal g As System.Drawing.Graphics, ByVal oGroup As RibbonGroup)

        ''' <summary>
        ''' Draws Quick Access Toolbar background.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oQat">The Quick Accces ToolBar Widget.</param>
        ''' <remarks>This method is called to draw Quick Access Toolbar background.</remarks>
        Sub DrawQatBackground(ByVal g As System.Drawing.Graphics, ByVal oQat As QAT)

        ''' <summary>
        ''' Background half for a ButtonGroup; its foreground is drawn by the next member.
        ''' </summary>
        Sub DrawButtonGroupBackground(ByVal g As System.Drawing.Graphics, ByVal oGroup As ButtonGroup)

        ''' <summary>
        ''' Foreground half for a ButtonGroup, separate from its background.
        ''' </summary>
        Sub DrawButtonGroupForeground(ByVal g As System.Drawing.Graphics, ByVal oGroup As ButtonGroup)

        ''' <summary>
        ''' Draws background of the gallery group.
        ''' </summary>
        Sub DrawRibbonGroupGalleryBackground(ByVal g As System.Drawing.Graphics, ByVal oGallery As RibbonGroupGallery)

        ''' <summary>
        ''' Draws background of ribbon text widget.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oTextField">A ribbon text widget.</param>
        ''' <remarks>This method is called to draw background of a ribbon text widget.</remarks>
        Sub DrawRibbonTextWidgetBackground(ByVal g As System.Drawing.Graphics, ByVal oTextField As TextField)

        ''' <summary>
        ''' Draws background of Quick Access Toolbar positionned below ribbon.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oRect">The client rectangle of the Quick Access Toolbar.</param>
        ''' <remarks>This method is called to draw background of Quick Access Toolbar positionned below Ribbon.</remarks>
        Sub DrawQatBelowBackground(ByVal g As System.Drawing.Graphics, ByVal oRect As Rectangle)

        ''' <summary>
        ''' Draws background of the application's menu.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oMenu">The application's menu.</param>
        ''' <remarks>This method is called to draw background of the application's menu.</remarks>
        Sub DrawApplicationMenuBackground(ByVal g As System.Drawing.Graphics, ByVal oMenu As ApplicationMenu)

        ''' <summary>
        ''' Draws background of the application's menu heading.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oHeading">The heading to be drawn.</param>
        ''' <remarks>This method is called to draw background of the application's menu heading.</remarks>
        Sub DrawMenuHeading(ByVal g As System.Drawing.Graphics, ByVal oHeading As MenuHeading)

        ''' <summary>
        ''' Draws popup window's background.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oPopup">A popup Widget.</param>
        ''' <remarks>This method is called to draw popup window's background</remarks>
        Sub DrawPopupBackground(ByVal g As System.Drawing.Graphics, ByVal oPopup As Popup)

        ''' <summary>
        ''' oResizeType selects the grip to draw: None, Vertical or Both.
        ''' </summary>
        Sub DrawPopupResizeArea(ByVal g As System.Drawing.Graphics, ByVal oRect As Rectangle, ByVal oResizeType As PopupResizeType)

        ''' <summary>
        ''' Draws a caption button.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oButton">The button to be drawn</param>
        ''' <param name="oRect">The recangle to be drawn in.</param>
        ''' <param name="oType">The button's type.</param>
        ''' <remarks>This method is called to draw a caption button.</remarks>
        Sub DrawCaptionButton(ByVal g As System.Drawing.Graphics, ByVal oButton As Widgets.Button, ByVal oRect As Rectangle, ByVal oType As TitleBarButtonType)

        ''' <summary>
        ''' Draws button's background.
        ''' Implements rendering of MenuHeaderButtonStyle.
        ''' </summary>
        Sub DrawApplicationButtonBackground(ByVal g As System.Drawing.Graphics, ByVal oButton As Widgets.Button)

        ''' <summary>
        ''' Draws a widget's background.
        ''' Draws background of the widget only depending of it's states.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oWidget">A Widget.</param>
        Sub DrawDefaultBackground(ByVal g As System.Drawing.Graphics, ByVal oWidget As Widgets.WidgetBase)

        ''' <summary>
        ''' Draws a widget's border.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oWidget">A Widget.</param>
        Sub DrawDefaultBorder(ByVal g As System.Drawing.Graphics, ByVal oWidget As Widgets.WidgetBase)

        ''' <summary>
        ''' A single call paints the whole progress bar; there is no separate foreground member.
        ''' </summary>
        Sub DrawProgressBar(ByVal g As System.Drawing.Graphics, ByVal oBar As Widgets.ProgressBar)

        ''' <summary>
        ''' Takes the separator widget, so the implementer reads its bounds from the widget.
        ''' </summary>
        Sub DrawToolBarSeparator(ByVal g As System.Drawing.Graphics, ByVal oSeparator As Widgets.ToolBarSeparator)

        ''' <summary>
        ''' Gallery buttons have their own background, distinct from DrawButtonBackground.
        ''' </summary>
        Sub DrawGalleryButtonBackground(ByVal g As System.Drawing.Graphics, ByVal oButton As GalleryButton)

        ''' <summary>
        ''' Draws trackbar button's background.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oButton">A trackbar button.</param>
        ''' <remarks>This method is called to draw trackbar button's background.</remarks>
        Sub DrawTrackBarButtonBackGround(ByVal g As System.Drawing.Graphics, ByVal oButton As RepeatButton)

        ''' <summary>
        ''' Draws the drop-down button of a combo box separately from the box itself.
        ''' </summary>
        Sub DrawComboBoxButtonBackground(ByVal g As System.Drawing.Graphics, ByVal oButton As ComboBoxButton)

        ''' <summary>
        ''' Paired with DrawComboboxForeground in the Regular Renderer region.
        ''' </summary>
        Sub DrawComboBoxBackground(ByVal g As System.Drawing.Graphics, ByVal oCombo As ComboBox)

        ''' <summary>
        ''' Draws listbox's background.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oList">A ListBox widget.</param>
        Sub DrawListBoxBackground(ByVal g As System.Drawing.Graphics, ByVal oList As ListBox)

        ''' <summary>
        ''' DrawListBoxItemSelection takes the same arguments; both members must be implemented.
        ''' </summary>
        Sub DrawListBoxSelectionBackground(ByVal g As System.Drawing.Graphics, ByVal oRect As Rectangle)

        ''' <summary>
        ''' Draws listbox's foreground.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oList">A ListBox widget.</param>
        Sub DrawListBoxForeground(ByVal g As System.Drawing.Graphics, ByVal oList As ListBox)

        ''' <summary>
        ''' Draws vertical scrollbar's background.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oVscroll">An Vertical ScrollBar Widget</param>
        Sub DrawVScrollBarBackground(ByVal g As System.Drawing.Graphics, ByVal oVscroll As VScrollBar)

        ''' <summary>
        ''' Draws scrollbar's buttons backgrounds.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oButton">A ScrollBarButton.</param>
        Sub DrawScrollBarButtonBackground(ByVal g As System.Drawing.Graphics, ByVal oButton As ScrollBarButton, ByVal _Mode As RibbonScrollBarMode)

        ''' <summary>
        ''' Draws vertical scrollbar's thumb.
        ''' </summary>
        Sub DrawScrollBarThumbBackground(ByVal g As System.Drawing.Graphics, ByVal oThumb As ScrollBarThumb)

        ''' <summary>
        ''' Draws ribbon's Textbox's background.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oTextField">The ribbon's Textbox widget.</param>
        Sub DrawTextFieldBackground(ByVal g As Drawing.Graphics, ByVal oTextField As TextField)

        ''' <summary>
        ''' Draws a standard button's background.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oButton">A standard button widget.</param>
        ''' <remarks>This method is called to draw a standard button's background.</remarks>
        Sub DrawButtonBackground(ByVal g As Drawing.Graphics, ByVal oButton As Button)

        ''' <summary>
        ''' Split buttons have their own background instead of using DrawButtonBackground.
        ''' </summary>
        Sub DrawSplitButtonBackground(ByVal g As Drawing.Graphics, ByVal oButton As SplitButton)

        ''' <summary>
        ''' Draws checkbox Background with glyph.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oCheckBox">The checkbox to be drawn.</param>
        ''' <remarks>This method is called to draw checkbox background and glyph.</remarks>
        Sub DrawCheckBox(ByVal g As Drawing.Graphics, ByVal oCheckBox As Checkbox, ByVal iAlpha As Integer)

        ''' <summary>
        ''' Draws radio button's background with glyph.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oButton">The radio button to be drawn.</param>
        Sub DrawRadioButton(ByVal g As Drawing.Graphics, ByVal oButton As RadioButton, ByVal iAlpha As Integer)

        ''' <summary>
        ''' Draws toolbar's background.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oToolBar">A ToolBar Widget.</param>
        Sub DrawToolBarBackground(ByVal g As Drawing.Graphics, ByVal oToolBar As ToolBar)

        ''' <summary>
        ''' Draws statusbar's background.
        ''' </summary>
        ''' <param name="g">A System.Drawing.Graphics object.</param>
        ''' <param name="oStatusBar">A Statusbar widget.</param>
        Sub DrawStatusBarBackground(ByVal g As Drawing.Graphics, ByVal oStatusBar As StatusBar)

        ''' <summary>
        ''' Notifies the toolkit's renderer that the widet has changed it's state and maybe ask for animated state transition.
        ''' </summary>
        ''' <param name="_Source">The event source.</param>
        ''' <param name="oButton">The button for which the event is notified.</param>
        Sub ButtonStateChanged(ByVal _Source As AnimationEvent, ByVal oButton As Button)

        ''' <summary>
        ''' Notifies the toolkit's renderer that the widet has changed it's state and maybe ask for animated state transition.
        ''' </summary>
        ''' <param name="_Source">The event source.</param>
        ''' <param name="oText">The textwidget for which the event is notified.</param>
        Sub TextWidgetStateChanged(ByVal _Source As AnimationEvent, ByVal oText As TextField)

#End Region


        'Regular Renderer
#Region "Regular Renderer"
        ''' <summary>
        ''' Foreground half of the combo box, paired with DrawComboBoxBackground.
        ''' </summary>
        Sub DrawComboboxForeground(ByVal g As System.Drawing.Graphics, ByVal oCombo As Widgets.ComboBox)

        ''' <summary>
        ''' Receives only a rectangle and an enabled flag, with no access to the page widget.
        ''' </summary>
        Sub DrawTabPageBackground(ByVal g As System.Drawing.Graphics, ByVal oRect As Rectangle, ByVal bEnabled As Boolean)

        ''' <summary>
        ''' Follows the same pattern as ButtonStateChanged, but accepts any WidgetBase instead of a
        ''' group box type.
        ''' </summary>
        Sub GroupBoxStateChanged(ByVal _Source As AnimationEvent, ByVal oGroupBox As WidgetBase)

        ''' <summary>
        ''' Draws oTip inside oRect; GetToolTipDesiredSize measures the same tip.
        ''' </summary>
        Sub DrawToolTip(ByVal g As System.Drawing.Graphics, ByVal oTip As SuperToolTipItem, ByVal oRect As Rectangle)

        ''' <summary>
        ''' Takes no Graphics, so the region depends only on oRect and can be built before painting.
        ''' </summary>
        Function GetToolTipRegion(ByVal oRect As Rectangle) As Region

        ''' <summary>
        ''' Needs a Graphics because text measurement depends on the device.
        ''' </summary>
        Function GetToolTipDesiredSize(ByVal g As System.Drawing.Graphics, ByVal oTip As SuperToolTipItem) As Size

        ''' <summary>
        ''' Menu items are ToolBarButton widgets; this member draws their background.
        ''' </summary>
        Sub DrawMenuItemBackground(ByVal g As System.Drawing.Graphics, ByVal oButton As ToolBarButton)

        ''' <summary>
        ''' Takes no arguments, so the same border pen serves every widget.
        ''' </summary>
        Function GetBorderPen() As System.Drawing.Pen

        ''' <summary>
        ''' bEnabled chooses between the enabled and disabled glyph brushes.
        ''' </summary>
        Function GetGlyphBrush(ByVal bEnabled As Boolean) As System.Drawing.Brush

        ''' <summary>
        ''' Only a position is given, so the renderer decides the glyph's size.
        ''' </summary>
        Sub DrawPlusButton(ByVal g As System.Drawing.Graphics, ByVal iX As Integer, ByVal iY As Integer)

        ''' <summary>
        ''' Only a position is given, so the renderer decides the glyph's size.
        ''' </summary>
        Sub DrawMinusButton(ByVal g As System.Drawing.Graphics, ByVal iX As Integer, ByVal iY As Integer)

        ''' <summary>
        ''' Only a position is given, so the renderer decides the glyph's size.
        ''' </summary>
        Sub DrawShowDialogButton(ByVal g As System.Drawing.Graphics, ByVal iX As Integer, ByVal iY As Integer)

        ''' <summary>
        ''' The caller supplies the font; bSelected and bEnabled choose the look of oObject.
        ''' </summary>
        Sub DrawListBoxItem(ByVal g As System.Drawing.Graphics, ByVal oFont As System.Drawing.Font, ByVal oRect As System.Drawing.Rectangle, ByVal oObject As Object, ByVal bSelected As Boolean, ByVal bEnabled As Boolean)

        ''' <summary>
        ''' bSelected and bToday are independent, so a day can be both at once.
        ''' </summary>
        Sub DrawMonthCalendarDay(ByVal g As System.Drawing.Graphics, ByVal oFont As System.Drawing.Font, ByVal oRect As System.Drawing.Rectangle, ByVal bSelected As Boolean, ByVal bToday As Boolean)

        ''' <summary>
        ''' bEnabled lets the key tip of a disabled target be drawn differently.
        ''' </summary>
        Sub DrawKeyTip(ByVal g As System.Drawing.Graphics, ByVal oRect As System.Drawing.Rectangle, ByVal sText As String, ByVal bEnabled As Boolean)

        ''' <summary>
        ''' The Quick Access Toolbar options button is a GlyphButton; GlyphButtonType includes
        ''' QatOptions.
        ''' </summary>
        Sub DrawQatOptionsButtonBackground(ByVal g As System.Drawing.Graphics, ByVal oButton As Widgets.GlyphButton)

        ''' <summary>
        ''' DrawListBoxSelectionBackground has the same signature; implement both.
        ''' </summary>
        Sub DrawListBoxItemSelection(ByVal g As System.Drawing.Graphics, ByVal oRect As System.Drawing.Rectangle)

        ''' <summary>
        ''' Draws the tab bar foreground only; each tab's background goes through
        ''' DrawTabItemBackground.
        ''' </summary>
        Sub DrawTabBarForeground(ByVal g As System.Drawing.Graphics, ByVal oTabbar As Widgets.TabBar)

        ''' <summary>
        ''' Per-tab background for a TabButton.
        ''' </summary>
        Sub DrawTabItemBackground(ByVal g As System.Drawing.Graphics, ByVal oTabItem As Widgets.TabButton)

        ''' <summary>
        ''' Group box foreground; state changes reach the renderer through GroupBoxStateChanged.
        ''' </summary>
        Sub DrawGroupBoxForeground(ByVal g As System.Drawing.Graphics, ByVal oGroupBox As Widgets.GroupBox)

        ''' <summary>
        ''' The splitter widget is passed whole, so its bounds come from the widget.
        ''' </summary>
        Sub DrawSplitter(ByVal g As System.Drawing.Graphics, ByVal oSplitter As Widgets.Splitter)

        ''' <summary>
        ''' One of two panel looks for the same Panel type; the caller chooses which member to call.
        ''' </summary>
        Sub DrawGradientPanelBackGround(ByVal g As System.Drawing.Graphics, ByVal oPanel As Widgets.Panel)

        ''' <summary>
        ''' The alternative panel look to DrawGradientPanelBackGround.
        ''' </summary>
        Sub DrawPanelWithShadowsBackground(ByVal g As System.Drawing.Graphics, ByVal oPanel As Widgets.Panel)

#End Region

    End Interface
End Namespace

' Design-surface behavior that resizes a widget while one of its grab handles is dragged.
' OnMouseDown checks that the glyph is a GrabHandleGlyph and that both the BehaviorService and
' IDesignerHost are available. It then records the widget's starting Location and Size, opens a
' designer transaction, pushes itself as the capture behavior and raises changing notifications.
' Each OnMouseMove applies the pointer's movement since the previous move to the edges of the
' handle that was hit. OnMouseUp or OnLoseCapture then calls SaveChangesAfterResizing, which pops
' the behavior, reports the old and new Location and Size, and commits the transaction.
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Windows.Forms.Design.Behavior
Imports System.Windows.Forms
Imports Dalletro.Forms.Widgets.Design
Imports Dalletro.Forms.Widgets.Widgets

'*****************************************************************************************************
Friend NotInheritable Class WidgetResizeBehavior : Inherits System.Windows.Forms.Design.Behavior.Behavior
    ''' <summary>
    ''' lastMove holds the pointer position of the last applied move, so each move adds only the
    ''' change since then rather than the total since mouse down.
    ''' </summary>
    Private lastMouseDown, lastMove As Point
    ''' <summary>
    ''' True from any mouse down until the resize is saved, even when the glyph pressed is not a
    ''' grab handle.
    ''' </summary>
    Private bDragging As Boolean = False
    Dim serviceProvider As IServiceProvider
    ''' <summary>
    ''' Set only once a resize has fully started. The save acts only when it is set and then clears
    ''' it, so a mouse up followed by lost capture commits just once.
    ''' </summary>
    Dim m_bCommitPoint As Boolean = False
    ''' <summary>
    ''' The handle pressed, which decides the edges that follow the pointer.
    ''' </summary>
    Dim m_GrabHandleHit As GrabHandleType
    ''' <summary>
    ''' The widget being resized, taken from the grab handle at mouse down.
    ''' </summary>
    Dim m_DraggedObject As WidgetBase

    Dim behaviorService As System.Windows.Forms.Design.Behavior.BehaviorService
    Dim designerTransaction As DesignerTransaction
    Dim designerHost As IDesignerHost

    ''' <summary>
    ''' Location and Size at mouse down, reported as the old values when the change is saved.
    ''' </summary>
    Dim moveFrom As Point
    Dim sizeFrom As Size

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="svp"></param>
    ''' <remarks></remarks>
    Sub New(ByVal svp As IServiceProvider)
        ' Services are looked up from this provider at each mouse down, not here.
        serviceProvider = svp


    End Sub
    ''' <summary>
    ''' Find designer for the given widget
    ''' </summary>
    ''' <param name="widget"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDesignerFromComponent(ByVal widget As WidgetBase) As WidgetBaseDesigner
        ' Nothing is returned until a mouse down has obtained the designer host; DirectCast throws
        ' if the widget's designer is not a WidgetBaseDesigner.
        If Not (designerHost Is Nothing) Then
            Return DirectCast(designerHost.GetDesigner(widget), WidgetBaseDesigner)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Finalize resizing
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveChangesAfterResizing()

        ' Return if the mouse isnt down
        bDragging = False
        ' bDragging is cleared before this check, so moves stop even when no resize was started.
        If Not m_bCommitPoint Then Return

        ' release the flag
        m_bCommitPoint = False

        ' commit the change
        If Not (behaviorService Is Nothing) Then

            ' remove the behavior from the stack
            behaviorService.PopBehavior(Me)

        End If

        ' notify the designer that a member has changed
        If Not (designerTransaction Is Nothing) Then

            Dim designer As WidgetBaseDesigner = GetDesignerFromComponent(m_DraggedObject)

            If Not (designer Is Nothing) Then

                ' notify location changed from old -> new. this will result in 
                ' the property being serialized with the proper values
                designer.NotifyPropertyChanged(m_DraggedObject, TypeDescriptor.GetProperties(m_DraggedObject)("Location"), moveFrom, m_DraggedObject.Location)
                ' Both properties are reported, since a left or top drag changes Location as well
                ' as Size.
                designer.NotifyPropertyChanged(m_DraggedObject, TypeDescriptor.GetProperties(m_DraggedObject)("Size"), sizeFrom, m_DraggedObject.Size)

            End If

            ' commit the designer transaction
            designerTransaction.Commit()

        End If

    End Sub


    ''' <summary>
    ''' Finalize resizing if lost capture
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overrides Sub OnLoseCapture(ByVal g As Glyph, ByVal e As System.EventArgs)
        ' Lost capture ends the resize the same way as a mouse up, keeping the bounds reached so
        ' far.
        MyBase.OnLoseCapture(g, e)
        SaveChangesAfterResizing()
    End Sub

    ''' <summary>
    ''' Record the start position
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="button"></param>
    ''' <param name="mouseLoc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function OnMouseDown(ByVal g As Glyph, ByVal button As System.Windows.Forms.MouseButtons, ByVal mouseLoc As System.Drawing.Point) As Boolean

        ' record last mouse down
        lastMouseDown = mouseLoc
        ' Starting lastMove at the press point measures the first move's change from where the
        ' button went down.
        lastMove = mouseLoc
        bDragging = True

        Dim adorner As GrabHandleGlyph = TryCast(g, GrabHandleGlyph)

        If Not (adorner Is Nothing) Then

            m_GrabHandleHit = adorner.GetHandleType()
            ' Both services are needed; without either one, no widget is tracked and no
            ' transaction is opened.
            behaviorService = DirectCast(serviceProvider.GetService(GetType(System.Windows.Forms.Design.Behavior.BehaviorService)), System.Windows.Forms.Design.Behavior.BehaviorService)

            If Not (behaviorService Is Nothing) Then

                designerHost = DirectCast(serviceProvider.GetService(GetType(IDesignerHost)), IDesignerHost)

                If Not (designerHost Is Nothing) Then

                    'set bool to true/flag us as dragging
                    m_bCommitPoint = True
                    m_DraggedObject = adorner.GetWidget()

                    ' record start designer location/size
                    moveFrom = m_DraggedObject.Location
                    sizeFrom = m_DraggedObject.Size

                    ' create designer transaction
                    designerTransaction = designerHost.CreateTransaction("Resize " & m_DraggedObject.Site.Name)

                    ' push into behavior stack
                    behaviorService.PushCaptureBehavior(Me)

                    ' Changing notifications for Location and Size pair with the changed
                    ' notifications sent in SaveChangesAfterResizing.
                    Dim designer As WidgetBaseDesigner = GetDesignerFromComponent(m_DraggedObject)

                    If Not (designer Is Nothing) Then

                        ' inform designer that move and sized is changing
                        designer.NotifyPropertyChanging(m_DraggedObject, TypeDescriptor.GetProperties(m_DraggedObject)("Location"))
                        designer.NotifyPropertyChanging(m_DraggedObject, TypeDescriptor.GetProperties(m_DraggedObject)("Size"))

                    End If
                End If
            End If
        End If
        ' Returning False leaves the mouse down unhandled by this behavior, so other handling
        ' still receives it.
        Return False

    End Function

    ''' <summary>
    ''' Resize the widget
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="button"></param>
    ''' <param name="mouseLoc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function OnMouseMove(ByVal g As System.Windows.Forms.Design.Behavior.Glyph, ByVal button As System.Windows.Forms.MouseButtons, ByVal mouseLoc As System.Drawing.Point) As Boolean
        ' The code acts only during a drag and only when the pointer has moved. The cases use dx =
        ' mouseLoc.X - lastMove.X and dy = mouseLoc.Y - lastMove.Y.
        If bDragging Then

            Dim oldbounds As Rectangle = m_DraggedObject.Bounds
            ' check if we've moved
            If (Not lastMove.Equals(mouseLoc)) Then

                ' find out which grabhandle we have hit


                Select Case m_GrabHandleHit

                    Case GrabHandleType.MiddleRight

                        ' Right edge: width grows by dx, for example width 100 with dx=5 becomes
                        ' 105.
                        m_DraggedObject.Width += (mouseLoc.X - lastMove.X)

                    Case GrabHandleType.MiddleLeft

                        ' Left edge: X moves by dx and width shrinks by dx, so the right edge
                        ' stays put. Left 20, width 100 and dx=5 give Left 25 and width 95.
                        m_DraggedObject.SetBounds(m_DraggedObject.Left + mouseLoc.X - lastMove.X, m_DraggedObject.Bounds.Top, m_DraggedObject.Bounds.Width - (mouseLoc.X - lastMove.X), m_DraggedObject.Bounds.Height, BoundsSpecified.X Or BoundsSpecified.Width)

                    Case GrabHandleType.MiddleTop

                        ' Top edge: Y moves by dy and height shrinks by dy, so the bottom edge
                        ' stays put.
                        m_DraggedObject.SetBounds(m_DraggedObject.Left, m_DraggedObject.Top + mouseLoc.Y - lastMove.Y, m_DraggedObject.Width, m_DraggedObject.Height - mouseLoc.Y + lastMove.Y, BoundsSpecified.Y Or BoundsSpecified.Height)

                    Case GrabHandleType.MiddleBottom

                        ' Bottom edge: height grows by dy.
                        m_DraggedObject.Height += (mouseLoc.Y - lastMove.Y)

                    Case GrabHandleType.UpperLeft

                        ' Corners combine two edge steps. The second SetBounds reads the bounds
                        ' the first one has already changed, which is correct because each step
                        ' touches different edges.
                        m_DraggedObject.SetBounds(m_DraggedObject.Left + mouseLoc.X - lastMove.X, m_DraggedObject.Bounds.Top, m_DraggedObject.Bounds.Width - (mouseLoc.X - lastMove.X), m_DraggedObject.Bounds.Height, BoundsSpecified.X Or BoundsSpecified.Width)
                        m_DraggedObject.SetBounds(m_DraggedObject.Left, m_DraggedObject.Top + mouseLoc.Y - lastMove.Y, m_DraggedObject.Width, m_DraggedObject.Height - mouseLoc.Y + lastMove.Y, BoundsSpecified.Y Or BoundsSpecified.Height)

                    Case GrabHandleType.UpperRight

                        ' Upper right applies the top-edge step, then widens by dx.
                        m_DraggedObject.SetBounds(m_DraggedObject.Left, m_DraggedObject.Top + mouseLoc.Y - lastMove.Y, m_DraggedObject.Width, m_DraggedObject.Height - mouseLoc.Y + lastMove.Y, BoundsSpecified.Y Or BoundsSpecified.Height)
                        m_DraggedObject.Width += (mouseLoc.X - lastMove.X)

                    Case GrabHandleType.LowerLeft

                        ' Lower left grows height by dy, then applies the left-edge step.
                        m_DraggedObject.Height += (mouseLoc.Y - lastMove.Y)
                        m_DraggedObject.SetBounds(m_DraggedObject.Left + mouseLoc.X - lastMove.X, m_DraggedObject.Bounds.Top, m_DraggedObject.Bounds.Width - (mouseLoc.X - lastMove.X), m_DraggedObject.Bounds.Height, BoundsSpecified.X Or BoundsSpecified.Width)

                    Case GrabHandleType.LowerRight

                        ' Lower right grows both height and width, keeping the top-left corner
                        ' fixed.
                        m_DraggedObject.Height += (mouseLoc.Y - lastMove.Y)
                        m_DraggedObject.Width += (mouseLoc.X - lastMove.X)

                End Select

                ' The parent container is invalidated so the widget is redrawn at its new bounds.
                m_DraggedObject.ParentContainer.Invalidate()

                ' save last mouse moved
                lastMove = mouseLoc
                ' True marks the move as handled; no drag or an unchanged position returns False.
                Return True
            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' Finalize resizing of widget
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="button"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function OnMouseUp(ByVal g As Glyph, ByVal button As System.Windows.Forms.MouseButtons) As Boolean
        ' The mouse up is always marked as handled, and the save does nothing if no resize began.
        SaveChangesAfterResizing()
        Return True
    End Function
End Class

' Implements a self-painted trackbar control with a minimum, a maximum, an integer value, tick
' marks and an image thumb, laid out horizontally or vertically. RecalculateLayout turns the size,
' range and tick settings into the track rectangle, the tick rectangles, a pixels-per-unit ratio
' and the thumb rectangle; it runs on InitLayout, on size changes and from the range, tick and
' orientation setters. Keyboard input (ProcessCmdKey, ProcessKeyDown) and mouse input
' (OnMouseDown, OnMouseMove) move a working position through IncrementValue, DecrementValue,
' SetMinimum or SetMaximum, which all finish by assigning Value. The Value setter clamps, raises
' ValueChanged and moves the thumb. OnPaintBackground and OnPaint then draw the background, track,
' ticks and thumb, using TrackBarRenderer when visual styles are supported. Thumb images are
' loaded lazily per ThumbState, cached with fuchsia made transparent, and disposed when the
' control is disposed.
Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles
Imports System.Drawing.Drawing2D

Namespace Brarevia.NetTrackBar

    <DefaultProperty("Value"), DefaultEvent("ValueChanged")> _
    <ToolboxBitmap(GetType(NetTrackBar), "NetTrackBar.bmp")> _
    Partial Public Class NetTrackBar
        Inherits System.Windows.Forms.ScrollableControl

#Region " Enums "

        ''' <summary>
        ''' The thumb state picks which cached thumb image is drawn. None makes DrawSliderThumb skip
        ''' the thumb, and InvalidateThumb sets it briefly. None and Normal share the same image,
        ''' because GetCachedThumbImage maps both to bmpThumbImage through Case Else.
        ''' </summary>
        Private Enum ThumbState As Integer
            Normal = 0
            Pressed = 1
            None = 2
            Hover = 3
            Disabled = 4
        End Enum

#End Region

#Region " Delegates "

        ''' <summary>
        ''' ValueChanged uses the plain sender/EventArgs shape and is raised only from the Value
        ''' setter.
        ''' </summary>
        Public Delegate Sub ValueChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region " Fields "

        ''' <summary>
        ''' Working position for keyboard and mouse stepping. Step methods change it first and then
        ''' assign it to Value, whose setter copies the clamped result back, so it equals intValue
        ''' after every assignment.
        ''' </summary>
        Private intCurrentPosition As Integer = 0
        Private sngGradientAngle As Single = 90
        Private clrGradientColor As Color = Color.FromKnownColor(KnownColor.ControlLightLight)
        Private blnGradientEnabled As Boolean = False
        Private intLargeChange As Integer = 5
        Private intMaximum As Integer = 10
        Private intMinimum As Integer = 0
        Private ctlOrientation As Orientation = Orientation.Horizontal
        Private intSmallChange As Integer = 1
        Private blnShowTooltip As Boolean = True
        ''' <summary>
        ''' Zero until the first layout. HorizontalTrackbar or VerticalTrackbar set it to track
        ''' length divided by the value range, and both thumb placement and point-to-value mapping
        ''' use it.
        ''' </summary>
        Private sngPixelsPerUnit As Single = 0
        Private bmpThumbDisabled As Image = Nothing
        Private bmpThumbHover As Image = Nothing
        Private bmpThumbImage As Image = Nothing
        Private bmpThumbPressed As Image = Nothing
        ''' <summary>
        ''' Layout sets its size and the coordinate across the track. SetThumbCoordinates sets only
        ''' the coordinate along the track. OnMouseDown hit-tests against it, and InvalidateThumb
        ''' repaints around it.
        ''' </summary>
        Private rctSliderThumb As RectangleF = New RectangleF
        Private thumbStatus As ThumbState = ThumbState.Normal
        Private teTickAppearance As EdgeStyle = EdgeStyle.Etched
        Private intTickFrequency As Integer = 1
        ''' <summary>
        ''' Eleven ticks match the default range 0 to 10 with frequency 1. InitializeTickFrequency
        ''' recounts it on every layout.
        ''' </summary>
        Private intTickCount As Integer = 11
        ''' <summary>
        ''' Pixel distance between ticks, used only by the non-visual-style tick drawing.
        ''' </summary>
        Private sngLineSpacing As Single = 0
        Private rctBottomRightTickRectangle As Rectangle = New Rectangle
        Private rctTopLeftTickRectangle As Rectangle = New Rectangle
        Private tsTickStyle As TickStyle = TickStyle.BottomRight
        ''' <summary>
        ''' Tick values rebuilt by InitializeTickFrequency. The last entry is always Maximum.
        ''' </summary>
        Private lstTickPositions As List(Of Integer) = Nothing
        ''' <summary>
        ''' Thickness of the track across its axis, in pixels.
        ''' </summary>
        Private intTrackHeight As Integer = 4
        ''' <summary>
        ''' Margin at each end of the track. It is added when a value becomes a pixel and subtracted
        ''' when a pixel becomes a value.
        ''' </summary>
        Private intSlitPadding As Integer = 10
        Private rctTrackRectangle As Rectangle = New Rectangle
        ''' <summary>
        ''' Shows the current value beside the pointer during a left-button drag when ShowTooltip is
        ''' True. Cleanup disposes it.
        ''' </summary>
        Private ToolTip1 As ToolTip = New ToolTip()
        ''' <summary>
        ''' Backing store for Value. The setter keeps it within Minimum to Maximum.
        ''' </summary>
        Private intValue As Integer = 0

#End Region

#Region " Events "

        ''' <summary>
        ''' Raised only when an assignment to Value changes the clamped value, so assigning the
        ''' current value or an out-of-range value that clamps to it raises nothing.
        ''' </summary>
        Public Event ValueChanged As ValueChangedEventHandler

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Designer-style constructor: it runs the parameterless constructor and then adds the
        ''' control to the container, so the container disposes it along with its other components.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            MyClass.New()
            If (container IsNot Nothing) Then
                container.Add(Me)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.New()
            InitializeComponent()
            ' UserPaint and AllPaintingInWmPaint route all drawing through OnPaintBackground and
            ' OnPaint, DoubleBuffer avoids flicker while dragging, ResizeRedraw repaints on every
            ' resize, and SupportsTransparentBackColor lets BackColor be Color.Transparent.
            Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
            ' Sets the default size for the current orientation, which is always Horizontal at
            ' this point; if the size changes, OnSizeChanged builds the first layout.
            Me.InitializeSize()
        End Sub

#End Region

#Region " Public Properties "

        ''' <summary>
        ''' Shadows the inherited shared value so it matches the DefaultValue of "Control" declared
        ''' on BackColor.
        ''' </summary>
        <Description("Gets the default color used to paint the background of control.")> _
        Public Shared Shadows ReadOnly Property DefaultBackColor() As Color
            Get
                Return Color.FromKnownColor(KnownColor.Control)
            End Get
        End Property

        ''' <summary>
        ''' Matches the initial value of clrGradientColor and the DefaultValue declared on
        ''' GradientColor.
        ''' </summary>
        <Description("Gets the default gradient background color.")> _
        Public Shared ReadOnly Property DefaultGradientColor() As Color
            Get
                Return Color.FromKnownColor(KnownColor.ControlLightLight)
            End Get
        End Property

        ''' <summary>
        ''' The start color of the gradient, or the solid fill, in DrawBackground. When it is
        ''' Transparent, OnPaintBackground hands painting to the base class instead.
        ''' </summary>
        <Description("Gets/Sets the background color. Ignored when TransperentMode property is True."), _
         Category("Appearance"), Browsable(True), DefaultValue(GetType(Color), "Control")> _
        Public Overrides Property BackColor() As Color
            Get
                Return MyBase.BackColor
            End Get
            Set(ByVal value As Color)
                If MyBase.BackColor <> value Then
                    MyBase.BackColor = value
                    ' The handle is recreated because CreateParams sets or clears an
                    ' extended-style bit depending on whether BackColor is Transparent, and that
                    ' style is read only when a handle is created.
                    Me.RecreateHandle()
                    Me.SafeInvalidate()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Bit 32 of ExStyle is set for a Transparent BackColor and cleared for any other color.
        ''' The BackColor setter forces this to be read again by recreating the handle.
        ''' </summary>
        Protected Overrides ReadOnly Property CreateParams() As CreateParams
            Get
                Dim cp As CreateParams = MyBase.CreateParams
                If Me.BackColor = Color.Transparent Then
                    cp.ExStyle = cp.ExStyle Or 32
                Else
                    cp.ExStyle = cp.ExStyle And Not 32
                End If
                Return cp
            End Get
        End Property

        ''' <summary>
        ''' Passed as the angle of the LinearGradientBrush in DrawBackground. It has an effect only
        ''' while GradientEnabled is True and BackColor is not Transparent.
        ''' </summary>
        <DefaultValue(90.0F), Category("Appearance"), Browsable(True), _
         Description("Gets/Sets the angle of the gradient.")> _
        Public Property GradientAngle() As Single
            Get
                Return Me.sngGradientAngle
            End Get
            Set(ByVal value As Single)
                If value <> Me.sngGradientAngle Then
                    Me.sngGradientAngle = value
                    Me.SafeInvalidate()
                End If
            End Set
        End Property

        <Description("Enable/Disable Gradient effect."), Category("Appearance"), _
         DefaultValue(False), Browsable(True)> _
        Public Property GradientEnabled() As Boolean
            Get
                Return Me.blnGradientEnabled
            End Get
            Set(ByVal value As Boolean)
                ' Unlike the other appearance setters, this one repaints even when the value is
                ' unchanged.
                Me.blnGradientEnabled = value
                Me.SafeInvalidate()
            End Set
        End Property

        ''' <summary>
        ''' End color of the gradient; the start color is BackColor.
        ''' </summary>
        <Category("Appearance"), DefaultValue(GetType(Color), "ControlLightLight"), _
         Description("Gets/Sets the gradient background color. If BackColor is Transparent the gradient will be ignored."), _
         Browsable(True)> _
        Public Property GradientColor() As Color
            Get
                Return Me.clrGradientColor
            End Get
            Set(ByVal value As Color)
                If value <> Me.clrGradientColor Then
                    Me.clrGradientColor = value
                    Me.SafeInvalidate()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Used by PageUp and PageDown and by clicks on the track beside the thumb. It is stored as
        ''' given, with no range check.
        ''' </summary>
        <Browsable(True), Category("Behavior"), DefaultValue(5), _
         Description("Gets or sets a value to be added to or subtracted from the Value property when the scroll box is moved a large distance.")> _
        Public Property LargeChange() As Integer
            Get
                Return Me.intLargeChange
            End Get
            Set(ByVal value As Integer)
                Me.intLargeChange = value
            End Set
        End Property

        <Browsable(True), Description("Gets/Sets the maximum value for the Value property."), _
         DefaultValue(10), Category("Behavior")> _
        Public Property Maximum() As Integer
            Get
                Return Me.intMaximum
            End Get
            Set(ByVal value As Integer)
                ' Values below Minimum are raised to Minimum, so the range never inverts.
                ' Dependent settings follow: TickFrequency is pulled down to the new Maximum,
                ' Value is clamped, and the layout is rebuilt. Example: Minimum 0, Value 8, and
                ' Maximum set to 5 give Value 5 and raise ValueChanged.
                If Me.intMaximum <> value Then
                    If value < Me.intMinimum Then
                        Me.intMaximum = Me.intMinimum
                    Else
                        Me.intMaximum = value
                    End If
                    If Me.intTickFrequency > Me.intMaximum Then
                        Me.TickFrequency = Me.intMaximum
                    End If
                    ' Value's setter places the thumb with the old pixels-per-unit ratio;
                    ' RecalculateLayout below recomputes the ratio and places the thumb again.
                    If Me.intValue > Me.intMaximum Then
                        Me.Value = Me.intMaximum
                    End If
                    Me.RecalculateLayout()
                    Me.Redraw()
                End If
            End Set
        End Property

        <DefaultValue(0), Description("Gets/Sets the minimum value of Value property."), _
         Category("Behavior"), Browsable(True)> _
        Public Property Minimum() As Integer
            Get
                Return Me.intMinimum
            End Get
            Set(ByVal value As Integer)
                ' Mirror of the Maximum setter. Values above Maximum become Maximum, a
                ' TickFrequency below the new Minimum is raised to it, and Value is clamped
                ' upward. Example: Minimum set to 3 with TickFrequency 1 makes TickFrequency 3.
                If Me.intMinimum <> value Then
                    If value > Me.intMaximum Then
                        Me.intMinimum = Me.intMaximum
                    Else
                        Me.intMinimum = value
                    End If
                    If Me.intTickFrequency < Me.intMinimum Then
                        Me.TickFrequency = Me.intMinimum
                    End If
                    If Me.intValue < Me.intMinimum Then
                        Me.Value = Me.intMinimum
                    End If
                    Me.RecalculateLayout()
                    Me.Redraw()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Changing orientation swaps width and height. Thumb images are rotated at paint time, so
        ''' no image reload is needed.
        ''' </summary>
        <Description("Gets/Sets if the control is displayed horizontally or vertically."), _
         Browsable(True), Category("Appearance")> _
        Public Property Orientation() As Orientation
            Get
                Return Me.ctlOrientation
            End Get
            Set(ByVal value As Orientation)
                If Me.ctlOrientation <> value Then
                    Me.ctlOrientation = value
                    ' Swapping width and height changes the size, so OnSizeChanged rebuilds the
                    ' layout for the new orientation. A square size does not change, so its layout
                    ' is rebuilt here.
                    Me.Size = New Size(Me.Size.Height, Me.Size.Width)
                    If Me.Width = Me.Height Then
                        Me.RecalculateLayout()
                        Me.Redraw()
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read only in OnMouseMove, while the thumb is pressed and the left button is held.
        ''' </summary>
        <DefaultValue(True), Browsable(True), Category("Behavior"), _
         Description("Gets/Sets if tooltip must be dispayed on moving mouse thumb.")> _
        Public Property ShowTooltip() As Boolean
            Get
                Return Me.blnShowTooltip
            End Get
            Set(ByVal value As Boolean)
                Me.blnShowTooltip = value
            End Set
        End Property

        ''' <summary>
        ''' Used by the arrow keys that lie along the bar's axis. It is stored as given, with no
        ''' range check.
        ''' </summary>
        <DefaultValue(1), Browsable(True), Category("Behavior"), _
         Description("Gets/sets the value added to or subtracted from the Value property when the scroll box is moved a small distance.")> _
        Public Property SmallChange() As Integer
            Get
                Return Me.intSmallChange
            End Get
            Set(ByVal value As Integer)
                Me.intSmallChange = value
            End Set
        End Property

        ''' <summary>
        ''' Passed only to TrackBarRenderer. The non-visual-style ticks are plain white lines and
        ''' ignore it.
        ''' </summary>
        <Category("Appearance"), Description("Gets/Sets the appearance of the ticks on the control."), _
         DefaultValue(GetType(EdgeStyle), "Etched"), Browsable(True)> _
        Public Property TickAppearance() As EdgeStyle
            Get
                Return Me.teTickAppearance
            End Get
            Set(ByVal value As EdgeStyle)
                If Me.teTickAppearance <> value Then
                    Me.teTickAppearance = value
                    Me.Redraw()
                End If
            End Set
        End Property

        <Description("Gets or sets a value that specifies the delta between ticks drawn on the control."), _
         Browsable(True), DefaultValue(1), Category("Appearance")> _
        Public Property TickFrequency() As Integer
            Get
                Return Me.intTickFrequency
            End Get
            Set(ByVal value As Integer)
                ' The frequency is clamped to the Minimum–Maximum range. Example: Minimum 0,
                ' Maximum 10 and a request of 20 store 10. With Minimum 0 a frequency of 0 is
                ' accepted; InitializeTickFrequency then steps by 1.
                If Me.intTickFrequency <> value Then
                    If value < Me.intMinimum Then
                        Me.intTickFrequency = Me.intMinimum
                    ElseIf value > Me.intMaximum Then
                        Me.intTickFrequency = Me.intMaximum
                    Else
                        Me.intTickFrequency = value
                    End If
                    Me.RecalculateLayout()
                    Me.Redraw()
                End If
            End Set
        End Property

        <Browsable(True), Category("Appearance"), Description("Gets/Sets ticks appearance on the NetTrackBar"), _
         DefaultValue(GetType(TickStyle), "BottomRight")> _
        Public Property TickStyle() As TickStyle
            Get
                Return Me.tsTickStyle
            End Get
            Set(ByVal value As TickStyle)
                ' Only a repaint is needed, because every layout computes both tick rectangles.
                ' The style also decides which way vertical thumb images are rotated.
                If Me.tsTickStyle <> value Then
                    Me.tsTickStyle = value
                    Me.Redraw()
                End If
            End Set
        End Property

        <DefaultValue(0), Bindable(True), Description("Gets/Sets current position of the thumb on the slider."), _
         Category("Behavior"), Browsable(True)> _
        Public Property Value() As Integer
            Get
                Return Me.intValue
            End Get
            Set(ByVal value As Integer)
                ' The old value is kept, so only a change of the clamped value raises the event.
                Dim oldValue As Integer = Me.intValue
                ' Out-of-range values are clamped rather than rejected. Example: Minimum 0,
                ' Maximum 10 and an assignment of 15 store 10.
                If value < Me.intMinimum Then
                    Me.intValue = Me.intMinimum
                ElseIf value > Me.intMaximum Then
                    Me.intValue = Me.intMaximum
                Else
                    Me.intValue = value
                End If
                ' Keeps the working position equal to the value, so the next keyboard or mouse
                ' step starts from here.
                Me.intCurrentPosition = Me.intValue
                If Me.intValue <> oldValue Then
                    ' Raised before the thumb rectangle moves and before any redraw, so handlers
                    ' already read the new Value.
                    RaiseEvent ValueChanged(Me, New EventArgs())
                End If
                Me.SetThumbCoordinates()
                ' While the thumb is pressed, a drag is in progress, and the IncrementValue or
                ' DecrementValue call that assigned Value redraws once this setter returns.
                If Not Me.IsThumbPressed() Then
                    Me.Redraw()
                End If
            End Set
        End Property

#End Region

#Region " Hidden Properties "

        ''' <summary>
        ''' The scrolling members inherited from ScrollableControl are shadowed with getters that
        ''' return the base value and setters that do nothing. Assignments made through a
        ''' NetTrackBar reference are therefore ignored, and the members are hidden from the
        ''' designer, from serialization and from IntelliSense.
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
         EditorBrowsable(EditorBrowsableState.Never)> _
        Public Shadows Property AutoScroll() As Boolean
            Get
                Return MyBase.AutoScroll
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False), _
         EditorBrowsable(EditorBrowsableState.Never)> _
        Public Shadows Property AutoScrollMargin() As Size
            Get
                Return MyBase.AutoScrollMargin
            End Get
            Set(ByVal value As Size)
            End Set
        End Property

        <EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
         Browsable(False)> _
        Public Shadows Property AutoScrollMinSize() As Size
            Get
                Return MyBase.AutoScrollMinSize
            End Get
            Set(ByVal value As Size)
            End Set
        End Property

        <EditorBrowsable(EditorBrowsableState.Never), Browsable(False), _
         DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Shadows Property AutoScrollOffset() As Point
            Get
                Return MyBase.AutoScrollOffset
            End Get
            Set(ByVal value As Point)
            End Set
        End Property

        <EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
         Browsable(False)> _
        Public Shadows Property AutoScrollPosition() As Point
            Get
                Return MyBase.AutoScrollPosition
            End Get
            Set(ByVal value As Point)
            End Set
        End Property

        ''' <summary>
        ''' Text, ForeColor and Font take no part in painting here. They are hidden the same way,
        ''' and setting them through this type has no effect.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never), Browsable(False), _
         DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Shadows Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        <EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
         Browsable(False)> _
        Public Shadows Property ForeColor() As Color
            Get
                Return MyBase.ForeColor
            End Get
            Set(ByVal value As Color)
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
         EditorBrowsable(EditorBrowsableState.Never)> _
        Public Shadows Property Font() As Font
            Get
                Return MyBase.Font
            End Get
            Set(ByVal value As Font)
            End Set
        End Property

        ''' <summary>
        ''' The scroll-property objects stay readable but are hidden from the designer and from
        ''' IntelliSense.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
         Browsable(False)> _
        Public Shadows ReadOnly Property VerticalScroll() As VScrollProperties
            Get
                Return MyBase.VerticalScroll
            End Get
        End Property

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False), _
         EditorBrowsable(EditorBrowsableState.Never)> _
        Public Shadows ReadOnly Property HorizontalScroll() As HScrollProperties
            Get
                Return MyBase.HorizontalScroll
            End Get
        End Property

#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Draws the background
        ''' </summary>
        Private Sub DrawBackground(ByVal g As Graphics)

            ' Nothing is drawn when either dimension is below 1; LinearGradientBrush does not
            ' accept an empty rectangle.
            If Not (Me.Width >= 1 AndAlso Me.Height >= 1) Then
                Exit Sub
            End If

            Dim r As New Rectangle(0, 0, Me.Width, Me.Height)
            ' The rectangle grows by one pixel on every side so the anti-aliased fill reaches past
            ' each edge. Example: 105 by 45 becomes (-1, -1, 107, 47).
            r.Inflate(1, 1)

            If Me.blnGradientEnabled Then
                ' The gradient runs from BackColor to GradientColor at GradientAngle degrees over
                ' the inflated rectangle.
                Using br As New LinearGradientBrush(r, MyBase.BackColor, Me.clrGradientColor, Me.sngGradientAngle)
                    g.FillRectangle(br, r)
                End Using
            Else
                Using br As New SolidBrush(MyBase.BackColor)
                    g.FillRectangle(br, r)
                End Using
            End If

        End Sub

        ''' <summary>
        ''' Draws the horizontal ticks, aka, markers on the slider
        ''' </summary>
        Private Sub DrawNonVisualStyleTicks(ByVal g As Graphics, ByVal r As Rectangle)
            ' Draws intTickCount vertical white lines across the rectangle's height, starting at
            ' r.X and sngLineSpacing apart. Example: an 85 px rectangle with 11 ticks has spacing
            ' (85 - 1) / 10 = 8.4, so the last line falls at r.X + 84, inside the rectangle.
            Dim x As Single
            For i As Integer = 0 To Me.intTickCount - 1
                x = r.X + (Me.sngLineSpacing * i)
                ' A new 2 px pen with a round end cap is created and disposed for each tick.
                Using penbg As New Pen(Color.White, 2)
                    penbg.EndCap = LineCap.Round
                    g.DrawLine(penbg, x, r.Y, x, r.Y + r.Height)
                End Using
            Next i
        End Sub

        ''' <summary>
        ''' Draws the vertical ticks, aka, markers on the slider
        ''' </summary>
        Private Sub DrawNonVisualStyleVertTicks(ByVal g As Graphics, ByVal r As Rectangle)
            ' Vertical counterpart: horizontal lines across the rectangle's width, starting at r.Y
            ' and sngLineSpacing apart.
            Dim y As Single

            For i As Integer = 0 To Me.intTickCount - 1
                y = r.Y + (Me.sngLineSpacing * i)
                Using penbg As New Pen(Color.White, 2)
                    penbg.EndCap = LineCap.Round
                    g.DrawLine(penbg, r.X, y, r.X + r.Width, y)
                End Using
            Next i
        End Sub

        ''' <summary>
        ''' Draws the tick marks when visual styles are not supported
        ''' </summary>
        Private Sub DrawNonVisualStyleTickMarks(ByVal g As Graphics)

            ' None draws nothing. Both draws on the BottomRight and the TopLeft rectangles, and
            ' each single style draws on its own rectangle only.
            If Me.TickStyle = TickStyle.None Then
                Exit Sub
            End If
            If Me.IsHorizontalTrackbar() Then
                If Me.tsTickStyle = TickStyle.Both OrElse Me.tsTickStyle = TickStyle.BottomRight Then
                    DrawNonVisualStyleTicks(g, Me.rctBottomRightTickRectangle)
                End If
                If Me.tsTickStyle = TickStyle.Both OrElse Me.tsTickStyle = TickStyle.TopLeft Then
                    DrawNonVisualStyleTicks(g, Me.rctTopLeftTickRectangle)
                End If
            Else
                If Me.tsTickStyle = TickStyle.Both OrElse Me.tsTickStyle = TickStyle.BottomRight Then
                    DrawNonVisualStyleVertTicks(g, Me.rctBottomRightTickRectangle)
                End If
                If Me.tsTickStyle = TickStyle.Both OrElse Me.tsTickStyle = TickStyle.TopLeft Then
                    DrawNonVisualStyleVertTicks(g, Me.rctTopLeftTickRectangle)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Draws the tick marks for visual style enabled trackbars
        ''' </summary>
        Private Sub DrawVisualStyleTickMarks(ByVal g As Graphics)
            ' Same side selection as the non-visual-style version. TrackBarRenderer spreads
            ' intTickCount ticks over each rectangle using TickAppearance.
            If Me.TickStyle = TickStyle.None Then
                Exit Sub
            End If
            If Me.IsHorizontalTrackbar() Then
                If Me.tsTickStyle = TickStyle.Both OrElse Me.tsTickStyle = TickStyle.BottomRight Then
                    TrackBarRenderer.DrawHorizontalTicks(g, Me.rctBottomRightTickRectangle, Me.intTickCount, Me.teTickAppearance)
                End If
                If Me.tsTickStyle = TickStyle.Both OrElse Me.tsTickStyle = TickStyle.TopLeft Then
                    TrackBarRenderer.DrawHorizontalTicks(g, Me.rctTopLeftTickRectangle, Me.intTickCount, Me.teTickAppearance)
                End If
            Else
                If Me.tsTickStyle = TickStyle.Both OrElse Me.tsTickStyle = TickStyle.BottomRight Then
                    TrackBarRenderer.DrawVerticalTicks(g, Me.rctBottomRightTickRectangle, Me.intTickCount, Me.teTickAppearance)
                End If
                If Me.tsTickStyle = TickStyle.Both OrElse Me.tsTickStyle = TickStyle.TopLeft Then
                    TrackBarRenderer.DrawVerticalTicks(g, Me.rctTopLeftTickRectangle, Me.intTickCount, Me.teTickAppearance)
                End If
            End If
        End Sub

        Private Sub DrawTickMarks(ByVal g As Graphics)
            ' Visual-style support is checked on every paint, so the choice follows the current
            ' system setting.
            If TrackBarRenderer.IsSupported Then
                Me.DrawVisualStyleTickMarks(g)
            Else
                Me.DrawNonVisualStyleTickMarks(g)
            End If
        End Sub

        ''' <summary>
        ''' Draws the slider when visual styles are not supported
        ''' </summary>
        Private Sub DrawNonVisualStyleSlider(ByVal g As Graphics)
            If Me.IsHorizontalTrackbar() Then
                Using slider As New Pen(Color.White, 4)
                    slider.EndCap = LineCap.Round
                    g.DrawLine(slider, Me.rctTrackRectangle.X, Me.rctTrackRectangle.Y + 2, Me.rctTrackRectangle.X + Me.rctTrackRectangle.Width, Me.rctTrackRectangle.Y + 2)
                End Using

                Using p As New Pen(Color.Gray, 2)
                    p.EndCap = LineCap.Round
                    g.DrawLine(p, Me.rctTrackRectangle.X, Me.rctTrackRectangle.Y, Me.rctTrackRectangle.X + Me.rctTrackRectangle.Width, Me.rctTrackRectangle.Y)
                End Using

            Else
                Using slider As New Pen(Color.White, 4)
                    slider.EndCap = LineCap.Round
                    g.DrawLine(slider, Me.rctTrackRectangle.X + 2, Me.rctTrackRectangle.Y, Me.rctTrackRectangle.X + 2, Me.rctTrackRectangle.Y + Me.rctTrackRectangle.Height)
                End Using

                Using p As New Pen(Color.Gray, 2)
                    p.EndCap = LineCap.Round
                    g.DrawLine(p, Me.rctTrackRectangle.X, Me.rctTrackRectangle.Y, Me.rctTrackRectangle.X, Me.rctTrackRectangle.Y + Me.rctTrackRectangle.Height)
                End Using

            End If

        End Sub

        ''' <summary>
        ''' Draws the visual style enabled slider
        ''' </summary>
        Private Sub DrawVisualStyleSlider(ByVal g As Graphics)
            If Me.IsHorizontalTrackbar() Then
                ' TrackBarRenderer draws the track into the same rectangle the layout computed.
                TrackBarRenderer.DrawHorizontalTrack(g, Me.rctTrackRectangle)
            Else
                TrackBarRenderer.DrawVerticalTrack(g, Me.rctTrackRectangle)
            End If
        End Sub

        Private Sub DrawSlider(ByVal g As Graphics)
            If Not TrackBarRenderer.IsSupported Then
                Me.DrawNonVisualStyleSlider(g)
            Else
                Me.DrawVisualStyleSlider(g)
            End If
        End Sub

        ''' <summary>
        ''' Invalidates the given area; on a transparent background the parent
        ''' is invalidated and repainted instead
        ''' </summary>
        Private Sub SafeInvalidate(ByVal r As Rectangle)
            ' With a transparent background the visible pixels come from the parent, so the parent
            ' invalidates r with its children and then repaints at once through Update. In this
            ' case r must be in the parent's coordinates. Without a parent nothing is invalidated.
            ' Otherwise only the control's own area r is invalidated.
            If Me.BackColor = Color.Transparent Then
                If Me.Parent Is Nothing Then
                    Exit Sub
                End If
                Me.Parent.Invalidate(r, True)
                Me.Parent.Update()
            Else
                Me.Invalidate(r)
            End If
        End Sub

        ''' <summary>
        ''' Each component is rounded with Convert.ToInt32, which rounds halves to the nearest even
        ''' number. Example: a thumb X of 38.5 inflated by 2 gives 36.5, which becomes 36.
        ''' </summary>
        Private Sub SafeInvalidate(ByVal r As RectangleF)
            Dim rect As New Rectangle
            With rect
                .X = Convert.ToInt32(r.X)
                .Y = Convert.ToInt32(r.Y)
                .Width = Convert.ToInt32(r.Width)
                .Height = Convert.ToInt32(r.Height)
            End With
            SafeInvalidate(rect)
        End Sub

        Private Sub SafeInvalidate()
            ' Location and Size give the control's bounds in the parent's coordinates, which the
            ' parent-invalidating overload needs.
            If Me.BackColor = Color.Transparent Then
                Dim rect As New Rectangle(Me.Location, Me.Size)
                SafeInvalidate(rect)
            Else
                Me.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' Invalidates the thumb's current rectangle grown by 2 px on every side. The step methods
        ''' call it before moving the thumb, so the area under the old thumb is repainted.
        ''' </summary>
        Private Sub InvalidateThumb()
            Dim rect As RectangleF
            Dim oldStatus As ThumbState = Me.thumbStatus
            ' While the invalidation runs, the state is None, so any paint of this control during
            ' that time leaves the thumb out. The previous state is restored afterwards.
            Me.thumbStatus = ThumbState.None
            rect = New RectangleF(Me.rctSliderThumb.Location, Me.rctSliderThumb.Size)
            rect.Inflate(2, 2)
            If Me.BackColor = Color.Transparent Then
                ' SafeInvalidate then invalidates the parent, which takes its own coordinates.
                rect.Offset(Me.Location)
            End If
            Me.SafeInvalidate(rect)
            Me.thumbStatus = oldStatus
        End Sub

        ''' <summary>
        ''' Invalidates the whole control and paints it immediately. Unlike SafeInvalidate, it never
        ''' involves the parent.
        ''' </summary>
        Private Sub Redraw()
            Me.Invalidate()
            Me.Update()
        End Sub

#Region " Painting Methods "

        Private Sub DrawSliderThumb(ByVal g As Graphics)
            ' A None state leaves the thumb undrawn.
            If Me.IsThumbHidden() Then
                Exit Sub
            End If
            Me.DrawThumbImage(g, Me.rctSliderThumb)
        End Sub

        Private Sub DrawThumbImage(ByVal g As Graphics, ByVal rect As RectangleF)
            Dim img As Image = Me.GetThumbImage()
            If img IsNot Nothing Then
                If Me.IsHorizontalTrackbar() Then
                    ' The horizontal thumb is drawn unrotated at its image's natural size, from
                    ' the thumb rectangle's location.
                    rect.Height = img.Height
                    rect.Width = img.Width
                Else
                    ' rect is a structure passed by value, so changing its size here never alters
                    ' rctSliderThumb. The image is always drawn at its natural size. Vertical bars
                    ' get a rotated copy on each paint: 90 degrees for TopLeft ticks, 270
                    ' otherwise. The copy is disposed once drawn.
                    Dim bmp As New Bitmap(img)
                    If Me.tsTickStyle = TickStyle.TopLeft Then
                        bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)
                    Else
                        bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
                    End If
                    img = bmp
                    rect.Height = img.Height
                    rect.Width = img.Width
                End If
                g.DrawImage(img, rect)
                ' Only the rotated copy made for a vertical bar is disposed. On a horizontal bar
                ' img is the cached bitmap, which later paints reuse.
                If Not Me.IsHorizontalTrackbar() Then
                    img.Dispose()
                End If
            End If
        End Sub

#End Region

#Region " Support Methods "

        ''' <summary>
        ''' Returns the pointer's coordinate along the track, with no padding removed. Callers
        ''' compare it with GetStartingPosition, the thumb's leading edge, and not with the thumb's
        ''' centre.
        ''' </summary>
        Private Function LocationOnTrack(ByVal p As Point) As Single
            Dim value As Single
            If Me.IsHorizontalTrackbar() Then
                value = p.X
            Else
                value = p.Y
            End If
            Return value
        End Function

        ''' <summary>
        ''' The result is not limited to Maximum: a point past the track's end yields a larger
        ''' value, and IncrementValue then clamps it.
        ''' </summary>
        Private Function GetValueFromPoint(ByVal p As Point) As Integer
            Dim position As Single
            If Me.IsHorizontalTrackbar() Then
                position = p.X - Me.intSlitPadding
            Else
                position = p.Y - Me.intSlitPadding
            End If
            If position > 0 Then
                ' Fix truncates toward zero, so a point between two values maps to the lower one.
                ' Example: x = 50 with padding 10 and 8.5 px per unit gives Minimum + 4.7, which
                ' becomes Minimum + 4. Points at or before the track's start always give Minimum.
                Return Me.intMinimum + CInt(Fix(position / Me.sngPixelsPerUnit))
            End If
            Return Me.intMinimum
        End Function

        ''' <summary>
        ''' Gives the pixel coordinate of the thumb's leading edge for the current working position,
        ''' along the active axis.
        ''' </summary>
        Private Function GetStartingPosition() As Single
            If Me.IsHorizontalTrackbar() Then
                Return Me.GetHorizontalThumbPositionInPixels()
            Else
                Return Me.GetVerticalThumbPositionInPixels()
            End If
        End Function

        ''' <summary>
        ''' Returns the thumb's left edge so that the thumb is centred on the value's pixel.
        ''' Example: 8.5 px per unit, value 4 above Minimum, padding 10 and an 11 px thumb give
        ''' 34 + 10 - 5.5 = 38.5.
        ''' </summary>
        Private Function GetHorizontalThumbPositionInPixels() As Single
            Dim rectangleHalfWidth As Single
            Dim value As Single = Me.sngPixelsPerUnit * (Me.intCurrentPosition - Me.intMinimum)
            value += Me.intSlitPadding
            rectangleHalfWidth = Me.rctSliderThumb.Width / 2
            Return value - rectangleHalfWidth
        End Function

        ''' <summary>
        ''' Y grows downward, so Minimum lies at the top. Example for the default vertical 45 by 105
        ''' size: 85 px track, 8.5 px per unit, and an 11 px thumb height put value 4 at 34 + 10 -
        ''' 5.5 = 38.5.
        ''' </summary>
        Private Function GetVerticalThumbPositionInPixels() As Single
            Dim rectangleHalfHeight As Single
            Dim value As Single = Me.sngPixelsPerUnit * (Me.intCurrentPosition - Me.intMinimum)
            value += Me.intSlitPadding
            rectangleHalfHeight = Me.rctSliderThumb.Height / 2
            Return value - rectangleHalfHeight
        End Function

        ''' <summary>
        ''' Pressed, Hover and Disabled each have their own cache field. Normal and None, through
        ''' Case Else, share bmpThumbImage.
        ''' </summary>
        Private Function GetCachedThumbImage(ByVal targetStatus As ThumbState) As Image
            Select Case targetStatus
                Case ThumbState.Pressed
                    Return Me.bmpThumbPressed
                Case ThumbState.Hover
                    Return Me.bmpThumbHover
                Case ThumbState.Disabled
                    Return Me.bmpThumbDisabled
                Case Else
                    Return Me.bmpThumbImage
            End Select
        End Function

        Private Sub SetCachedThumbImage(ByVal targetStatus As ThumbState, ByVal img As Image)
            Select Case targetStatus
                Case ThumbState.Pressed
                    Me.bmpThumbPressed = img
                Case ThumbState.Hover
                    Me.bmpThumbHover = img
                Case ThumbState.Disabled
                    Me.bmpThumbDisabled = img
                Case Else
                    Me.bmpThumbImage = img
            End Select
        End Sub

        ''' <summary>
        ''' Same state-to-slot mapping as the cache, so each state always resolves to the same
        ''' resource.
        ''' </summary>
        Private Function GetResourceThumbImage(ByVal targetStatus As ThumbState) As Image
            Select Case targetStatus
                Case ThumbState.Pressed
                    Return My.Resources.ThumbPressed
                Case ThumbState.Hover
                    Return My.Resources.ThumbHover
                Case ThumbState.Disabled
                    Return My.Resources.ThumbDisabled
                Case Else
                    Return My.Resources.ThumbImage
            End Select
        End Function

        Private Function GetThumbImage() As Image
            Return Me.GetThumbImage(Me.thumbStatus)
        End Function

        ''' <summary>
        ''' Lazy cache: on a miss, the resource image is loaded, converted to a copy whose fuchsia
        ''' pixels are transparent, and stored. If the resource is Nothing, the cache stays empty
        ''' and the load is tried again on the next call.
        ''' </summary>
        Private Function GetThumbImage(ByVal mode As ThumbState) As Image
            Dim img As Bitmap = CType(Me.GetCachedThumbImage(mode), Bitmap)

            If img Is Nothing Then
                img = CType(Me.GetResourceThumbImage(mode), Bitmap)
                img = TransparentBitmap(img)
                Me.SetCachedThumbImage(mode, img)
            End If

            Return img
        End Function

        Private Function CanValueChange(ByVal p As Point) As Boolean

            ' True when the pointer is on a side the thumb can still move toward. Past the thumb's
            ' pixel position it is True only below Maximum, and before it only above Minimum. A
            ' drag beyond an end therefore stops producing value changes.
            If Me.intCurrentPosition < Me.Maximum AndAlso Me.LocationOnTrack(p) > Me.GetStartingPosition() Then
                ' Past the leading edge and below Maximum, the thumb can still move forward.
                Return True
            End If

            If Me.intCurrentPosition > Me.Minimum AndAlso Me.LocationOnTrack(p) < Me.GetStartingPosition() Then
                Return True
            End If

            Return False
        End Function

        Private Function IsHorizontalTrackbar() As Boolean
            Return Me.ctlOrientation = Orientation.Horizontal
        End Function

        Private Function IsThumbHidden() As Boolean
            Return Me.thumbStatus = ThumbState.None
        End Function

        Private Function IsThumbPressed() As Boolean
            Return Me.thumbStatus = ThumbState.Pressed
        End Function

        ''' <summary>
        ''' Makes a transparent image from a bitmap
        ''' </summary>
        Private Function TransparentBitmap(ByVal source As Bitmap) As Bitmap

            ' A missing source passes through as Nothing, so GetThumbImage leaves the cache slot
            ' empty.
            If source Is Nothing Then
                Return Nothing
            End If

            ' The copy is what MakeTransparent changes, so the source image keeps its fuchsia
            ' pixels.
            Dim returnValue As New Bitmap(source)
            returnValue.MakeTransparent(Color.Fuchsia)
            Return returnValue
        End Function

        Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
            ' Only messages with code 256 reach ProcessKeyDown. A True result marks the key as
            ' handled and skips the base processing.
            If msg.Msg = 256 Then
                If Me.ProcessKeyDown(keyData) Then
                    Return True
                End If
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        ''' <summary>
        ''' keyData includes modifier flags, so combinations such as Shift+Left match no Case and go
        ''' to the base class. Arrow keys across the bar's axis are still consumed but change
        ''' nothing. Up lowers the value of a vertical bar because Minimum lies at the top. PageUp
        ''' always raises the value, whatever the orientation.
        ''' </summary>
        Private Function ProcessKeyDown(ByVal key As System.Windows.Forms.Keys) As Boolean
            Select Case key
                Case Keys.PageUp
                    Me.IncrementValue(Me.LargeChange)
                    Return True
                Case Keys.PageDown
                    Me.DecrementValue(Me.LargeChange)
                    Return True
                Case Keys.Left
                    If Me.IsHorizontalTrackbar() Then
                        Me.DecrementValue(Me.SmallChange)
                    End If
                    Return True
                Case Keys.Right
                    If Me.IsHorizontalTrackbar() Then
                        Me.IncrementValue(Me.SmallChange)
                    End If
                    Return True
                Case Keys.Up
                    If Not Me.IsHorizontalTrackbar() Then
                        Me.DecrementValue(Me.SmallChange)
                    End If
                    Return True
                Case Keys.Down
                    If Not Me.IsHorizontalTrackbar() Then
                        Me.IncrementValue(Me.SmallChange)
                    End If
                    Return True
                Case Keys.Home
                    ' Home and End jump straight to the range's ends.
                    Me.SetMinimum()
                    Return True
                Case Keys.End
                    Me.SetMaximum()
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' Nothing happens when the position is already at Minimum. Otherwise the old thumb area is
        ''' invalidated, the position is lowered and clamped, and the result goes through Value so
        ''' ValueChanged fires. Example: position 3, amount 5 and Minimum 0 give -2, which is
        ''' clamped to 0.
        ''' </summary>
        Private Sub DecrementValue(ByVal amount As Integer)
            If Me.intCurrentPosition > Me.Minimum Then
                Me.InvalidateThumb()
                Me.intCurrentPosition -= amount
                If Me.intCurrentPosition < Me.Minimum Then
                    Me.intCurrentPosition = Me.Minimum
                End If
                Me.Value = Me.intCurrentPosition
                Me.Redraw()
            End If
        End Sub

        ''' <summary>
        ''' Mirror of DecrementValue. Example: position 8, LargeChange 5 and Maximum 10 give 13,
        ''' which is clamped to 10.
        ''' </summary>
        Private Sub IncrementValue(ByVal amount As Integer)
            If Me.intCurrentPosition < Me.Maximum Then
                Me.InvalidateThumb()
                Me.intCurrentPosition += amount
                If Me.intCurrentPosition > Me.Maximum Then
                    Me.intCurrentPosition = Me.Maximum
                End If
                Me.Value = Me.intCurrentPosition
                Me.Redraw()
            End If
        End Sub

        ''' <summary>
        ''' Does nothing when the position already equals Minimum. Otherwise it invalidates the old
        ''' thumb area and assigns Minimum through Value. SetMaximum works the same way toward
        ''' Maximum.
        ''' </summary>
        Private Sub SetMinimum()
            If Me.intCurrentPosition <> Me.Minimum Then
                Me.InvalidateThumb()
                Me.intCurrentPosition = Me.Minimum
                Me.Value = Me.Minimum
                Me.Redraw()
            End If
        End Sub

        Private Sub SetMaximum()
            If Me.intCurrentPosition <> Me.Maximum Then
                Me.InvalidateThumb()
                Me.intCurrentPosition = Me.Maximum
                Me.Value = Me.Maximum
                Me.Redraw()
            End If
        End Sub

        ''' <summary>
        ''' Builds the list of tick positions from the TickFrequency
        ''' and counts the ticks
        ''' </summary>
        Private Sub InitializeTickFrequency()
            ' Minimum never exceeds Maximum, so the loop always adds at least one entry. Example:
            ' range 0 to 10 with frequency 3 yields 0, 3, 6, 9 and a count of 4.
            Me.intTickCount = 0
            Me.lstTickPositions = New List(Of Integer)

            ' A frequency below 1 steps by 1, so the loop always ends.
            For position As Integer = Me.intMinimum To Me.intMaximum Step Math.Max(Me.intTickFrequency, 1)
                Me.lstTickPositions.Add(position)
                Me.intTickCount += 1
            Next position

            ' The last stepped entry is replaced by Maximum, so the example becomes 0, 3, 6, 10.
            ' The count stays 4, and the drawing code spaces those ticks evenly rather than by
            ' value.
            Me.lstTickPositions.RemoveAt(Me.intTickCount - 1)
            Me.lstTickPositions.Add(Me.intMaximum)
        End Sub

        ''' <summary>
        ''' Initialize Size method
        ''' </summary>
        Private Sub InitializeSize()
            ' Default sizes are 105 by 45 for horizontal and the swapped 45 by 105 for vertical.
            If Me.IsHorizontalTrackbar() Then
                Me.Size = New Size(105, 45)
            Else
                Me.Size = New Size(45, 105) 'Vertical Trackbar
            End If
        End Sub

        Private Sub RecalculateLayout()
            ' All four thumb images are requested only to fill the cache; the returned images are
            ' discarded.
            Me.GetThumbImage(ThumbState.Disabled)
            Me.GetThumbImage(ThumbState.Normal)
            Me.GetThumbImage(ThumbState.Pressed)
            Me.GetThumbImage(ThumbState.Hover)
            ' Ticks are counted before the orientation layout, which divides by the tick count to
            ' get the spacing.
            Me.InitializeTickFrequency()
            If Me.IsHorizontalTrackbar() Then
                Me.HorizontalTrackbar()
            Else
                Me.VerticalTrackbar()
            End If
        End Sub

        ''' <summary>
        ''' Lays out a horizontal TrackBar
        ''' </summary>
        Private Sub HorizontalTrackbar()
            ' A Graphics object is needed for TrackBarRenderer's thumb-size query, and the Using
            ' block disposes it.
            Using g As Graphics = Me.CreateGraphics()
                'Set the track rectangle
                Me.rctTrackRectangle.X = Me.ClientRectangle.X + Me.intSlitPadding
                ' The track sits at the vertical middle, using integer division. Example: height
                ' 45 gives Y 22, and width 105 leaves 105 - 20 = 85 px of track.
                Me.rctTrackRectangle.Y = Me.ClientRectangle.Height \ 2
                Me.rctTrackRectangle.Width = Me.ClientRectangle.Width - (Me.intSlitPadding * 2)
                Me.rctTrackRectangle.Height = Me.intTrackHeight

                'Set the bottom-right tick rectangle
                Me.rctBottomRightTickRectangle.X = Me.rctTrackRectangle.X
                ' In horizontal layout the BottomRight ticks lie 8 px below the track and the
                ' TopLeft ticks 8 px above it. Example: track Y 22 puts them at 30 and 14.
                Me.rctBottomRightTickRectangle.Y = Me.rctTrackRectangle.Y + 8
                Me.rctBottomRightTickRectangle.Width = Me.rctTrackRectangle.Width
                Me.rctBottomRightTickRectangle.Height = 4

                'Set the top-left tick rectangle
                Me.rctTopLeftTickRectangle = Me.rctBottomRightTickRectangle
                Me.rctTopLeftTickRectangle.Y = Me.rctTrackRectangle.Y - 8

                'Determine spacing between the individual tickmarks
                Me.sngLineSpacing = CSng(Me.rctBottomRightTickRectangle.Width - 1) / CSng(Math.Max(Me.intTickCount - 1, 1))

                'Set a convenient relationship between pixels per unit
                ' A range of 0 counts as 1, so the thumb sits at the track's start.
                Dim valueRange As Single = Math.Max(Me.Maximum - Me.Minimum, 1)
                ' valueRange is a Single, so this is a floating division. Example: the
                ' default 105 px width leaves an 85 px track; 85 / (10 - 0) = 8.5 px per unit.
                Me.sngPixelsPerUnit = Me.rctTrackRectangle.Width / valueRange

                'Next the frame needs to be set
                If TrackBarRenderer.IsSupported Then
                    ' The visual-style thumb takes the renderer's bottom-pointing size. Without
                    ' visual styles the size is fixed at 11 by 21.
                    Me.rctSliderThumb.Size = TrackBarRenderer.GetBottomPointingThumbSize(g, TrackBarThumbState.Normal)
                Else
                    Me.rctSliderThumb.Size = New SizeF(11, 21)
                End If

                'Set the Slider Thumb Coordinates
                Me.SetThumbCoordinates()
                ' SetThumbCoordinates, called just above, centres the thumb using half its
                ' width, so the thumb size has to be assigned before it. Only X comes from the
                ' value; Y is fixed 8 px above the track's top edge. With the default 45 px height
                ' the track Y is 22, so the thumb Y is 14.
                Me.rctSliderThumb.Y = Me.rctTrackRectangle.Y - 8
            End Using

        End Sub

        ''' <summary>
        ''' Lays out a vertical TrackBar
        ''' </summary>
        Private Sub VerticalTrackbar()
            ' Vertical counterpart of HorizontalTrackbar, with the axes swapped.
            Using g As Graphics = Me.CreateGraphics()
                'Set the track rectangle
                Me.rctTrackRectangle.X = Me.ClientRectangle.Width \ 2
                Me.rctTrackRectangle.Y = Me.ClientRectangle.Y + Me.intSlitPadding
                Me.rctTrackRectangle.Width = Me.intTrackHeight
                Me.rctTrackRectangle.Height = Me.ClientRectangle.Height - (Me.intSlitPadding * 2)

                'Set the bottom-right tick rectangle
                Me.rctBottomRightTickRectangle.Y = Me.rctTrackRectangle.Y
                ' Vertical counterpart: the BottomRight ticks lie 8 px right of the track, the
                ' TopLeft ticks 8 px left of it.
                Me.rctBottomRightTickRectangle.X = Me.rctTrackRectangle.X + 8
                Me.rctBottomRightTickRectangle.Width = 4
                Me.rctBottomRightTickRectangle.Height = Me.rctTrackRectangle.Height

                'Set the top-left tick rectangle
                Me.rctTopLeftTickRectangle = Me.rctBottomRightTickRectangle
                Me.rctTopLeftTickRectangle.X = Me.rctTrackRectangle.X - 8

                'Determine spacing between the individual tickmarks
                Me.sngLineSpacing = CSng(Me.rctBottomRightTickRectangle.Height - 1) / CSng(Math.Max(Me.intTickCount - 1, 1))

                'Set a convenient relationship between pixels per unit
                Dim valueRange As Single = Math.Max(Me.Maximum - Me.Minimum, 1)
                Me.sngPixelsPerUnit = Me.rctTrackRectangle.Height / valueRange

                'Next the frame needs to be set
                If TrackBarRenderer.IsSupported Then
                    ' The right-pointing thumb size is used here. The fallback size is 21 by 11,
                    ' the horizontal one turned sideways.
                    Me.rctSliderThumb.Size = TrackBarRenderer.GetRightPointingThumbSize(g, TrackBarThumbState.Normal)
                Else
                    Me.rctSliderThumb.Size = New SizeF(21, 11)
                End If

                'Set the Slider Thumb Coordinates
                Me.SetThumbCoordinates()
                ' The thumb's X stays 8 px left of the track. Example: track X 22 gives thumb X
                ' 14.
                Me.rctSliderThumb.X = Me.rctTrackRectangle.X - 8
            End Using
        End Sub

        ''' <summary>
        ''' sets the position of the slider thumb
        ''' </summary>
        Private Sub SetThumbCoordinates()
            If Me.IsHorizontalTrackbar() Then
                Me.rctSliderThumb.X = Me.GetHorizontalThumbPositionInPixels()
            Else
                Me.rctSliderThumb.Y = Me.GetVerticalThumbPositionInPixels()
            End If
        End Sub

#End Region

#End Region

#Region " Event Methods "

        Protected Overrides Sub InitLayout()
            ' The layout is rebuilt once the control is placed in a container, before the base
            ' processing runs.
            Me.RecalculateLayout()
            MyBase.InitLayout()
        End Sub

        Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
            MyBase.OnEnabledChanged(e)
            ' Enabling or disabling swaps the thumb state between Disabled and Normal, and so the
            ' thumb image, and then repaints.
            If Not Me.Enabled Then
                Me.thumbStatus = ThumbState.Disabled
            Else
                Me.thumbStatus = ThumbState.Normal
            End If
            Me.SafeInvalidate()
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            ' A disabled control ignores the press completely, so the base MouseDown event is not
            ' raised either.
            If Not Me.Enabled Then
                Exit Sub
            End If
            MyBase.OnMouseDown(e)
            ' Taking focus lets the keyboard keys act after a click.
            Me.Focus()
            ' A press of any button on the thumb starts a drag, which OnMouseMove carries out. A
            ' press elsewhere on the track pages by LargeChange toward the pointer's side of the
            ' thumb's leading edge. A press exactly on that edge changes nothing, and a hidden
            ' thumb blocks paging.
            If Me.rctSliderThumb.Contains(e.Location) Then
                Me.thumbStatus = ThumbState.Pressed
            ElseIf Not Me.IsThumbPressed() Then
                If Me.IsThumbHidden() Then
                    Exit Sub
                End If
                If Me.LocationOnTrack(e.Location) > Me.GetStartingPosition() Then
                    Me.IncrementValue(Me.LargeChange)
                ElseIf Me.LocationOnTrack(e.Location) < Me.GetStartingPosition() Then
                    Me.DecrementValue(Me.LargeChange)
                End If
            End If
        End Sub

        Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
            If Not Me.Enabled Then
                Exit Sub
            End If
            ' Hover selects the hover image. Like OnMouseLeave, this is skipped entirely while the
            ' control is disabled.
            Me.thumbStatus = ThumbState.Hover
            Me.Redraw()
            MyBase.OnMouseEnter(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
            If Not Me.Enabled Then
                Exit Sub
            End If
            Me.thumbStatus = ThumbState.Normal
            Me.Redraw()
            MyBase.OnMouseLeave(e)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            If Not Me.Enabled Then
                Exit Sub
            End If
            MyBase.OnMouseMove(e)
            ' While the thumb is pressed, the pointer is mapped to a value, and the difference is
            ' applied through IncrementValue or DecrementValue, so invalidation, clamping and
            ' ValueChanged follow the same path as keys. If no move toward the pointer is
            ' possible, only a transparent control is redrawn.
            If Me.IsThumbPressed() Then
                If Not Me.CanValueChange(e.Location) Then
                    If Me.BackColor = Color.Transparent Then
                        Me.Redraw()
                        Exit Sub
                    End If
                Else
                    Dim newValue As Integer = Me.GetValueFromPoint(e.Location)
                    ' An equal value goes to DecrementValue(0). Above Minimum this only
                    ' invalidates and redraws, with no change of value.
                    If newValue > Me.intCurrentPosition Then
                        Me.IncrementValue(newValue - Me.intCurrentPosition)
                    Else
                        Me.DecrementValue(Me.intCurrentPosition - newValue)
                    End If
                    If e.Button = MouseButtons.Left Then
                        If Me.blnShowTooltip Then
                            ' The tip appears below the pointer by the current thumb image's
                            ' height plus 8. Example: pointer (50, 20) with a 21 px image gives
                            ' (50, 49).
                            Dim tipLocation As New Point(e.X, e.Y + Me.GetThumbImage().Height + 8)
                            Me.ToolTip1.Show(Me.intValue.ToString(), Me, tipLocation)
                        End If
                    Else
                        Me.ToolTip1.Hide(Me)
                    End If
                End If
            Else
                ' Without a press, moving over the control only sets the state to Hover and hides
                ' any tooltip; nothing is redrawn here.
                Me.thumbStatus = ThumbState.Hover
                Me.ToolTip1.Hide(Me)
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            If Not Me.Enabled Then
                Exit Sub
            End If
            MyBase.OnMouseUp(e)
            ' Releasing always ends the drag by setting Hover, wherever the pointer is. A visible
            ' tooltip stays until the next mouse move made without a press.
            Me.thumbStatus = ThumbState.Hover
            Me.Redraw()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            ' Drawing order is track, then ticks, then thumb, so the thumb stays on top. The base
            ' OnPaint is not called, so the Paint event is not raised for this control.
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            e.Graphics.InterpolationMode = InterpolationMode.HighQualityBicubic
            Me.DrawSlider(e.Graphics)
            Me.DrawTickMarks(e.Graphics)
            Me.DrawSliderThumb(e.Graphics)
        End Sub

        Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            e.Graphics.InterpolationMode = InterpolationMode.HighQualityBicubic
            ' A transparent control lets the base class paint the background from the parent. Any
            ' other color uses DrawBackground with the gradient or a solid fill.
            If Me.BackColor = Color.Transparent Then
                MyBase.OnPaintBackground(e)
                Exit Sub
            End If
            Me.DrawBackground(e.Graphics)
        End Sub

        Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
            MyBase.OnEnter(e)
            ' Runs each time the control receives focus.
            License.CheckLicense()
        End Sub

        Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
            ' The layout is rebuilt before the base raises SizeChanged, so handlers already see
            ' the new layout; ResizeRedraw then repaints.
            Me.RecalculateLayout()
            MyBase.OnSizeChanged(e)
        End Sub

#Region " Cleanup "

        ''' <summary>
        ''' Runs Cleanup when the component is disposed.
        ''' </summary>
        Private Sub NetTrackBar_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
            Me.Cleanup()
        End Sub

        Private Sub Cleanup()

            ' Disposes the tooltip and the four cached thumb bitmaps, and sets each field to
            ' Nothing, so a second call finds nothing to dispose.
            If Me.ToolTip1 IsNot Nothing Then
                Me.ToolTip1.Dispose()
                Me.ToolTip1 = Nothing
            End If
            If Me.bmpThumbDisabled IsNot Nothing Then
                Me.bmpThumbDisabled.Dispose()
                Me.bmpThumbDisabled = Nothing
            End If
            If Me.bmpThumbHover IsNot Nothing Then
                Me.bmpThumbHover.Dispose()
                Me.bmpThumbHover = Nothing
            End If
            If Me.bmpThumbImage IsNot Nothing Then
                Me.bmpThumbImage.Dispose()
                Me.bmpThumbImage = Nothing
            End If
            If Me.bmpThumbPressed IsNot Nothing Then
                Me.bmpThumbPressed.Dispose()
                Me.bmpThumbPressed = Nothing
            End If

        End Sub

#End Region

#End Region

    End Class

End Namespace

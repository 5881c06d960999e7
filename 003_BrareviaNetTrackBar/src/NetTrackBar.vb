Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles
Imports System.Drawing.Drawing2D

''' <summary>
''' This control has the functionality of a Windows Forms TrackBar but with a GDI+ appearance.
''' </summary>
<DefaultEvent("ValueChanged"), ToolboxBitmap(GetType(NetTrackBar), "NetTrackBar.bmp"), DefaultProperty("Value")> _
Public Class NetTrackBar
#Region "Variables and enumerations"
  ''' <summary>
  ''' Variables
  ''' </summary>
  ''' <remarks></remarks>
  Dim m_Value As Integer = 0, m_GradientAngle As Single = 90, m_GradientColor As Color = Color.FromKnownColor(KnownColor.ControlLightLight), m_GradientEnabled As Boolean = False
  Dim m_LargeChange As Integer = 5, m_Maximum As Integer = 10, m_Minimum As Integer = 0, m_Orientation As Windows.Forms.Orientation = Windows.Forms.Orientation.Horizontal
  Dim m_SmallChange As Integer = 1, m_ShowTooltip As Boolean = True, m_PixelsPerUnit As Single = 0
  Dim m_ThumbDisabledImage, m_ThumbHoverImage, m_ThumbImage, m_ThumbPressedImage As Image
  Dim m_ThumbPosRectangle As RectangleF
  Dim m_ControlMode As ControlMode = ControlMode.Normal
  Dim m_TickAppearance As EdgeStyle = EdgeStyle.Etched, m_TickFrequency As Integer = 1
  Dim m_TickCount As Integer = 11, m_TickSpacing As Single = 0
  Dim m_RectBottomRightTicks, m_RectTopLeftTicks As Rectangle, m_TickStyle As Windows.Forms.TickStyle = Windows.Forms.TickStyle.BottomRight
  Dim m_ArrTickPos As List(Of Integer)
  Dim m_TrackThickness As Integer = 4, m_TrackIndent As Integer = 10, m_RectDrawTrack As Rectangle
  ''' <summary>
  ''' Owned by this control and disposed in DisposeGraphics.
  ''' </summary>
  Dim m_ToolTip As New Windows.Forms.ToolTip()
  ''' <summary>
  ''' Value returns this field, which the setter keeps within [Minimum, Maximum]. m_Value is the
  ''' working copy.
  ''' </summary>
  Dim m_CurrentValue As Integer = 0

  Private Enum ControlMode
    Normal = 0
    Pressed = 1
    ''' <summary>
    ''' Set only for the duration of Reset_ThumbArea.
    ''' </summary>
    Hidden = 2
    Hover = 3
    Disabled = 4
  End Enum
#End Region

  ''' <summary>
  ''' Occurs when Value property changed.
  ''' </summary>
  Event ValueChanged(ByVal sender As Object, ByVal e As EventArgs)

#Region "Methods"
  ''' <summary>
  ''' Returns the coordinate of the specified location along the track.
  ''' </summary>
  ''' <returns></returns>
  Private Function Get_LocationOnTrack(ByVal pt As Point) As Single
    ' Projects a point onto the track axis so comparisons work for either orientation.
    If Me.IsOrientationHorizontal Then
      Return pt.X
    Else
      Return pt.Y
    End If
  End Function

  ''' <summary>
  ''' Returns the position of the thumb along the track.
  ''' </summary>
  ''' <returns></returns>
  Private Function Get_ThumbPosition() As Single
    ' Returns the thumb's left or top edge, not its centre. Mouse comparisons are made against
    ' that edge.
    If Me.IsOrientationHorizontal Then
      Return Get_ThumbX()
    Else
      Return Get_ThumbY()
    End If
  End Function

  ''' <summary>
  ''' Returns the x coordinate of thumb's rect's top left.
  ''' </summary>
  ''' <returns></returns>
  Private Function Get_ThumbX() As Single
    Dim halfWidth As Single
    halfWidth = m_ThumbPosRectangle.Width / 2
    ' Left edge that centres the thumb on the value's position past the indent. Example: value 4
    ' above Minimum, 8.5 px per unit, indent 10, thumb width 11 gives 34 + 10 - 5.5 = 38.5.
    Return m_PixelsPerUnit * (m_Value - m_Minimum) + m_TrackIndent - halfWidth
  End Function

  ''' <summary>
  ''' Returns the y coordinate of thumb's rect's top left.
  ''' </summary>
  ''' <returns></returns>
  Private Function Get_ThumbY() As Single
    Dim halfHeight As Single
    halfHeight = m_ThumbPosRectangle.Height / 2
    Return m_PixelsPerUnit * (m_Value - m_Minimum) + m_TrackIndent - halfHeight
  End Function

  Private Function Get_CachedThumbImage(ByVal state As ControlMode) As Image
    Select Case state
      Case ControlMode.Hover
        Return m_ThumbHoverImage
      Case ControlMode.Pressed
        Return m_ThumbPressedImage
      Case ControlMode.Disabled
        Return m_ThumbDisabledImage
      Case Else
        Return m_ThumbImage
    End Select
  End Function

  Private Function Get_DefaultThumbImage(ByVal state As ControlMode) As Image
    Select Case state
      Case ControlMode.Pressed
        Return My.Resources.ThumbPressed
      Case ControlMode.Hover
        Return My.Resources.ThumbHover
      Case ControlMode.Disabled
        Return My.Resources.ThumbDisabled
      Case Else
        Return My.Resources.ThumbImage
    End Select
  End Function

  Private Function Get_ThumbImage() As Image
    Return Get_TransparentThumbImage(Me.m_ControlMode)
  End Function

  ''' <summary>
  ''' Returns the value at the specified cursor location.
  ''' </summary>
  ''' <returns>The Value at the location, or Minimum if the location is not past the start of the track.</returns>
  Private Function Get_ValueFromLocation(ByVal pt As Point) As Integer
    Dim m As Single
    If Me.IsOrientationHorizontal Then
      m = pt.X - m_TrackIndent
    Else
      m = pt.Y - m_TrackIndent
    End If
    If m > 0 Then
      ' Fix truncates toward zero. Example: x = 40 past an indent of 10 at 8.5 px per unit gives
      ' Minimum + 3.53, so Minimum + 3.
      Return m_Minimum + CInt(Fix(m / m_PixelsPerUnit))
    End If
    ' Points at or before the track's start map to Minimum.
    Return m_Minimum
  End Function

  Private Function Get_TransparentThumbImage(ByVal state As ControlMode) As Image
    ' Images are loaded lazily from resources, and fuchsia pixels are made transparent. The copy
    ' is cached through Set_CachedThumbImage, so later calls return the cached image.
    Dim thumb As Bitmap = CType(Get_CachedThumbImage(state), Bitmap)
    If thumb Is Nothing Then
      thumb = CType(Get_DefaultThumbImage(state), Bitmap)
      thumb = MakeTransparent(thumb)
      Set_CachedThumbImage(state, thumb)
    End If
    Return thumb
  End Function

  ''' <summary>
  ''' Determines if mouse location can be converted to an owner Value. Only one thumb per value.
  ''' </summary>
  ''' <param name="pt"></param>
  ''' <returns>Returns true if mouse location can be converted to an owner value.</returns>
  Private Function Can_ValueChange(ByVal pt As Point) As Boolean
    ' A drag may only move in a direction the value can still go. For example, at Maximum, pulling
    ' further right returns False.
    If m_Value < Me.Maximum Then
      If Me.Get_LocationOnTrack(pt) > Me.Get_ThumbPosition() Then
        Return True
      End If
    End If
    If m_Value > Me.Minimum Then
      If Me.Get_LocationOnTrack(pt) < Me.Get_ThumbPosition() Then
        Return True
      End If
    End If
    'If mouse position is same with thumb center dont check for double value.
    Return False
  End Function

  Private Function IsOrientationHorizontal() As Boolean
    Return m_Orientation = Windows.Forms.Orientation.Horizontal
  End Function

  Private Function IsThumbHidden() As Boolean
    Return m_ControlMode = ControlMode.Hidden
  End Function

  Private Function IsOnPressedState() As Boolean
    Return m_ControlMode = ControlMode.Pressed
  End Function

  Private Function MakeTransparent(ByVal source As Bitmap) As Bitmap
    If source Is Nothing Then
      Return Nothing
    End If
    ' MakeTransparent works on a copy. That copy is the one cached and later disposed in
    ' DisposeGraphics.
    Dim b As New Bitmap(source)
    b.MakeTransparent(Color.Fuchsia)
    Return b
  End Function

  Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
    ' 256 is WM_KEYDOWN, so held keys repeat the step. Returning True marks the key as consumed,
    ' so it is not used for focus navigation.
    If msg.Msg = 256 AndAlso CheckKey(keyData) Then
      Return True
    Else
      Return MyBase.ProcessCmdKey(msg, keyData)
    End If
  End Function

  Private Function CheckKey(ByVal key As Keys) As Boolean
    Select Case key
      Case Keys.PageUp
        Value_Increment(Me.LargeChange)
        Return True
      Case Keys.PageDown
        Value_Decrement(Me.LargeChange)
        Return True
      Case Keys.Left
        ' Arrow keys across the orientation still return True. They are swallowed without changing
        ' the value.
        If Me.IsOrientationHorizontal Then
          Value_Decrement(Me.SmallChange)
        End If
        Return True
      Case Keys.Right
        If Me.IsOrientationHorizontal Then
          Value_Increment(Me.SmallChange)
        End If
        Return True
      Case Keys.Up
        ' Vertically the value grows downward (Get_ThumbY increases with it), so Up decrements and
        ' Down increments.
        If Not Me.IsOrientationHorizontal Then
          Value_Decrement(Me.SmallChange)
        End If
        Return True
      Case Keys.Down
        If Not Me.IsOrientationHorizontal Then
          Value_Increment(Me.SmallChange)
        End If
        Return True
      Case Keys.Home
        Minimum_Click()
        Return True
      Case Keys.End
        Maximum_Click()
        Return True
    End Select
    Return False
  End Function

  Private Sub Calculate_TickPositions()
    m_TickCount = 0
    m_ArrTickPos = New List(Of Integer)
    ' Walks Minimum..Maximum in TickFrequency steps, collecting tick values and counting them into
    ' m_TickCount. The loop needs a positive step to end, so a frequency below 1 steps by 1.
    For tickLocation As Integer = m_Minimum To m_Maximum Step Math.Max(m_TickFrequency, 1)
      Me.m_ArrTickPos.Add(tickLocation)
      m_TickCount += 1
    Next
    ' Replaces the last stepped tick with Maximum so the final tick always sits at the end of the
    ' track. Example: 0..10 step 3 gives 0,3,6,9, which becomes 0,3,6,10, with a count of 4.
    Me.m_ArrTickPos.RemoveAt(m_TickCount - 1)
    Me.m_ArrTickPos.Add(m_Maximum)
  End Sub

  ''' <summary>
  ''' Change control's Value with the specified interval. Thumb move in this direction.
  ''' </summary>
  ''' <param name="interval">Interval to decrement the value at.</param>
  Private Sub Value_Decrement(ByVal interval As Integer)
    If m_Value > Me.Minimum Then
      Me.Reset_ThumbArea()
      Me.m_Value -= interval
      If Me.m_Value < Me.Minimum Then Me.m_Value = Me.Minimum
      ' m_Value was already changed above, but the Value setter compares against m_CurrentValue,
      ' so ValueChanged still fires. The setter also clamps the value, moves the thumb and syncs
      ' m_Value back.
      Me.Value = Me.m_Value
      Me.Control_Refresh()
    End If
  End Sub

  ''' <summary>
  ''' Change control's Value with the specified interval. Thumb move in this direction.
  ''' </summary>
  ''' <param name="interval">Interval to increment the value at.</param>
  Private Sub Value_Increment(ByVal interval As Integer)
    If m_Value < Me.Maximum Then
      Me.Reset_ThumbArea()
      Me.m_Value += interval
      If Me.m_Value > Me.Maximum Then Me.m_Value = Me.Maximum
      Me.Value = Me.m_Value
      Me.Control_Refresh()
    End If
  End Sub

#End Region

#Region "Properties"
  ''' <summary>
  ''' Gets the default color used to paint the background of control.
  ''' </summary>
  <Description("Gets the default color used to paint the background of control.")> _
  Public Shared Shadows ReadOnly Property DefaultBackColor() As Color
    Get
      Return Color.FromKnownColor(KnownColor.Control)
    End Get
  End Property

  ''' <summary>
  ''' Gets the default gradient background color.
  ''' </summary>
  <Description("Gets the default gradient background color.")> _
  Public Shared ReadOnly Property DefaultGradientColor() As Color
    Get
      Return Color.FromKnownColor(KnownColor.ControlLightLight)
    End Get
  End Property

  ''' <summary>
  ''' Paints the backgorund of NetTrackBar with GradientColor if GradientEnabled = True. Paints with BackColor if GradientEnabled = False.
  ''' </summary>
  ''' <param name="g">Contains the graphics object provided by OnPaint event.</param>
  Private Sub DrawBackground(ByVal g As Graphics)
    ' Nothing is painted when the control has no area.
    If Me.Width < 1 OrElse Me.Height < 1 Then Return

    Dim pR As New Rectangle(0, 0, Me.Width, Me.Height)
    ' Grown one pixel on every side so the fill reaches past the control's edges. Example: 105x45
    ' becomes (-1, -1, 107, 47).
    pR.Inflate(1, 1)
    If m_GradientEnabled Then
      Using LinearBrushBackground As New LinearGradientBrush(pR, MyBase.BackColor, _
                                                             m_GradientColor, m_GradientAngle)
        g.FillRectangle(LinearBrushBackground, pR)
      End Using
    Else
      Using backBrush As New SolidBrush(MyBase.BackColor)
        g.FillRectangle(backBrush, pR)
      End Using
    End If
  End Sub

  ''' <summary>
  ''' Paints vertical tick lines in the specified rectangle.
  ''' </summary>
  ''' <param name="g"></param>
  ''' <param name="v">Rectangle of the ticks.</param>
  ''' <remarks></remarks>
  Private Sub DrawTickV(ByVal g As Graphics, ByVal v As Rectangle)
    For tickIndex As Integer = 0 To m_TickCount - 1
      Dim x As Single = v.X
      x += m_TickSpacing * tickIndex
      Using p As New Pen(Color.White, 2)
        p.EndCap = LineCap.Round
        g.DrawLine(p, x, v.Y, x, v.Y + v.Height)
      End Using
    Next
  End Sub

  ''' <summary>
  ''' Paints ticks if TickStyle is not none.
  ''' </summary>
  ''' <param name="g"></param>
  ''' <remarks></remarks>
  Private Sub DrawTicks(ByVal g As Graphics)
    If Not Me.TickStyle = Windows.Forms.TickStyle.None Then
      If Me.IsOrientationHorizontal Then
        If m_TickStyle = Windows.Forms.TickStyle.Both OrElse m_TickStyle = Windows.Forms.TickStyle.BottomRight Then
          Me.DrawTickV(g, m_RectBottomRightTicks)
        End If
        If m_TickStyle = Windows.Forms.TickStyle.Both OrElse m_TickStyle = Windows.Forms.TickStyle.TopLeft Then
          Me.DrawTickV(g, m_RectTopLeftTicks)
        End If
      Else
        If m_TickStyle = Windows.Forms.TickStyle.Both OrElse m_TickStyle = Windows.Forms.TickStyle.BottomRight Then
          Me.DrawTickH(g, m_RectBottomRightTicks)
        End If
        If m_TickStyle = Windows.Forms.TickStyle.Both OrElse m_TickStyle = Windows.Forms.TickStyle.TopLeft Then
          Me.DrawTickH(g, m_RectTopLeftTicks)
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Paints the track of the control.
  ''' </summary>
  ''' <param name="g">Contains the graphics object provided by OnPaint event.</param>
  Private Sub DrawTrack(ByVal g As Graphics)
    ' IsSupported reflects whether visual styles are active. Without them the track is drawn as
    ' white and gray lines.
    If Not System.Windows.Forms.TrackBarRenderer.IsSupported Then
      Me.DrawIndent(g)
    Else
      Me.DrawRectTrack(g)
    End If
  End Sub

  ''' <summary>
  ''' Paints the ticks of the control.
  ''' </summary>
  ''' <param name="g">Contains the graphics object provided by OnPaint event.</param>
  Private Sub DrawTickMarks(ByVal g As Graphics)
    If System.Windows.Forms.TrackBarRenderer.IsSupported Then
      Me.DrawTickStyle(g)
    Else
      Me.DrawTicks(g)
    End If
  End Sub

  ''' <summary>
  ''' Draw track with Windows Classic style.
  ''' </summary>
  ''' <param name="g"></param>
  ''' <remarks></remarks>
  Private Sub DrawIndent(ByVal g As Graphics)
    If Me.IsOrientationHorizontal Then
      Using p As New Pen(Color.White, 4)
        p.EndCap = LineCap.Round
        g.DrawLine(p, m_RectDrawTrack.X, m_RectDrawTrack.Y + 2, m_RectDrawTrack.X + m_RectDrawTrack.Width, m_RectDrawTrack.Y + 2)
      End Using
      Using p As New Pen(Color.Gray, 2)
        p.EndCap = LineCap.Round
        g.DrawLine(p, m_RectDrawTrack.X, m_RectDrawTrack.Y, (m_RectDrawTrack.X + m_RectDrawTrack.Width), m_RectDrawTrack.Y)
      End Using
    Else
      Using p As New Pen(Color.White, 4)
        p.EndCap = LineCap.Round
        g.DrawLine(p, m_RectDrawTrack.X + 2, m_RectDrawTrack.Y, m_RectDrawTrack.X + 2, m_RectDrawTrack.Y + m_RectDrawTrack.Height)
      End Using
      Using p As New Pen(Color.Gray, 2)
        p.EndCap = LineCap.Round
        g.DrawLine(p, m_RectDrawTrack.X, m_RectDrawTrack.Y, m_RectDrawTrack.X, m_RectDrawTrack.Y + m_RectDrawTrack.Height)
      End Using
    End If
  End Sub

  ''' <summary>
  ''' Draw track with Windows Visual Style.
  ''' </summary>
  ''' <param name="g"></param>
  ''' <remarks></remarks>
  Private Sub DrawRectTrack(ByVal g As Graphics)
    If Me.IsOrientationHorizontal Then
      System.Windows.Forms.TrackBarRenderer.DrawHorizontalTrack(g, m_RectDrawTrack)
    Else
      System.Windows.Forms.TrackBarRenderer.DrawVerticalTrack(g, m_RectDrawTrack)
    End If
  End Sub

  ''' <summary>
  ''' Paints ticks if TickStyle is not none.
  ''' </summary>
  ''' <param name="g"></param>
  ''' <remarks></remarks>
  Private Sub DrawTickStyle(ByVal g As Graphics)
    If Not Me.TickStyle = Windows.Forms.TickStyle.None Then
      If Me.IsOrientationHorizontal Then
        If m_TickStyle = Windows.Forms.TickStyle.Both OrElse m_TickStyle = Windows.Forms.TickStyle.BottomRight Then
          System.Windows.Forms.TrackBarRenderer.DrawHorizontalTicks(g, m_RectBottomRightTicks, m_TickCount, m_TickAppearance)
        End If
        If m_TickStyle = Windows.Forms.TickStyle.Both OrElse m_TickStyle = Windows.Forms.TickStyle.TopLeft Then
          System.Windows.Forms.TrackBarRenderer.DrawHorizontalTicks(g, m_RectTopLeftTicks, m_TickCount, m_TickAppearance)
        End If
      Else
        If m_TickStyle = Windows.Forms.TickStyle.Both OrElse m_TickStyle = Windows.Forms.TickStyle.BottomRight Then
          System.Windows.Forms.TrackBarRenderer.DrawVerticalTicks(g, m_RectBottomRightTicks, m_TickCount, m_TickAppearance)
        End If
        If m_TickStyle = Windows.Forms.TickStyle.Both OrElse m_TickStyle = Windows.Forms.TickStyle.TopLeft Then
          System.Windows.Forms.TrackBarRenderer.DrawVerticalTicks(g, m_RectTopLeftTicks, m_TickCount, m_TickAppearance)
        End If
      End If
    End If
  End Sub

  Private Sub DrawThumbImage(ByVal g As Graphics)
    If Me.IsThumbHidden Then
      Return
    End If
    Me.DrawThumbImage(g, m_ThumbPosRectangle)
  End Sub

  ''' <summary>
  ''' p is a structure passed ByVal. Resizing it to the image only affects this draw;
  ''' m_ThumbPosRectangle keeps its renderer size for hit testing.
  ''' </summary>
  Private Sub DrawThumbImage(ByVal g As Graphics, ByVal p As RectangleF)
    Dim thumb As Image = Get_ThumbImage()
    If thumb IsNot Nothing Then
      If Me.IsOrientationHorizontal Then
        p.Height = thumb.Height
        p.Width = thumb.Width
      Else
        Dim b As Bitmap = New Bitmap(thumb)
        ' The thumb image points down. Rotating 90 degrees makes it point left toward TopLeft
        ' ticks; 270 makes it point right.
        If m_TickStyle = Windows.Forms.TickStyle.TopLeft Then
          b.RotateFlip(RotateFlipType.Rotate90FlipNone)
        Else
          b.RotateFlip(RotateFlipType.Rotate270FlipNone)
        End If
        thumb = b
        p.Height = thumb.Height
        p.Width = thumb.Width
      End If
      g.DrawImage(thumb, p)
      ' The rotated copy is made for this paint alone.
      If Not Me.IsOrientationHorizontal Then thumb.Dispose()
    End If
  End Sub

  ''' <summary>
  ''' Paints horizontal tick lines in the specified rectangle.
  ''' </summary>
  ''' <param name="g"></param>
  ''' <param name="v">Rectangle of the ticks.</param>
  ''' <remarks></remarks>
  Private Sub DrawTickH(ByVal g As Graphics, ByVal v As Rectangle)
    For tickIndex As Integer = 0 To m_TickCount - 1
      Dim y As Single = v.Y
      y += m_TickSpacing * tickIndex
      Dim x As Single = v.X
      Using p As New Pen(Color.White, 2)
        p.EndCap = LineCap.Round
        g.DrawLine(p, x, y, x + v.Width, y)
      End Using
    Next
  End Sub

  Private Sub Reset_ThumbArea()
    Dim oldMode As ControlMode = Me.m_ControlMode
    ' Hidden lasts only for this call; the previous mode is always restored below.
    m_ControlMode = ControlMode.Hidden

    Dim r As New RectangleF(m_ThumbPosRectangle.Location, m_ThumbPosRectangle.Size)
    r.Inflate(2, 2)
    ' Invalidates the thumb's current area before its position changes, so the old image gets
    ' painted over. A transparent control invalidates its parent, in the parent's coordinates.
    If Me.BackColor = Color.Transparent Then r.Offset(Me.Location)
    Invalidate_Control(r)

    m_ControlMode = oldMode
  End Sub

  Private Sub Minimum_Click()
    If Me.m_Value = Me.Minimum Then Return
    Me.Reset_ThumbArea()
    Me.m_Value = Me.Minimum
    Me.Value = Me.Minimum
    Me.Control_Refresh()
  End Sub

  Private Sub Maximum_Click()
    If Me.m_Value = Me.Maximum Then Return
    Me.Reset_ThumbArea()
    Me.m_Value = Me.Maximum
    Me.Value = Me.Maximum
    Me.Control_Refresh()
  End Sub

  Protected Overrides Sub InitLayout()
    ' Layout is computed before the base class lays out the control.
    Me.InitValues()
    MyBase.InitLayout()
  End Sub

  ''' <summary>
  ''' Sets the specified rectangle to invalidated part of the control.
  ''' </summary>
  ''' <param name="rect">The rectangle to invalidate.</param>
  Private Sub Invalidate_Control(ByVal rect As Rectangle)
    ' With a transparent BackColor the parent must repaint what shows through. Update makes that
    ' repaint happen now rather than later. Without a parent nothing is invalidated.
    If Me.BackColor = Color.Transparent Then
      If Me.Parent Is Nothing Then Return
      Me.Parent.Invalidate(rect, True)
      Me.Parent.Update()
    Else
      Me.Invalidate(rect)
    End If
  End Sub

  ''' <summary>
  ''' Sets the specified rectangle to invalidated part of the control.
  ''' </summary>
  ''' <param name="rect">The rectangle to invalidate.</param>
  Private Sub Invalidate_Control(ByVal rect As RectangleF)
    Dim temp As New Rectangle
    ' Convert.ToInt32 rounds a Single to the nearest integer, with halves going to even. Example:
    ' 38.5 becomes 38 and 39.5 becomes 40.
    temp.X = Convert.ToInt32(rect.X)
    temp.Y = Convert.ToInt32(rect.Y)
    temp.Width = Convert.ToInt32(rect.Width)
    temp.Height = Convert.ToInt32(rect.Height)
    Invalidate_Control(temp)
  End Sub

  ''' <summary>
  ''' Call invalidate.
  ''' </summary>
  Private Sub Control_Invalidate()
    If Me.BackColor = Color.Transparent Then
      Dim temp As New Rectangle(Me.Location, Me.Size)
      Me.Invalidate_Control(temp)
    Else
      Me.Invalidate()
    End If
  End Sub

  ''' <summary>
  ''' Raises the EnabledChanged event when changed.
  ''' </summary>
  ''' <param name="e">An EventArgs that contains the event data.</param>
  ''' <remarks></remarks>
  Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
    MyBase.OnEnabledChanged(e)
    If Not Me.Enabled Then
      Me.m_ControlMode = ControlMode.Disabled
    Else
      Me.m_ControlMode = ControlMode.Normal
    End If
    Me.Control_Invalidate()
  End Sub

  ''' <summary>
  ''' Raises the MouseDown event when clicked.
  ''' </summary>
  ''' <param name="e">Contains event data.</param>
  Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
    If Not Me.Enabled Then Return
    MyBase.OnMouseDown(e)

    'otherwise get focus and ...
    Me.Focus()

    ' A press on the thumb starts a drag. A press elsewhere pages by LargeChange toward the
    ' pointer. A press exactly at the thumb position does nothing.
    If Me.m_ThumbPosRectangle.Contains(e.Location) Then
      Me.m_ControlMode = ControlMode.Pressed
    Else
      ' No paging while a drag is already in progress or the thumb is hidden.
      If Me.IsOnPressedState Then Return
      If Me.IsThumbHidden Then Return
      If Me.Get_LocationOnTrack(e.Location) > Me.Get_ThumbPosition Then
        Me.Value_Increment(Me.LargeChange)
      ElseIf Me.Get_LocationOnTrack(e.Location) < Me.Get_ThumbPosition Then
        Me.Value_Decrement(Me.LargeChange)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Raises the OnMouseEnter event when hovered with a mouse.
  ''' </summary>
  ''' <param name="e">Contains event data.</param>
  Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
    If Not Me.Enabled Then Return
    Me.m_ControlMode = ControlMode.Hover
    Me.Control_Refresh()
    MyBase.OnMouseEnter(e)
  End Sub

  ''' <summary>
  ''' Raises the OnMouseLeave event when left with a mouse.
  ''' </summary>
  ''' <param name="e">Contains event data.</param>
  Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
    If Not Me.Enabled Then Return
    m_ControlMode = ControlMode.Normal
    Me.Control_Refresh()
    MyBase.OnMouseLeave(e)
  End Sub

  ''' <summary>
  ''' Raises the OnMouseMove event when moved mouse.
  ''' </summary>
  ''' <param name="e">Contains event data.</param>
  Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
    If Not Me.Enabled Then Return
    MyBase.OnMouseMove(e)

    If Me.IsOnPressedState Then
      If Not Me.Can_ValueChange(e.Location) Then
        ' Nothing changes here, but a transparent control still repaints on each move.
        If Me.BackColor = Color.Transparent Then
          Me.Control_Refresh()
          Return
        End If
      Else
        Dim newValue As Integer = Me.Get_ValueFromLocation(e.Location)

        ' The move is applied as a difference through the increment and decrement helpers, which
        ' share their clamping and refresh. Equal values take the decrement branch with 0.
        If newValue > Me.m_Value Then
          Value_Increment(newValue - Me.m_Value)
        Else
          Value_Decrement(Me.m_Value - newValue)
        End If

        If e.Button = Windows.Forms.MouseButtons.Left Then
          If Me.m_ShowTooltip = False Then Return
          ' The tooltip is placed the thumb height plus 8 px below the pointer so it does not
          ' cover the thumb. It shows the clamped m_CurrentValue.
          m_ToolTip.Show(Me.m_CurrentValue.ToString, Me, New Point(e.X, e.Y + Me.Get_ThumbImage().Height + 8))
        Else
          m_ToolTip.Hide(Me)
        End If
      End If
      Return
    Else
      ' Plain hovering only sets the mode; it does not repaint.
      Me.m_ControlMode = ControlMode.Hover
      m_ToolTip.Hide(Me)
    End If
  End Sub

  ''' <summary>
  ''' Raises the OnMouseUp event when mouse released up.
  ''' </summary>
  ''' <param name="e">Contains event data.</param>
  Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
    If Not Me.Enabled Then Return
    MyBase.OnMouseUp(e)
    ' Ends a drag. The pointer is still over the control, so the mode returns to Hover.
    Me.m_ControlMode = ControlMode.Hover
    Me.Control_Refresh()
  End Sub


  ''' <summary>
  ''' Raises the OnPaint event when invalidated.
  ''' </summary>
  ''' <param name="e">Contains graphics object.</param>
  Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
    e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
    e.Graphics.InterpolationMode = InterpolationMode.HighQualityBicubic
    Me.DrawTrack(e.Graphics)
    Me.DrawTickMarks(e.Graphics)
    Me.DrawThumbImage(e.Graphics)
  End Sub

  ''' <summary>
  ''' Raises the OnPaintBackground event when invalidated.
  ''' </summary>
  ''' <param name="e">Contains graphics object.</param>
  Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
    e.Graphics.InterpolationMode = InterpolationMode.HighQualityBicubic
    'draw standard background if BackColor is transparent or draw custom background.
    If Me.BackColor = Color.Transparent Then
      ' The base class paints the parent's background behind a transparent control
      ' (SupportsTransparentBackColor is set).
      MyBase.OnPaintBackground(e)
    Else
      Me.DrawBackground(e.Graphics)
    End If
  End Sub

  Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
    MyBase.OnEnter(e)
    License.CheckLicense()
  End Sub

  Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
    ' Recomputes layout before SizeChanged handlers run; ResizeRedraw then repaints.
    Me.InitValues()
    MyBase.OnSizeChanged(e)
  End Sub


  ''' <summary>
  ''' Invalidate and refresh the control. 
  ''' </summary>
  Private Sub Control_Refresh()
    ' Update paints the invalidated area synchronously instead of waiting for the message queue.
    Me.Invalidate()
    Me.Update()
  End Sub

  Private Sub Set_CachedThumbImage(ByVal mode As ControlMode, ByVal thumb As Image)
    Select Case mode
      Case ControlMode.Pressed
        m_ThumbPressedImage = thumb
      Case ControlMode.Hover
        m_ThumbHoverImage = thumb
      Case ControlMode.Disabled
        m_ThumbDisabledImage = thumb
      Case Else
        m_ThumbImage = thumb
    End Select
  End Sub

  Private Sub Orientation_Apply()
    If Me.IsOrientationHorizontal Then
      ' Default size for each orientation; any later change of Orientation swaps the two
      ' dimensions.
      Me.Size = New Size(105, 45)
    Else
      Me.Size = New Size(45, 105)
    End If
  End Sub

  Private Sub Rect_Assign_Horizontal()
    Using g As Graphics = Me.CreateGraphics()
      'set all rectangles
      m_RectDrawTrack.X = Me.ClientRectangle.X + m_TrackIndent
      ' Integer division. Example: height 45 puts the track at y = 22, the tick rows at 30 and 14,
      ' and the thumb top at 14.
      m_RectDrawTrack.Y = Me.ClientRectangle.Height \ 2
      m_RectDrawTrack.Width = Me.ClientRectangle.Width - (m_TrackIndent * 2)
      m_RectDrawTrack.Height = m_TrackThickness

      m_RectBottomRightTicks.X = m_RectDrawTrack.X
      m_RectBottomRightTicks.Y = m_RectDrawTrack.Y + 8
      m_RectBottomRightTicks.Width = m_RectDrawTrack.Width
      m_RectBottomRightTicks.Height = 4
      m_RectTopLeftTicks = m_RectBottomRightTicks
      m_RectTopLeftTicks.Y = m_RectDrawTrack.Y - 8

      ' Pixel spacing between m_TickCount ticks across the tick row. Example: width 105, indent
      ' 10 gives an 85 px row; 11 ticks give 84 / 10 = 8.4 px.
      m_TickSpacing = CSng(m_RectBottomRightTicks.Width - 1) / CSng(Math.Max(m_TickCount - 1, 1))
      Dim valueRange As Single = Math.Max(Me.Maximum - Me.Minimum, 1)
      ' Pixels per value unit, used by Get_ThumbX/Y and Get_ValueFromLocation. Example: an 85 px
      ' track with range 0..10 gives 8.5. valueRange is Single, so the division is floating point.
      ' A range of 0 counts as 1, so the thumb sits at the track's start.
      m_PixelsPerUnit = m_RectDrawTrack.Width / valueRange
      If System.Windows.Forms.TrackBarRenderer.IsSupported Then
        ' CreateGraphics is needed only for this renderer call; Using disposes it.
        m_ThumbPosRectangle.Size = System.Windows.Forms.TrackBarRenderer.GetBottomPointingThumbSize(g, TrackBarThumbState.Normal)
      Else
        ' Fixed thumb size when visual styles are unavailable; the vertical layout uses the
        ' swapped 21x11.
        Me.m_ThumbPosRectangle.Size = New SizeF(11, 21)
      End If
      Me.Calculate_ThumbXY()
      ' Aligns the thumb's top with the upper tick row.
      Me.m_ThumbPosRectangle.Y = m_RectDrawTrack.Y - 8
    End Using
  End Sub


  ''' <summary>
  ''' Loads the default thumb images and recalculates the layout.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub InitValues()
    ' Fills all four state images up front.
    Get_TransparentThumbImage(ControlMode.Disabled)
    Get_TransparentThumbImage(ControlMode.Normal)
    Get_TransparentThumbImage(ControlMode.Pressed)
    Get_TransparentThumbImage(ControlMode.Hover)
    ' Tick count must exist before the rectangles, because Rect_Assign_* divides by it.
    Me.Calculate_TickPositions()
    If Me.IsOrientationHorizontal Then
      Me.Rect_Assign_Horizontal()
    Else
      Me.Rect_Assign_Vertical()
    End If
  End Sub

  Private Sub Rect_Assign_Vertical()
    Using g As Graphics = Me.CreateGraphics
      'set all rectangles
      m_RectDrawTrack.X = Me.ClientRectangle.Width \ 2
      m_RectDrawTrack.Y = Me.ClientRectangle.Y + m_TrackIndent
      m_RectDrawTrack.Width = m_TrackThickness
      m_RectDrawTrack.Height = Me.ClientRectangle.Height - (m_TrackIndent * 2)

      Me.m_RectBottomRightTicks.Y = m_RectDrawTrack.Y
      m_RectBottomRightTicks.X = m_RectDrawTrack.X + 8
      m_RectBottomRightTicks.Width = 4
      Me.m_RectBottomRightTicks.Height = m_RectDrawTrack.Height
      m_RectTopLeftTicks = m_RectBottomRightTicks
      m_RectTopLeftTicks.X = Me.m_RectDrawTrack.X - 8

      m_TickSpacing = CSng(m_RectBottomRightTicks.Height - 1) / CSng(Math.Max(m_TickCount - 1, 1))

      Dim valueRange As Single = Math.Max(Me.Maximum - Me.Minimum, 1)
      m_PixelsPerUnit = m_RectDrawTrack.Height / valueRange
      If System.Windows.Forms.TrackBarRenderer.IsSupported Then
        m_ThumbPosRectangle.Size = System.Windows.Forms.TrackBarRenderer.GetRightPointingThumbSize(g, TrackBarThumbState.Normal)
      Else
        Me.m_ThumbPosRectangle.Size = New SizeF(21, 11)
      End If
      Me.Calculate_ThumbXY()
      ' Aligns the thumb's left with the left tick row.
      Me.m_ThumbPosRectangle.X = m_RectDrawTrack.X - 8
    End Using
  End Sub

  ''' <summary>
  ''' Set the position of thumb.
  ''' </summary>
  Private Sub Calculate_ThumbXY()
    If Me.IsOrientationHorizontal Then
      Me.m_ThumbPosRectangle.X = Me.Get_ThumbX()
    Else
      Me.m_ThumbPosRectangle.Y = Me.Get_ThumbY()
    End If
  End Sub


#Region "Accesors"
  <Category("Appearance"), DefaultValue(GetType(System.Drawing.Color), "Control")> _
  <Description("Gets/Sets the background color. Ignored when TransperentMode property is True.")> _
  <Browsable(True)> _
  Public Overrides Property BackColor() As Color
    Get
      Return MyBase.BackColor
    End Get
    Set(ByVal newValue As Color)
      If MyBase.BackColor <> newValue Then
        MyBase.BackColor = newValue
        'Recreates the control to avoid ghost control on the parent.
        Me.RecreateHandle()
        Me.Control_Invalidate()
      End If
    End Set
  End Property

  Protected Overrides ReadOnly Property CreateParams() As CreateParams
    Get
      Dim cP As CreateParams = MyBase.CreateParams
      If Me.BackColor = Color.Transparent Then
        ' &H20 is WS_EX_TRANSPARENT, which lets the parent's pixels show through. CreateParams is
        ' read only when the handle is created, hence the RecreateHandle in BackColor.
        cP.ExStyle = cP.ExStyle Or &H20
      Else
        cP.ExStyle = cP.ExStyle And (Not &H20)
      End If
      Return cP
    End Get
  End Property

  ''' <summary>
  ''' Gets or sets the angle of gradient.
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(True), Description("Gets/Sets the angle of the gradient."), DefaultValue(90.0!), Category("Appearance")> _
  Public Property GradientAngle() As Single
    Get
      Return m_GradientAngle
    End Get
    Set(ByVal newValue As Single)
      If newValue <> m_GradientAngle Then
        m_GradientAngle = newValue
        Me.Control_Invalidate()
      End If
    End Set
  End Property

  <Category("Appearance"), DefaultValue(False), Description("Enable/Disable Gradient effect."), Browsable(True)> _
  Public Property GradientEnabled() As Boolean
    Get
      Return m_GradientEnabled
    End Get
    Set(ByVal newValue As Boolean)
      m_GradientEnabled = newValue
      Me.Control_Invalidate()
    End Set
  End Property

  <Category("Appearance"), DefaultValue(GetType(Color), "ControlLightLight"), Browsable(True), Description("Gets/Sets the gradient background color. If BackColor is Transparent the gradient will be ignored.")> _
  Public Property GradientColor() As Color
    Get
      Return m_GradientColor
    End Get
    Set(ByVal newValue As Color)
      If newValue <> m_GradientColor Then
        m_GradientColor = newValue
        Me.Control_Invalidate()
      End If
    End Set
  End Property

  <Browsable(True), DefaultValue(5), Category("Behavior")> _
  <Description("Gets or sets a value to be added to or subtracted from the Value property when the scroll box is moved a large distance.")> _
  Public Property LargeChange() As Integer
    Get
      Return m_LargeChange
    End Get
    Set(ByVal newValue As Integer)
      m_LargeChange = newValue
    End Set
  End Property

  <Browsable(True), Description("Gets/Sets the maximum value for the Value property."), DefaultValue(10), Category("Behavior")> _
  Public Property Maximum() As Integer
    Get
      Return m_Maximum
    End Get
    Set(ByVal newValue As Integer)
      If m_Maximum <> newValue Then
        If newValue < m_Minimum Then
          m_Maximum = m_Minimum
        Else
          m_Maximum = newValue
        End If
        ' Keeps TickFrequency within the new range and pulls Value inside it. InitValues then runs
        ' last so ticks, scale and thumb position use the new Maximum.
        If m_TickFrequency > m_Maximum Then
          Me.TickFrequency = m_Maximum
        End If
        If m_CurrentValue > m_Maximum Then
          Me.Value = m_Maximum
        End If
        Me.InitValues()
        Me.Control_Refresh()
      End If
    End Set
  End Property

  <Description("Gets/Sets the minimum value of Value property."), Browsable(True), Category("Behavior"), DefaultValue(0)> _
  Public Property Minimum() As Integer
    Get
      Return m_Minimum
    End Get
    Set(ByVal newValue As Integer)
      If m_Minimum <> newValue Then
        If newValue > m_Maximum Then
          m_Minimum = m_Maximum
        Else
          m_Minimum = newValue
        End If
        ' TickFrequency is held within [Minimum, Maximum], matching the bounds its own setter
        ' enforces.
        If m_TickFrequency < m_Minimum Then
          Me.TickFrequency = m_Minimum
        End If
        If m_CurrentValue < m_Minimum Then
          Me.Value = m_Minimum
        End If
        Me.InitValues()
        Me.Control_Refresh()
      End If
    End Set
  End Property

  <Description("Gets/Sets if the control is displayed horizontally or vertically."), Browsable(True), Category("Appearance")> _
  Public Property Orientation() As Windows.Forms.Orientation
    Get
      Return m_Orientation
    End Get
    Set(ByVal newValue As Windows.Forms.Orientation)
      If m_Orientation = newValue Then Return
      m_Orientation = newValue
      ' Swapping width and height raises SizeChanged when they differ. OnSizeChanged then rebuilds
      ' the layout for the new orientation; a square control is rebuilt here.
      Me.Size = New Size(Me.Size.Height, Me.Size.Width)
      If Me.Width = Me.Height Then
        Me.InitValues()
        Me.Control_Refresh()
      End If
    End Set
  End Property

  <Description("Gets/Sets if tooltip must be dispayed on moving mouse thumb."), DefaultValue(True), Browsable(True), Category("Behavior")> _
  Public Property ShowTooltip() As Boolean
    Get
      Return m_ShowTooltip
    End Get
    Set(ByVal newValue As Boolean)
      m_ShowTooltip = newValue
    End Set
  End Property

  <Description("Gets/sets the value added to or subtracted from the Value property when the scroll box is moved a small distance."), DefaultValue(1), Browsable(True), Category("Behavior")> _
  Public Property SmallChange() As Integer
    Get
      Return m_SmallChange
    End Get
    Set(ByVal newValue As Integer)
      m_SmallChange = newValue
    End Set
  End Property

  <Description("Gets/Sets the appearance of the ticks on the control."), DefaultValue(GetType(EdgeStyle), "Etched"), Category("Appearance"), Browsable(True)> _
  Public Property TickAppearance() As EdgeStyle
    Get
      Return m_TickAppearance
    End Get
    Set(ByVal newValue As EdgeStyle)
      If m_TickAppearance = newValue Then Return
      m_TickAppearance = newValue
      Me.Control_Refresh()
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets a value that specifies the delta between ticks drawn on the control. 
  ''' </summary>
  <Browsable(True), Description("Gets or sets a value that specifies the delta between ticks drawn on the control."), Category("Appearance"), _
DefaultValue(1)> _
  Public Property TickFrequency() As Integer
    Get
      Return m_TickFrequency
    End Get
    Set(ByVal newValue As Integer)
      If Not m_TickFrequency = newValue Then
        ' Clamped into [Minimum, Maximum]. Every change rebuilds the tick list and the layout.
        If newValue < m_Minimum Then
          m_TickFrequency = m_Minimum
        ElseIf newValue > m_Maximum Then
          m_TickFrequency = m_Maximum
        Else
          m_TickFrequency = newValue
        End If
        Me.InitValues()
        Me.Control_Refresh()
      End If
    End Set
  End Property

  <Category("Appearance"), DefaultValue(GetType(Windows.Forms.TickStyle), "BottomRight"), Browsable(True), Description("Gets/Sets ticks appearance on the NetTrackBar")> _
  Public Property TickStyle() As Windows.Forms.TickStyle
    Get
      Return m_TickStyle
    End Get
    Set(ByVal newValue As Windows.Forms.TickStyle)
      If m_TickStyle <> newValue Then
        m_TickStyle = newValue
        Me.Control_Refresh()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets value that specifies position of the slider.
  ''' </summary>
  ''' <remarks>This property is bindable.</remarks>
  <Bindable(True), Browsable(True), Description("Gets/Sets current position of the thumb on the slider."), Category("Behavior"), _
DefaultValue(0)> _
  Public Property Value() As Integer
    Get
      Return m_CurrentValue
    End Get
    Set(ByVal newValue As Integer)
      ' The old value is kept, so only a change of the clamped value raises the event. The clamped
      ' result is what gets stored in both m_CurrentValue and m_Value.
      Dim oldValue As Integer = Me.m_CurrentValue
      If newValue < Me.m_Minimum Then
        m_CurrentValue = m_Minimum
      ElseIf newValue > Me.m_Maximum Then
        m_CurrentValue = Me.m_Maximum
      Else
        m_CurrentValue = newValue
      End If
      ' m_Value mirrors m_CurrentValue. The keyboard and mouse helpers read and adjust m_Value,
      ' then hand it back through Value.
      m_Value = m_CurrentValue
      If m_CurrentValue <> oldValue Then RaiseEvent ValueChanged(Me, New EventArgs)
      ' Uses the m_PixelsPerUnit from the last InitValues.
      Me.Calculate_ThumbXY()
      ' During a drag, repainting is left to the Value_* caller, so each mouse move ends in
      ' a single synchronous refresh.
      If Not Me.IsOnPressedState Then Me.Control_Refresh()
    End Set
  End Property

#End Region
#End Region
#Region "Hide Methods"
  ''' <summary>
  ''' Gets or sets a value indicating whether the control enables automatic scrolling.
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), _
  DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property AutoScroll() As Boolean
    Get
      ' The setter is empty, so assignments are ignored. The attributes keep the property out of
      ' the designer and serialization.
      Return MyBase.AutoScroll
    End Get
    Set(ByVal newValue As Boolean)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the size for the automatic scrolling margins.
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), _
  DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property AutoScrollMargin() As System.Drawing.Size
    Get
      Return MyBase.AutoScrollMargin
    End Get
    Set(ByVal newValue As System.Drawing.Size)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the minimum size of the auto scroll.
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), _
  DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property AutoScrollMinSize() As System.Drawing.Size
    Get
      Return MyBase.AutoScrollMinSize
    End Get
    Set(ByVal newValue As System.Drawing.Size)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the auto scroll offset.
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), _
  DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property AutoScrollOffset() As System.Drawing.Point
    Get
      Return MyBase.AutoScrollOffset
    End Get
    Set(ByVal newValue As System.Drawing.Point)
    End Set
  End Property

  ''' <summary>
  ''' Not applicable.
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), _
  DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property AutoScrollPosition() As System.Drawing.Point
    Get
      Return MyBase.AutoScrollPosition
    End Get
    Set(ByVal newValue As System.Drawing.Point)
    End Set
  End Property

  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), _
  DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property Text() As String
    Get
      ' The setter is empty; assigned text is ignored.
      Return MyBase.Text
    End Get
    Set(ByVal newValue As String)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets a value that specifies the foreground.
  ''' </summary>
  ''' <remarks>This property is not visible at the designer view.</remarks>
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), _
  DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property ForeColor() As System.Drawing.Color
    Get
      ' The setter is empty; assigned colors are ignored, since nothing here draws with ForeColor.
      Return MyBase.ForeColor
    End Get
    Set(ByVal newValue As System.Drawing.Color)
    End Set
  End Property

  ''' <summary>
  ''' Specifies the font
  ''' </summary>
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), _
  DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads Property Font() As System.Drawing.Font
    Get
      Return MyBase.Font
    End Get
    Set(ByVal newValue As System.Drawing.Font)
    End Set
  End Property

  ''' <summary>
  ''' Gets the scroll bar.
  ''' </summary>
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), _
  DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads ReadOnly Property VerticalScroll() As System.Windows.Forms.VScrollProperties
    Get
      Return MyBase.VerticalScroll
    End Get
  End Property

  ''' <summary>
  ''' Gets the Scroll Bar.
  ''' </summary>
  <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), _
  DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
  Public Overloads ReadOnly Property HorizontalScroll() As System.Windows.Forms.HScrollProperties
    Get
      Return MyBase.HorizontalScroll
    End Get
  End Property

#End Region

#Region "Dispose graphics"
  Private Sub NetTrackBar_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
    ' Releases the tooltip and the cached thumb images. Every cached image is a MakeTransparent
    ' copy, so the resources themselves are untouched.
    DisposeGraphics()
  End Sub

  ''' <summary>
  ''' Release the graphics resources.
  ''' </summary>
  Private Sub DisposeGraphics()
    If m_ToolTip IsNot Nothing Then
      m_ToolTip.Dispose()
      m_ToolTip = Nothing
    End If
    If m_ThumbDisabledImage IsNot Nothing Then
      m_ThumbDisabledImage.Dispose()
      m_ThumbDisabledImage = Nothing
    End If
    If m_ThumbHoverImage IsNot Nothing Then
      m_ThumbHoverImage.Dispose()
      m_ThumbHoverImage = Nothing
    End If
    If m_ThumbImage IsNot Nothing Then
      m_ThumbImage.Dispose()
      m_ThumbImage = Nothing
    End If
    If m_ThumbPressedImage IsNot Nothing Then
      m_ThumbPressedImage.Dispose()
      m_ThumbPressedImage = Nothing
    End If
  End Sub
#End Region

End Class

Imports System.Reflection
Imports Brarevia.NetTrackBar
Imports Xunit

' The NetTrackBar tests of both parts: App's test project and BrareviaNetTrackBar's compile this
' file, each against its own NetTrackBar. Windows Forms runs one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Reaches the protected key, mouse and window handlers as Windows Forms would call them.
''' </summary>
Friend Class TestBar
    Inherits NetTrackBar

    Friend Changes As Integer

    Public Sub New()
        ' A host puts the bar on a form; the value tooltip needs one.
        Dim owner As New Form()
        owner.Controls.Add(Me)
    End Sub

    Friend Function Press(ByVal key As Keys) As Boolean
        Dim msg As Message = Message.Create(Me.Handle, 256, IntPtr.Zero, IntPtr.Zero)
        Return Me.ProcessCmdKey(msg, key)
    End Function

    Friend Sub Down(ByVal x As Integer, ByVal y As Integer)
        Me.OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    Friend Sub Drag(ByVal x As Integer, ByVal y As Integer)
        Me.OnMouseMove(New MouseEventArgs(MouseButtons.Left, 0, x, y, 0))
    End Sub

    Friend Sub Up()
        Me.OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    Friend Sub Hover()
        Me.OnMouseEnter(EventArgs.Empty)
    End Sub

    Friend ReadOnly Property ExStyle() As Integer
        Get
            Return Me.CreateParams.ExStyle
        End Get
    End Property

    Private Sub Counter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ValueChanged
        Me.Changes += 1
    End Sub

End Class

''' <summary>
''' Shows controls on a form, as a host does, and closes each licence dialog that comes up.
''' </summary>
Friend NotInheritable Class Host
    Implements IDisposable

    Friend ReadOnly Form As New Form()
    Friend ReadOnly Dialogs As New List(Of Form)
    Private WithEvents closer As New Timer() With {.Interval = 50}

    Friend Sub New(ByVal ParamArray controls As Control())
        Me.Form.Controls.AddRange(controls)
        Me.closer.Start()
        Me.Form.Show()
        Application.DoEvents()
    End Sub

    Private Sub closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles closer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If f.GetType().Name = "LicenseForm" AndAlso Not Me.Dialogs.Contains(f) Then
                Me.Dialogs.Add(f)
                f.Close()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lets the next focus run the licence check again, as in a newly started program.
    ''' </summary>
    Friend Shared Sub ForgetLicenceCheck()
        Dim license As Type = Type.GetType("Brarevia.NetTrackBar.License, App", True)
        license.GetField("mSoftwareLicenseChecked", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.closer.Dispose()
        Me.Form.Dispose()
    End Sub

End Class

Public Class NetTrackBarTests

    ' The placeholder thumb images' colours, one per state.
    Private Shared ReadOnly Normal As Color = Color.FromArgb(&H46, &H82, &HB4)
    Private Shared ReadOnly Hover As Color = Color.FromArgb(&H64, &H95, &HED)
    Private Shared ReadOnly Pressed As Color = Color.FromArgb(&H27, &H40, &H8B)
    Private Shared ReadOnly Disabled As Color = Color.FromArgb(&HA9, &HA9, &HA9)

    ' On a default horizontal bar the thumb's middle row, and the track's first and last pixel.
    Private Const ThumbY As Integer = 24
    Private Const TrackStart As Integer = 10
    Private Const TrackEnd As Integer = 95

    Private Shared Function ColorAt(ByVal bar As Control, ByVal x As Integer, ByVal y As Integer) As Integer
        Using bmp As New Bitmap(bar.Width, bar.Height)
            bar.DrawToBitmap(bmp, New Rectangle(0, 0, bar.Width, bar.Height))
            Return bmp.GetPixel(x, y).ToArgb()
        End Using
    End Function

    Private Shared Function FieldOf(Of T)(ByVal bar As NetTrackBar) As T
        Dim field As FieldInfo = GetType(NetTrackBar).GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(f) f.FieldType Is GetType(T))
        Return CType(field.GetValue(bar), T)
    End Function

    Private Shared Function Ticks(ByVal bar As NetTrackBar) As List(Of Integer)
        Return FieldOf(Of List(Of Integer))(bar)
    End Function

    ' The value tooltip's text while it shows, read from the window that Mono's ToolTip shows.
    Private Shared Function Tip(ByVal bar As NetTrackBar) As String
        Dim window As Control = CType(GetType(ToolTip).GetField("tooltip_window", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(FieldOf(Of ToolTip)(bar)), Control)
        Return If(window.Visible, window.Text, Nothing)
    End Function

    <Fact>
    Public Sub ShowsOnAFormWithTrackTicksAndThumb()
        Dim bar As New NetTrackBar()
        Using host As New Host(bar)
            Assert.Equal(New Size(105, 45), bar.Size)
            Assert.Equal(Normal.ToArgb(), ColorAt(bar, TrackStart, ThumbY))
            Assert.Equal(Color.Gray.ToArgb(), ColorAt(bar, 50, 22))
            Assert.Equal(Color.White.ToArgb(), ColorAt(bar, TrackEnd - 1, 32))
            Assert.Equal(bar.BackColor.ToArgb(), ColorAt(bar, 50, 40))
        End Using
    End Sub

    <Fact>
    Public Sub ValueIsClampedAndRaisesValueChanged()
        Dim bar As New TestBar()
        bar.Value = 7
        Assert.Equal(1, bar.Changes)
        bar.Value = 7
        Assert.Equal(1, bar.Changes)
        bar.Value = 15
        Assert.Equal(10, bar.Value)
        bar.Value = -3
        Assert.Equal(0, bar.Value)
        Assert.Equal(3, bar.Changes)
    End Sub

    <Fact>
    Public Sub RangeAndTickFrequencyKeepEachOtherInRange()
        Dim bar As New NetTrackBar()
        bar.TickFrequency = 0
        Assert.Equal(Enumerable.Range(0, 11), Ticks(bar))
        bar.TickFrequency = 3
        Assert.Equal(New Integer() {0, 3, 6, 10}, Ticks(bar))
        bar.Value = 8
        bar.Maximum = 6
        Assert.Equal(6, bar.Value)
        Assert.Equal(New Integer() {0, 3, 6}, Ticks(bar))
        bar.TickFrequency = 15
        Assert.Equal(6, bar.TickFrequency)
        bar.Maximum = 10
        bar.TickFrequency = 1
        bar.Value = 0
        bar.Minimum = 2
        Assert.Equal(2, bar.Value)
        Assert.Equal(2, bar.TickFrequency)
        Assert.Equal(New Integer() {2, 4, 6, 8, 10}, Ticks(bar))
    End Sub

    <Fact>
    Public Sub VerticalOrientationSwapsTheSizeAndTurnsTheThumb()
        Dim bar As New NetTrackBar()
        bar.Orientation = Orientation.Vertical
        Assert.Equal(New Size(45, 105), bar.Size)
        Assert.Equal(Normal.ToArgb(), ColorAt(bar, 30, TrackStart))
        Assert.NotEqual(Normal.ToArgb(), ColorAt(bar, TrackStart, ThumbY))
    End Sub

    <Theory>
    <InlineData(Orientation.Horizontal, Keys.Right, Keys.Left, Keys.Down)>
    <InlineData(Orientation.Vertical, Keys.Down, Keys.Up, Keys.Right)>
    Public Sub KeysMoveAlongTheOrientation(ByVal orientation As Orientation, ByVal up As Keys, ByVal down As Keys, ByVal across As Keys)
        Dim bar As New TestBar()
        bar.Orientation = orientation
        bar.SmallChange = 2
        Dim pressed As Keys() = {up, across, Keys.PageUp, Keys.PageUp, Keys.PageDown, down, Keys.Home, Keys.End}
        Dim values As Integer() = {2, 2, 7, 10, 5, 3, 0, 10}
        For i As Integer = 0 To pressed.Length - 1
            Assert.True(bar.Press(pressed(i)))
            Assert.Equal(values(i), bar.Value)
        Next
        Assert.False(bar.Press(Keys.A))
    End Sub

    <Fact>
    Public Sub ClickOnTheTrackPagesTowardThePointer()
        Dim bar As New TestBar()
        bar.Down(80, ThumbY)
        Assert.Equal(5, bar.Value)
        bar.Down(20, ThumbY)
        Assert.Equal(0, bar.Value)
    End Sub

    <Fact>
    Public Sub PressOnTheThumbDragsItAndStopsAtTheEnds()
        Dim bar As New TestBar()
        Dim raised As New List(Of String)
        AddHandler bar.MouseDown, Sub() raised.Add("Down")
        AddHandler bar.MouseMove, Sub() raised.Add("Move")
        AddHandler bar.MouseUp, Sub() raised.Add("Up")
        bar.Down(TrackStart, ThumbY)
        bar.Drag(TrackStart + 60, ThumbY)
        Assert.Equal(7, bar.Value)
        Assert.Equal("7", Tip(bar))
        bar.Drag(300, ThumbY)
        Assert.Equal(10, bar.Value)
        Dim changes As Integer = bar.Changes
        bar.Drag(310, ThumbY)
        Assert.Equal(changes, bar.Changes)
        bar.Drag(-50, ThumbY)
        Assert.Equal(0, bar.Value)
        bar.Up()
        Assert.Equal(New String() {"Down", "Move", "Move", "Move", "Move", "Up"}, raised)
    End Sub

    <Fact>
    Public Sub ThumbPositionStartsAtMinimum()
        Dim bar As New NetTrackBar()
        bar.Maximum = 30
        bar.Minimum = 20
        bar.Value = 25
        Assert.Equal(Normal.ToArgb(), ColorAt(bar, 52, ThumbY))
        bar.Maximum = 20
        Assert.Equal(Normal.ToArgb(), ColorAt(bar, TrackStart, ThumbY))
    End Sub

    <Fact>
    Public Sub DraggingLeftNeverRaisesTheValue()
        Dim bar As New TestBar()
        bar.Value = 5
        bar.Down(52, ThumbY)
        bar.Drag(51, ThumbY)
        Assert.Equal(4, bar.Value)
    End Sub

    <Fact>
    Public Sub ThumbImageFollowsTheState()
        Dim bar As New TestBar()
        Assert.Equal(Normal.ToArgb(), ColorAt(bar, TrackStart, ThumbY))
        bar.Hover()
        Assert.Equal(Hover.ToArgb(), ColorAt(bar, TrackStart, ThumbY))
        bar.Down(TrackStart, ThumbY)
        Assert.Equal(Pressed.ToArgb(), ColorAt(bar, TrackStart, ThumbY))
        bar.Enabled = False
        Assert.Equal(Disabled.ToArgb(), ColorAt(bar, TrackStart, ThumbY))
    End Sub

    <Fact>
    Public Sub DisabledBarIgnoresTheMouse()
        Dim bar As New TestBar()
        bar.Enabled = False
        bar.Down(80, ThumbY)
        bar.Hover()
        Assert.Equal(0, bar.Value)
        Assert.Equal(Disabled.ToArgb(), ColorAt(bar, TrackStart, ThumbY))
    End Sub

    <Fact>
    Public Sub EnabledRepaintsTheThumbAwayFromTheParentsOrigin()
        Dim bar As New NetTrackBar() With {.Location = New Point(60, 20)}
        Dim repainted As New List(Of Rectangle)
        ' Windows Forms repaints before it raises EnabledChanged; the bar repaints its new thumb after.
        AddHandler bar.EnabledChanged, Sub() repainted.Clear()
        AddHandler bar.Invalidated, Sub(sender As Object, e As InvalidateEventArgs) repainted.Add(e.InvalidRect)
        Using host As New Host(New Button(), bar)
            For Each enabled As Boolean In {False, True}
                bar.Enabled = enabled
                Assert.Contains(repainted, Function(r) r.Contains(TrackStart, ThumbY))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub AppearanceFollowsItsProperties()
        Dim bar As New TestBar()
        bar.BackColor = Color.Red
        Assert.Equal(Color.Red.ToArgb(), ColorAt(bar, 50, 40))
        bar.GradientEnabled = True
        bar.GradientColor = Color.Blue
        Assert.NotEqual(ColorAt(bar, 50, 2), ColorAt(bar, 50, 42))
        bar.TickStyle = TickStyle.None
        Assert.NotEqual(Color.White.ToArgb(), ColorAt(bar, TrackEnd - 1, 32))
        bar.TickStyle = TickStyle.TopLeft
        Assert.Equal(Color.White.ToArgb(), ColorAt(bar, TrackEnd - 1, 16))
        Assert.Equal(0, bar.ExStyle And &H20)
        bar.BackColor = Color.Transparent
        Assert.Equal(&H20, bar.ExStyle And &H20)
    End Sub

    <Fact>
    Public Sub FocusRunsTheLicenceCheckOnce()
        Host.ForgetLicenceCheck()
        Dim first As New NetTrackBar()
        Dim second As New NetTrackBar() With {.Top = 50}
        Using host As New Host(first, second)
            second.Focus()
            first.Focus()
            Application.DoEvents()
            Assert.Equal(1, host.Dialogs.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DisposeReleasesTheTooltipAndImages()
        Dim bar As New NetTrackBar()
        Dim fields As FieldInfo() = GetType(NetTrackBar).GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where( _
            Function(f) GetType(Image).IsAssignableFrom(f.FieldType) OrElse f.FieldType Is GetType(ToolTip)).ToArray()
        Dim held As Object() = fields.Select(Function(f) f.GetValue(bar)).ToArray()
        Assert.Equal(5, held.Count(Function(o) o IsNot Nothing))
        bar.Dispose()
        Assert.All(fields, Sub(f) Assert.Null(f.GetValue(bar)))
        Assert.Throws(Of ArgumentException)(Function() CType(held.First(Function(o) TypeOf o Is Image), Image).Width)
    End Sub

    <Fact>
    Public Sub ToolboxBitmapIsEmbedded()
        Dim toolboxBitmap As ToolboxBitmapAttribute = CType(Attribute.GetCustomAttribute(GetType(NetTrackBar), GetType(ToolboxBitmapAttribute)), ToolboxBitmapAttribute)
        Dim image As Image = toolboxBitmap.GetImage(GetType(NetTrackBar))
        Assert.NotNull(image)
        Assert.Equal(New Size(16, 16), image.Size)
    End Sub

End Class

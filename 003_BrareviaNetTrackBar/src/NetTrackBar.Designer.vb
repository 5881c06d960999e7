Partial Class NetTrackBar
  Inherits ScrollableControl

  <DebuggerNonUserCode()> _
  Public Sub New(ByVal container As System.ComponentModel.IContainer)
    MyClass.New()
    If container IsNot Nothing Then
      container.Add(Me)
    End If
  End Sub

  ''' <summary>
  ''' Initializes a new instance of NetTrackBar.
  ''' </summary>
  <DebuggerNonUserCode()> _
  Public Sub New()
    MyBase.New()
    InitializeComponent()
    Me.SetStyle(ControlStyles.DoubleBuffer Or _
      ControlStyles.ResizeRedraw Or _
      ControlStyles.SupportsTransparentBackColor Or _
      ControlStyles.UserPaint Or _
      ControlStyles.AllPaintingInWmPaint, True)
    Me.Orientation_Apply()
  End Sub

  <DebuggerNonUserCode()> _
  Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing Then
        If components IsNot Nothing Then
          components.Dispose()
        End If
      End If

    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  ''' <summary>
  ''' Required by the Windows Form Designer
  ''' </summary>
  ''' <remarks></remarks>
  Private components As System.ComponentModel.IContainer

  <DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    components = New System.ComponentModel.Container
  End Sub

End Class

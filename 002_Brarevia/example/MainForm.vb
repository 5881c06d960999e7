Imports Brarevia.NetTrackBar

''' <summary>
''' The host's part: a form with a horizontal and a vertical NetTrackBar, and a label that shows
''' the value of the bar that changed.
''' </summary>
Public Class MainForm
    Inherits Form

    Private WithEvents barHorizontal As New NetTrackBar()
    Private WithEvents barVertical As New NetTrackBar()
    Private lblValue As New Label()

    Public Sub New()
        Me.barHorizontal.Location = New Point(10, 10)
        Me.barVertical.Orientation = Orientation.Vertical
        Me.barVertical.Location = New Point(130, 10)
        Me.lblValue.Location = New Point(10, 70)
        Me.Controls.AddRange(New Control() {Me.barHorizontal, Me.barVertical, Me.lblValue})
        Me.ClientSize = New Size(190, 125)
    End Sub

    Private Sub Bar_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles barHorizontal.ValueChanged, barVertical.ValueChanged
        Me.lblValue.Text = CType(sender, NetTrackBar).Value.ToString()
    End Sub

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New MainForm())
    End Sub

End Class

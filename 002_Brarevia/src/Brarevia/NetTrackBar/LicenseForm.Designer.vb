Namespace Brarevia.NetTrackBar

    ''' <summary>
    ''' The licence dialog that License.CheckLicense shows; lblSerial holds its message
    ''' and btnClose closes it.
    ''' </summary>
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class LicenseForm
        Inherits System.Windows.Forms.Form

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.lblSerial = New System.Windows.Forms.Label()
            Me.btnClose = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            '
            'lblSerial
            '
            Me.lblSerial.Location = New System.Drawing.Point(12, 12)
            Me.lblSerial.Name = "lblSerial"
            Me.lblSerial.Size = New System.Drawing.Size(296, 60)
            Me.lblSerial.TabIndex = 0
            '
            'btnClose
            '
            Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.btnClose.Location = New System.Drawing.Point(233, 80)
            Me.btnClose.Name = "btnClose"
            Me.btnClose.Size = New System.Drawing.Size(75, 23)
            Me.btnClose.TabIndex = 1
            Me.btnClose.Text = "OK"
            '
            'LicenseForm
            '
            Me.AcceptButton = Me.btnClose
            Me.CancelButton = Me.btnClose
            Me.ClientSize = New System.Drawing.Size(320, 115)
            Me.Controls.Add(Me.btnClose)
            Me.Controls.Add(Me.lblSerial)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "LicenseForm"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.ResumeLayout(False)
        End Sub

        Friend WithEvents lblSerial As System.Windows.Forms.Label
        Friend WithEvents btnClose As System.Windows.Forms.Button

    End Class

End Namespace

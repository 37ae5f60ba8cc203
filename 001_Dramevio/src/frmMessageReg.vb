<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class frmMessageReg
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label

    ' The "please wait" window registersql shows while it tests a server.
    Public Sub New()
        MyBase.New()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Text = "Testing the connection to the SQL Server, please wait..."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ClientSize = New System.Drawing.Size(320, 70)
        Me.Controls.Add(Me.Label1)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmMessageReg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Please Wait"
        Me.TopMost = True
    End Sub
End Class

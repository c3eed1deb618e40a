''' <summary>
''' The info box that the Hilfe menu opens: the program's name and version, and a button that
''' closes it.
''' </summary>
Public Class Form2
    Inherits System.Windows.Forms.Form

    Friend WithEvents LInfo As Label
    Friend WithEvents BSchliessen As Button

    Public Sub New()
        Me.LInfo = New System.Windows.Forms.Label()
        Me.BSchliessen = New System.Windows.Forms.Button()
        ' Layout stays suspended while both controls are set up and added, and ResumeLayout(False)
        ' with PerformLayout below ends it, so layout runs once.
        Me.SuspendLayout()
        '
        'LInfo
        '
        Me.LInfo.AutoSize = True
        Me.LInfo.Location = New System.Drawing.Point(20, 20)
        Me.LInfo.Name = "LInfo"
        Me.LInfo.Text = "myoop - Version 1.0.7"
        '
        'BSchliessen
        '
        Me.BSchliessen.Location = New System.Drawing.Point(95, 60)
        Me.BSchliessen.Name = "BSchliessen"
        Me.BSchliessen.Size = New System.Drawing.Size(90, 30)
        Me.BSchliessen.Text = "OK"
        '
        'Form2
        '
        Me.AcceptButton = Me.BSchliessen
        Me.ClientSize = New System.Drawing.Size(280, 105)
        Me.Controls.Add(Me.LInfo)
        Me.Controls.Add(Me.BSchliessen)
        ' The fixed dialog border and the missing maximize and minimize boxes keep the box at its
        ' 280 by 105 client size.
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Info über myoop"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' BSchliessen is also the AcceptButton, so pressing Enter raises this Click and closes the box
    ''' too.
    ''' </summary>
    Private Sub BSchliessen_Click(sender As Object, e As EventArgs) Handles BSchliessen.Click
        Me.Close()
    End Sub
End Class

''' <summary>Shown by FrmMain while there are no check-ins to list.</summary>
Class WaitingForActivity
    Inherits Label

    Public Sub New()
        Text = "Waiting for activity..."
        TextAlign = ContentAlignment.MiddleCenter
        BackColor = SystemColors.Window
        Size = New Size(200, 40)
    End Sub
End Class

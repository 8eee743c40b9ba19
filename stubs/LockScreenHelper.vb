' Stand-in for LockScreenHelper, the host's library that hides Check-In Monitor behind a lock screen.
' No registry serves it, so this file holds only what the program calls.

Namespace LockScreenHelper
    ''' <summary>Moves the application's open forms, all but the named one, out of sight and back.</summary>
    Public Class FormIterate
        Private ReadOnly _formName As String
        Private ReadOnly _positions As New Dictionary(Of Form, Point)

        Public Sub New(formName As String)
            _formName = formName
        End Sub

        ''' <summary>Returns the size the lock screen must cover: the largest of the open forms' sizes.</summary>
        Public Function RepositionOpenForms() As Size
            Dim largest As Size = Size.Empty
            For Each openForm As Form In Application.OpenForms
                largest = New Size(Math.Max(largest.Width, openForm.Width), Math.Max(largest.Height, openForm.Height))
                If openForm.Name <> _formName AndAlso TypeOf openForm IsNot LockSplash AndAlso Not _positions.ContainsKey(openForm) Then
                    _positions(openForm) = openForm.Location
                    openForm.Location = New Point(-32000, -32000)
                End If
            Next
            Return largest
        End Function

        Public Sub RestoreOpenFormPositions()
            For Each position As KeyValuePair(Of Form, Point) In _positions
                position.Key.Location = position.Value
            Next
            _positions.Clear()
        End Sub
    End Class

    ''' <summary>A plain screen of the given size laid over the owner, so that nothing under it can be read.</summary>
    Public Class LockSplash
        Inherits Form

        Public Sub New(owner As Form, size As Size)
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            StartPosition = FormStartPosition.Manual
            Bounds = New Rectangle(owner.Location, size)
            BackColor = Color.DimGray
            Controls.Add(New Label With {.Text = "This screen is locked.", .Dock = DockStyle.Fill, .ForeColor = Color.White, .TextAlign = ContentAlignment.MiddleCenter})
        End Sub
    End Class
End Namespace

Namespace My
    ' The start: MyType WindowsForms runs the application with FrmMain as its main window.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            MainForm = New FrmMain
        End Sub
    End Class
End Namespace

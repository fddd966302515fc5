Namespace My

    ' Starts the program with FormTerminal as its main form.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Terminal.FormTerminal
        End Sub

    End Class

End Namespace

Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.FileZipper.Form_FileZipper
        End Sub

    End Class

End Namespace

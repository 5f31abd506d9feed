Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.CreateGUPpolicy.My.MyProject.Forms.CreateGUPpolicy
        End Sub

    End Class

End Namespace

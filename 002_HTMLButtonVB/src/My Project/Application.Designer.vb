Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = New Global.HTMLButtonVB.Form1()
        End Sub

    End Class

End Namespace

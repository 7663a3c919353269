Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.强人短网址生成器.Form1
        End Sub

    End Class

End Namespace

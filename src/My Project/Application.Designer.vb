Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The main window is Form1's default instance, which Module_OPT1 writes to.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.JK_RALMEBEX2OPT.Form1
        End Sub

    End Class

End Namespace

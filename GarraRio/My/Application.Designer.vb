Namespace My

    ''' <summary>
    ''' The program's start (MyType WindowsForms): runs frmMain as the main form.
    ''' </summary>
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.GarraRio.frmMain
        End Sub

    End Class

End Namespace

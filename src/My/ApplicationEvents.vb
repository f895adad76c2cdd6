Namespace My

    Partial Friend Class MyApplication

        ' Ein zweiter Start übergibt sein erstes Argument an das laufende Programm.
        Private Sub MyApplication_StartupNextInstance(sender As Object, e As ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            If e.CommandLine.Count > 0 Then Form1.ladeneueinstanz(e.CommandLine(0))
        End Sub
    End Class
End Namespace

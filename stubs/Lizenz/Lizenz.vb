' Stand-in for the licence libraries CodeMeter (dongle runtime), WibuCmNET and ClLizenzNET (licence
' server client). No dongle and no licence server can be reached here: every licence question is
' answered "no licence", and nothing can switch that.

Namespace CodeMeter
    Public Class Api
    End Class

    Public Class HCMSysEntry
    End Class
End Namespace

Namespace WibuCmNET
    Friend Module Leer
    End Module
End Namespace

Namespace ClLizenzNET
    Public Class clFreischaltung
        ' Books a licence seat for this run: no licence server answers, so none can be booked.
        Public Function CheckLizenz(fenster As Object) As Boolean
            Return False
        End Function

        ' Activates with a code at the licence server: it always refuses.
        Public Function CheckLizenzOnline(code As String) As Boolean
            Return False
        End Function

        ' Releases the booked seat; none is ever held.
        Public Sub LizenzFreigeben()
        End Sub
    End Class
End Namespace

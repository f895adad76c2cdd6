' Stand-in for the framework's System.Data.OleDb.OleDbParameter: Mono's System.Data.OleDb throws
' NotImplementedException in every constructor, OleDbParameter's too, because there is no OLE DB here.
' The program's parameters are therefore this class of the same name: a type of the project's own
' source takes precedence over the framework's. It stays in src/ for that reason (in stubs/ it would be
' ambiguous with the framework's class).
Namespace Global.System.Data.OleDb
    Public Class OleDbParameter
        Public Property ParameterName As String
        Public Property OleDbType As OleDbType
        Public Property Value As Object

        Public Sub New(name As String, value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        Public Sub New(name As String, dataType As OleDbType)
            ParameterName = name
            OleDbType = dataType
        End Sub
    End Class
End Namespace

' Accessors for the texts and numbers that the code keeps hidden behind a number. They exist
' only so that the code builds: they hold and decode nothing, and a job that reaches one stops
' there with the number it asked for.
Namespace Global.App.Queries

    Public Class StringTable
        Public Shared Function GetString(ByVal id As Integer) As String
            Throw New InvalidOperationException("Hidden text " & id & " is not held in this build.")
        End Function

        Public Shared Function [Get](ByVal id As Integer) As String
            Return GetString(id)
        End Function

        Public Shared Function mensaje_estandar(ByVal id As Integer) As String
            Return GetString(id)
        End Function
    End Class

    Public Class IntConstants
        Public Shared Function GetInt32(ByVal id As Integer) As Integer
            Throw New InvalidOperationException("Hidden number " & id & " is not held in this build.")
        End Function

        Public Shared Function GetInt(ByVal id As Integer) As Integer
            Return GetInt32(id)
        End Function

        Public Shared Function GetDouble(ByVal id As Integer) As Double
            Return GetInt32(id)
        End Function

        Public Shared Function GetValue(ByVal id As Integer) As Integer
            Return GetInt32(id)
        End Function

        Public Shared Function [Get](ByVal id As Integer) As Integer
            Return GetInt32(id)
        End Function
    End Class

End Namespace

Public Class idioma
    Public Shared Function DevuelveTexto(ByVal id As Integer) As String
        Return App.Queries.StringTable.GetString(id)
    End Function
End Class

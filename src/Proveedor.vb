' Supplier record whose constructor copies five strings into private fields that the read-only
' properties return unchanged.
Public Class Proveedor
    Private cod As String
    Private nom As String
    Private ima As String
    Private col As String
    Private codCli As String

    ''' <summary>
    ''' Arguments are stored without checks, so Nothing or empty values reach the properties as
    ''' given.
    ''' </summary>
    Public Sub New(cod As String, nombre As String, imagen As String, color As String, codigocliente As String)
        ' Me is needed because the parameter cod shadows the field; without it the parameter would
        ' assign to itself.
        Me.cod = cod
        Me.nom = nombre
        Me.ima = imagen
        Me.col = color
        Me.codCli = codigocliente
    End Sub

    ReadOnly Property codigo() As String
        Get
            Return cod
        End Get
    End Property

    ReadOnly Property nombre() As String
        Get
            Return nom
        End Get
    End Property

    ReadOnly Property imagen() As String
        Get
            Return ima
        End Get
    End Property

    ReadOnly Property color() As String
        Get
            Return col
        End Get
    End Property

    ReadOnly Property codigoCliente() As String
        Get
            Return codCli
        End Get
    End Property
End Class

''' <summary>
''' A client as the client screen lists it.
''' </summary>
Public Class EntidadCliente
    Public Property Id As Integer
    Public Property Cliente As String
    Public Property Telefono As String
    Public Property Correo As String
End Class

''' <summary>
''' The clients' business layer: it keeps them in the Clientes table.
''' </summary>
Public Class NegocioCliente

    Public Function ObtenerDatos() As List(Of EntidadCliente)
        Dim clientes As New List(Of EntidadCliente)
        ' Rows come back in Id order, so the list follows that order.
        For Each fila As DataRow In GetDatatable("SELECT Id, Cliente, Telefono, Correo FROM Clientes ORDER BY Id").Rows
            clientes.Add(New EntidadCliente With {.Id = fila("Id"), .Cliente = fila("Cliente"), .Telefono = fila("Telefono"), .Correo = fila("Correo")})
        Next
        Return clientes
    End Function

    Public Sub InsertarDato(ByVal cliente As EntidadCliente)
        ' Id is written as given, so the caller chooses it. The statement returns no rows, and the
        ' empty table is discarded.
        GetDatatable("INSERT INTO Clientes (Id, Cliente, Telefono, Correo) VALUES (@Id, @Cliente, @Telefono, @Correo)", Parametros(cliente))
    End Sub

    Public Sub ActualizarDato(ByVal cliente As EntidadCliente)
        ' Only the row with this Id changes. If no row has it, nothing changes.
        GetDatatable("UPDATE Clientes SET Cliente = @Cliente, Telefono = @Telefono, Correo = @Correo WHERE Id = @Id", Parametros(cliente))
    End Sub

    Public Sub EliminarDato(ByVal id As Integer)
        GetDatatable("DELETE FROM Clientes WHERE Id = @Id", New SqlParameter("@Id", id))
    End Sub

    ''' <summary>
    ''' A new array is built for each call because a SqlParameter can belong to only one command's
    ''' collection. Its names match the placeholders used by both the insert and the update.
    ''' </summary>
    Private Function Parametros(ByVal cliente As EntidadCliente) As SqlParameter()
        Return {New SqlParameter("@Id", cliente.Id), New SqlParameter("@Cliente", cliente.Cliente), New SqlParameter("@Telefono", cliente.Telefono), New SqlParameter("@Correo", cliente.Correo)}
    End Function

End Class

''' <summary>
''' Shows clients in a grid and lets the user create, edit, delete and search them through
''' NegocioCliente. CargarClientes fetches the data, keeps the full list in listaClientesCompleta
''' and rebinds the grid, and each successful create, update or delete calls it again. The search
''' filter and the next-ID calculation both work on that cached list rather than on the data source.
''' They therefore depend on CargarClientes having run first, which the Load handler does. Edits are
''' read from the selected grid row's cell values, not from the bound objects.
''' </summary>
Public Class ClientesManagementView
    Dim negocio As New NegocioCliente
    ''' <summary>
    ''' Nothing until the first load; after that it holds every client from the last fetch, so the
    ''' search filter has a full set to narrow.
    ''' </summary>
    Dim listaClientesCompleta As List(Of EntidadCliente)

    Private Sub CargarClientes()
        Try
            listaClientesCompleta = negocio.ObtenerDatos()
            DataGridView1.DataSource = New System.ComponentModel.BindingList(Of EntidadCliente)(listaClientesCompleta)

            ' Grid columns come from EntidadCliente's properties. Id is locked because the update
            ' handler reads it from the row to pick which client to change.
            If DataGridView1.Columns.Contains("Id") Then
                DataGridView1.Columns("Id").ReadOnly = True
            End If
        Catch ex As Exception
            MessageBox.Show("Error al cargar los clientes: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the highest cached Id plus one. For example, Ids 3, 7 and 5 give 8. An empty list,
    ''' or one not yet loaded, gives 1.
    ''' </summary>
    Private Function ObtenerProximoId() As Integer
        If listaClientesCompleta Is Nothing OrElse listaClientesCompleta.Count = 0 Then
            Return 1
        End If

        Dim maxId As Integer = 0

        For Each cliente In listaClientesCompleta
            If cliente.Id > maxId Then
                maxId = cliente.Id
            End If
        Next

        Return maxId + 1
    End Function

    Private Sub BtnCrearCliente_Click(sender As Object, e As EventArgs)
        Try
            ' Each trimmed field must be non-empty, so input made only of spaces is rejected.
            If TextBox1.Text.Trim = "" OrElse TextBox2.Text.Trim = "" OrElse TextBox3.Text.Trim = "" Then
                MessageBox.Show("Por favor complete todos los campos.", "Campos incompletos", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            Dim clientenuevo As New EntidadCliente With {.Id = ObtenerProximoId(), .Cliente = TextBox1.Text.Trim, .Telefono = TextBox2.Text.Trim, .Correo = TextBox3.Text.Trim}
            Dim resultado As New NegocioCliente

            resultado.InsertarDato(clientenuevo)

            MessageBox.Show("Cliente creado exitosamente", "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' The boxes are cleared only after a successful insert. If an exception occurs, they
            ' keep their text for another try.
            TextBox1.Clear()
            TextBox2.Clear()
            TextBox3.Clear()

            CargarClientes()

        Catch ex As Exception
            MessageBox.Show("Error al crear el cliente: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnModificarDatos_Click(sender As Object, e As EventArgs)
        If DataGridView1.SelectedCells.Count = 0 Then
            MessageBox.Show("Por favor, selecciona una celda del grid para actualizar.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' Only the first selected cell's row is used, so a selection spanning several rows acts on
        ' just one of them.
        Dim filaSeleccionada As DataGridViewRow = DataGridView1.SelectedCells(0).OwningRow
        Dim idCliente As Integer = Convert.ToInt32(filaSeleccionada.Cells("Id").Value)
        ' EditedFormattedValue includes text still being typed in a cell that has not yet been
        ' committed to the bound object.
        Dim nombre As String = filaSeleccionada.Cells("Cliente").EditedFormattedValue.ToString().Trim()
        Dim telefono As String = filaSeleccionada.Cells("Telefono").EditedFormattedValue.ToString().Trim()
        Dim correo As String = filaSeleccionada.Cells("Correo").EditedFormattedValue.ToString().Trim()

        If String.IsNullOrWhiteSpace(nombre) OrElse String.IsNullOrWhiteSpace(telefono) OrElse String.IsNullOrWhiteSpace(correo) Then
            MessageBox.Show("Por favor, completa todos los campos antes de modificar.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Dim resultado As DialogResult = MessageBox.Show(
            $"¿Deseás modificar los datos del cliente con ID {idCliente}?",
            "Confirmar modificación",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Question
        )

        ' With Yes/No buttons, any answer other than No goes ahead with the update.
        If resultado = DialogResult.No Then Return

        Dim clienteModificado As New EntidadCliente With {.Id = idCliente, .Cliente = nombre, .Telefono = telefono, .Correo = correo}

        Try
            negocio.ActualizarDato(clienteModificado)

            MessageBox.Show("Cliente actualizado correctamente.", "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Information)

            CargarClientes()
        Catch ex As Exception
            MessageBox.Show("Error al actualizar el cliente: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnEliminarDatos_Click(sender As Object, e As EventArgs)
        If DataGridView1.SelectedCells.Count = 0 Then
            MessageBox.Show("Por favor, selecciona una celda del grid para eliminar.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Dim filaSeleccionada As DataGridViewRow = DataGridView1.SelectedCells(0).OwningRow
        Dim idCliente As Integer = Integer.Parse(filaSeleccionada.Cells("Id").Value.ToString())
        Dim nombreCliente As String = filaSeleccionada.Cells("Cliente").Value.ToString()

        Dim resultado As DialogResult = MessageBox.Show(
            $"¿Estás seguro que deseas eliminar al cliente: {nombreCliente} (ID: {idCliente})?",
            "Confirmar eliminación",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Question
        )

        ' Nothing is deleted unless the user explicitly chooses Yes.
        If resultado = DialogResult.Yes Then
            Try
                negocio.EliminarDato(idCliente)

                MessageBox.Show("Cliente eliminado correctamente.", "Éxito", MessageBoxButtons.OK, MessageBoxIcon.Information)

                CargarClientes()
            Catch ex As Exception
                MessageBox.Show("Error al eliminar el cliente: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub TextBoxBusqueda_TextChanged(sender As Object, e As EventArgs)
        ' Both the filter and each field are lowercased, which makes the match case-insensitive.
        Dim filtro As String = TextBoxBusqueda.Text.ToLower()

        ' An empty filter rebinds the whole cached list. A filter of only spaces is not empty, so
        ' it matches values that contain a space.
        If filtro = "" Then
            DataGridView1.DataSource = New System.ComponentModel.BindingList(Of EntidadCliente)(listaClientesCompleta)
            Return
        End If

        Dim clientes_filtrados As List(Of EntidadCliente) = New List(Of EntidadCliente)()

        For Each cliente In listaClientesCompleta
            ' A client is kept if any of its three fields contains the filter; for example, "55"
            ' matches a phone of "5551234".
            If cliente.Cliente.ToLower.Contains(filtro) Or
            cliente.Telefono.ToLower.Contains(filtro) Or
            cliente.Correo.ToLower.Contains(filtro) Then

                clientes_filtrados.Add(cliente)
            End If
        Next

        DataGridView1.DataSource = New System.ComponentModel.BindingList(Of EntidadCliente)(clientes_filtrados)
    End Sub

    Private Sub ClientesForm_Load(sender As Object, e As EventArgs)
        ' Fills the grid and the cache when the form opens.
        CargarClientes()
    End Sub
End Class

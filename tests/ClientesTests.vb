Imports Jn63Krt

Public Class ClientesTests

    Private screen As ClientesManagementView

    <SetUp>
    Public Sub Open()
        ' A new screen for each test, so no typed text, selection or search filter carries over
        ' from an earlier test.
        screen = New ClientesManagementView()
        screen.Show()
    End Sub

    <TearDown>
    Public Sub Close()
        screen.Close()
        ' Tests only add clients above Id 3, so removing those restores the three seeded clients
        ' that the counts of 3 and 4 in the tests rely on.
        GetDatatable("DELETE FROM Clientes WHERE Id > 3")
    End Sub

    Private ReadOnly Property Shown As IList(Of EntidadCliente)
        Get
            ' Assertions read the list bound to the grid, so they check what the screen shows,
            ' including the effect of the search filter, not the table.
            Return CType(screen.DataGridView1.DataSource, IList(Of EntidadCliente))
        End Get
    End Property

    Private Function Create(name As String, phone As String, mail As String) As List(Of String)
        screen.TextBox1.Text = name
        screen.TextBox2.Text = phone
        screen.TextBox3.Text = mail
        Using dialogs As New Dialogs()
            screen.BtnCrearCliente.PerformClick()
            ' Texts is read inside the Using block, before the Dialogs object is disposed.
            Return dialogs.Texts
        End Using
    End Function

    Private Function SelectRowOf(name As String) As DataGridViewRow
        ' First throws if no row shows that name, which fails the test early instead of acting on
        ' the wrong row.
        Dim row = screen.DataGridView1.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("Cliente").Value = name)
        screen.DataGridView1.ClearSelection()
        row.Cells("Cliente").Selected = True
        Return row
    End Function

    ' Types into a cell of the client's row as a user does, through the cell's editing control.
    Private Sub TypeInto(name As String, column As String, text As String)
        ' Commits an edit left open by an earlier TypeInto before the current cell moves, so
        ' consecutive calls each leave their text in the cell.
        screen.DataGridView1.EndEdit()
        screen.DataGridView1.CurrentCell = SelectRowOf(name).Cells(column)
        Assert.IsTrue(screen.DataGridView1.BeginEdit(True), "the cell enters edit mode")
        ' The text goes into the editor, not the cell; it reaches the cell only when the edit is
        ' committed, as when a user types.
        screen.DataGridView1.EditingControl.Text = text
    End Sub

    <Test>
    Public Sub OpensWithAllClientsAndAReadOnlyId()
        CollectionAssert.AreEqual({"Ana Gómez", "Bruno Díaz", "Carla Ruiz"}, Shown.Select(Function(c) c.Cliente))
        Assert.IsTrue(screen.DataGridView1.Columns("Id").ReadOnly)
    End Sub

    <Test>
    Public Sub NewClientGetsTheNextIdAndEveryFieldIsRequired()
        ' A phone of only spaces counts as empty, so nothing is added and the grid still holds 3
        ' clients.
        CollectionAssert.AreEqual({"Por favor complete todos los campos."}, Create("Dora", "  ", "dora@example.com"))
        Assert.AreEqual(3, Shown.Count)
        ' The spaces around the name are trimmed before saving, and the name box is cleared
        ' afterwards.
        CollectionAssert.AreEqual({"Cliente creado exitosamente"}, Create(" Dora Paz ", "011-4555-0000", "dora@example.com"))
        Assert.AreEqual(4, Shown.Last().Id)
        Assert.AreEqual("Dora Paz", Shown.Last().Cliente)
        Assert.AreEqual("", screen.TextBox1.Text)
        ' With Id 2 gone the rows are 1, 3 and 4; the next Id is 5, one above the highest, not the
        ' row count plus one, which would repeat 4.
        GetDatatable("DELETE FROM Clientes WHERE Id = 2")
        Create("Eva", "1", "eva@example.com")
        Assert.AreEqual(5, Shown.Last().Id)
        ' Bruno is put back with Id 2 because TearDown only removes Ids above 3.
        GetDatatable("INSERT INTO Clientes VALUES (2, 'Bruno Díaz', '011-4555-5678', 'bruno@example.com')")
    End Sub

    <Test>
    Public Sub SelectedRowIsModifiedWhenConfirmed()
        Create("Dora", "1", "dora@example.com")
        TypeInto("Dora", "Telefono", "222")
        Using dialogs As New Dialogs(DialogResult.No)
            screen.BtnModificarDatos.PerformClick()
        End Using
        ' Answering No leaves the stored phone at the value given on creation.
        Assert.AreEqual("1", Scalar("SELECT Telefono FROM Clientes WHERE Cliente = 'Dora'"))
        TypeInto("Dora", "Telefono", "333")
        Using dialogs As New Dialogs(DialogResult.Yes)
            screen.BtnModificarDatos.PerformClick()
            StringAssert.StartsWith("¿Deseás modificar los datos del cliente con ID 4?", dialogs.Texts(0))
        End Using
        Assert.AreEqual("333", Scalar("SELECT Telefono FROM Clientes WHERE Cliente = 'Dora'"))
        TypeInto("Dora", "Correo", " ")
        Using dialogs As New Dialogs()
            screen.BtnModificarDatos.PerformClick()
            CollectionAssert.AreEqual({"Por favor, completa todos los campos antes de modificar."}, dialogs.Texts)
        End Using
    End Sub

    <Test>
    Public Sub SelectedRowIsDeletedWhenConfirmed()
        Create("Dora", "1", "dora@example.com")
        SelectRowOf("Dora")
        Using dialogs As New Dialogs(DialogResult.No)
            screen.BtnEliminarDatos.PerformClick()
        End Using
        Assert.AreEqual(4, Shown.Count)
        SelectRowOf("Dora")
        Using dialogs As New Dialogs(DialogResult.Yes)
            screen.BtnEliminarDatos.PerformClick()
        End Using
        Assert.AreEqual(3, Shown.Count)
        Assert.AreEqual(0, Scalar("SELECT COUNT(*) FROM Clientes WHERE Cliente = 'Dora'"))
    End Sub

    <Test>
    Public Sub SearchMatchesNamePhoneOrMailWhateverTheCase()
        ' The upper-case query, accented letter included, still finds "Ana Gómez".
        screen.TextBoxBusqueda.Text = "GÓMEZ"
        CollectionAssert.AreEqual({"Ana Gómez"}, Shown.Select(Function(c) c.Cliente))
        screen.TextBoxBusqueda.Text = "5678"
        CollectionAssert.AreEqual({"Bruno Díaz"}, Shown.Select(Function(c) c.Cliente))
        screen.TextBoxBusqueda.Text = "CARLA@"
        CollectionAssert.AreEqual({"Carla Ruiz"}, Shown.Select(Function(c) c.Cliente))
        screen.TextBoxBusqueda.Text = ""
        Assert.AreEqual(3, Shown.Count)
    End Sub

End Class

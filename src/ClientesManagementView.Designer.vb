<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ClientesManagementView
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.BtnCrearCliente = New System.Windows.Forms.Button()
        Me.TextBoxBusqueda = New System.Windows.Forms.TextBox()
        Me.BtnModificarDatos = New System.Windows.Forms.Button()
        Me.BtnEliminarDatos = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.SuspendLayout()
        Me.TextBox1.Location = New System.Drawing.Point(12, 12)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(200, 26)
        Me.TextBox1.TabIndex = 0
        Me.TextBox2.Location = New System.Drawing.Point(220, 12)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(150, 26)
        Me.TextBox2.TabIndex = 1
        Me.TextBox3.Location = New System.Drawing.Point(378, 12)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(200, 26)
        Me.TextBox3.TabIndex = 2
        Me.BtnCrearCliente.Location = New System.Drawing.Point(586, 10)
        Me.BtnCrearCliente.Name = "BtnCrearCliente"
        Me.BtnCrearCliente.Size = New System.Drawing.Size(180, 30)
        Me.BtnCrearCliente.TabIndex = 3
        Me.BtnCrearCliente.Text = "Crear cliente"
        Me.TextBoxBusqueda.Location = New System.Drawing.Point(12, 50)
        Me.TextBoxBusqueda.Name = "TextBoxBusqueda"
        Me.TextBoxBusqueda.Size = New System.Drawing.Size(358, 26)
        Me.TextBoxBusqueda.TabIndex = 4
        Me.BtnModificarDatos.Location = New System.Drawing.Point(378, 48)
        Me.BtnModificarDatos.Name = "BtnModificarDatos"
        Me.BtnModificarDatos.Size = New System.Drawing.Size(180, 30)
        Me.BtnModificarDatos.TabIndex = 5
        Me.BtnModificarDatos.Text = "Modificar datos"
        Me.BtnEliminarDatos.Location = New System.Drawing.Point(586, 48)
        Me.BtnEliminarDatos.Name = "BtnEliminarDatos"
        Me.BtnEliminarDatos.Size = New System.Drawing.Size(180, 30)
        Me.BtnEliminarDatos.TabIndex = 6
        Me.BtnEliminarDatos.Text = "Eliminar datos"
        Me.DataGridView1.Location = New System.Drawing.Point(12, 90)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(754, 340)
        Me.DataGridView1.TabIndex = 7
        Me.DataGridView1.AllowUserToAddRows = False
        Me.ClientSize = New System.Drawing.Size(778, 442)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.BtnCrearCliente)
        Me.Controls.Add(Me.TextBoxBusqueda)
        Me.Controls.Add(Me.BtnModificarDatos)
        Me.Controls.Add(Me.BtnEliminarDatos)
        Me.Controls.Add(Me.DataGridView1)
        Me.Name = "ClientesManagementView"
        Me.Text = "Gestión de clientes"
        Me.ResumeLayout(False)
        Me.PerformLayout()
        AddHandler Me.Load, AddressOf ClientesForm_Load
        AddHandler Me.BtnCrearCliente.Click, AddressOf BtnCrearCliente_Click
        AddHandler Me.BtnModificarDatos.Click, AddressOf BtnModificarDatos_Click
        AddHandler Me.BtnEliminarDatos.Click, AddressOf BtnEliminarDatos_Click
        AddHandler Me.TextBoxBusqueda.TextChanged, AddressOf TextBoxBusqueda_TextChanged
    End Sub

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents BtnCrearCliente As System.Windows.Forms.Button
    Friend WithEvents TextBoxBusqueda As System.Windows.Forms.TextBox
    Friend WithEvents BtnModificarDatos As System.Windows.Forms.Button
    Friend WithEvents BtnEliminarDatos As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
End Class

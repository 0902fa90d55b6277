<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LogPallets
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
        Me.picIsManger = New System.Windows.Forms.PictureBox()
        Me.logGrid = New System.Windows.Forms.DataGridView()
        Me.PrintCOPY = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.CancelRep = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.SuspendLayout()
        Me.picIsManger.Location = New System.Drawing.Point(12, 12)
        Me.picIsManger.Name = "picIsManger"
        Me.picIsManger.Size = New System.Drawing.Size(32, 32)
        Me.picIsManger.Visible = False
        Me.logGrid.Location = New System.Drawing.Point(12, 50)
        Me.logGrid.Name = "logGrid"
        Me.logGrid.Size = New System.Drawing.Size(760, 380)
        Me.logGrid.TabIndex = 0
        Me.logGrid.AllowUserToAddRows = False
        Me.logGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PrintCOPY, Me.CancelRep})
        Me.PrintCOPY.Name = "PrintCOPY"
        Me.PrintCOPY.HeaderText = "העתק"
        Me.CancelRep.Name = "CancelRep"
        Me.CancelRep.HeaderText = "בטל דיווח"
        Me.IsAccessible = True
        Me.ClientSize = New System.Drawing.Size(784, 442)
        Me.Controls.Add(Me.picIsManger)
        Me.Controls.Add(Me.logGrid)
        Me.Name = "LogPallets"
        Me.Text = "יומן משטחים"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents picIsManger As System.Windows.Forms.PictureBox
    Friend WithEvents logGrid As System.Windows.Forms.DataGridView
    Friend WithEvents PrintCOPY As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents CancelRep As System.Windows.Forms.DataGridViewButtonColumn
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmPengurus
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
        Me.txtid = New System.Windows.Forms.TextBox()
        Me.txtnama = New System.Windows.Forms.TextBox()
        Me.txtpassword = New System.Windows.Forms.TextBox()
        Me.txtnohp = New System.Windows.Forms.TextBox()
        Me.txtalamat = New System.Windows.Forms.TextBox()
        Me.txtemail = New System.Windows.Forms.TextBox()
        Me.txtfoto = New System.Windows.Forms.TextBox()
        Me.cmbrole = New System.Windows.Forms.ComboBox()
        Me.cmbjabatan = New System.Windows.Forms.ComboBox()
        Me.cmbstatus = New System.Windows.Forms.ComboBox()
        Me.btsimpan = New System.Windows.Forms.Button()
        Me.btcari = New System.Windows.Forms.Button()
        Me.btedit = New System.Windows.Forms.Button()
        Me.btclear = New System.Windows.Forms.Button()
        Me.btdelete = New System.Windows.Forms.Button()
        Me.btn_fotopengurus = New System.Windows.Forms.Button()
        Me.btprint = New System.Windows.Forms.Button()
        Me.btn_keluar = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.SuspendLayout()
        Me.txtid.Location = New System.Drawing.Point(12, 12)
        Me.txtid.Name = "txtid"
        Me.txtid.Size = New System.Drawing.Size(220, 26)
        Me.txtid.TabIndex = 0
        Me.txtnama.Location = New System.Drawing.Point(12, 44)
        Me.txtnama.Name = "txtnama"
        Me.txtnama.Size = New System.Drawing.Size(220, 26)
        Me.txtnama.TabIndex = 1
        Me.txtpassword.Location = New System.Drawing.Point(12, 76)
        Me.txtpassword.Name = "txtpassword"
        Me.txtpassword.Size = New System.Drawing.Size(220, 26)
        Me.txtpassword.TabIndex = 2
        Me.txtnohp.Location = New System.Drawing.Point(12, 108)
        Me.txtnohp.Name = "txtnohp"
        Me.txtnohp.Size = New System.Drawing.Size(220, 26)
        Me.txtnohp.TabIndex = 3
        Me.txtalamat.Location = New System.Drawing.Point(12, 140)
        Me.txtalamat.Name = "txtalamat"
        Me.txtalamat.Size = New System.Drawing.Size(220, 26)
        Me.txtalamat.TabIndex = 4
        Me.txtemail.Location = New System.Drawing.Point(12, 172)
        Me.txtemail.Name = "txtemail"
        Me.txtemail.Size = New System.Drawing.Size(220, 26)
        Me.txtemail.TabIndex = 5
        Me.txtfoto.Location = New System.Drawing.Point(12, 204)
        Me.txtfoto.Name = "txtfoto"
        Me.txtfoto.Size = New System.Drawing.Size(220, 26)
        Me.txtfoto.TabIndex = 6
        Me.cmbrole.Location = New System.Drawing.Point(12, 236)
        Me.cmbrole.Name = "cmbrole"
        Me.cmbrole.Size = New System.Drawing.Size(220, 26)
        Me.cmbrole.TabIndex = 7
        Me.cmbrole.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbrole.Items.AddRange(New Object() {"Admin", "User"})
        Me.cmbjabatan.Location = New System.Drawing.Point(12, 268)
        Me.cmbjabatan.Name = "cmbjabatan"
        Me.cmbjabatan.Size = New System.Drawing.Size(220, 26)
        Me.cmbjabatan.TabIndex = 8
        Me.cmbjabatan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbstatus.Location = New System.Drawing.Point(12, 300)
        Me.cmbstatus.Name = "cmbstatus"
        Me.cmbstatus.Size = New System.Drawing.Size(220, 26)
        Me.cmbstatus.TabIndex = 9
        Me.cmbstatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.btsimpan.Location = New System.Drawing.Point(12, 340)
        Me.btsimpan.Name = "btsimpan"
        Me.btsimpan.Size = New System.Drawing.Size(94, 30)
        Me.btsimpan.TabIndex = 10
        Me.btsimpan.Text = "Simpan"
        Me.btcari.Location = New System.Drawing.Point(112, 340)
        Me.btcari.Name = "btcari"
        Me.btcari.Size = New System.Drawing.Size(94, 30)
        Me.btcari.TabIndex = 11
        Me.btcari.Text = "Cari"
        Me.btedit.Location = New System.Drawing.Point(212, 340)
        Me.btedit.Name = "btedit"
        Me.btedit.Size = New System.Drawing.Size(94, 30)
        Me.btedit.TabIndex = 12
        Me.btedit.Text = "Edit"
        Me.btclear.Location = New System.Drawing.Point(312, 340)
        Me.btclear.Name = "btclear"
        Me.btclear.Size = New System.Drawing.Size(94, 30)
        Me.btclear.TabIndex = 13
        Me.btclear.Text = "Clear"
        Me.btdelete.Location = New System.Drawing.Point(12, 376)
        Me.btdelete.Name = "btdelete"
        Me.btdelete.Size = New System.Drawing.Size(94, 30)
        Me.btdelete.TabIndex = 14
        Me.btdelete.Text = "Hapus"
        Me.btn_fotopengurus.Location = New System.Drawing.Point(112, 376)
        Me.btn_fotopengurus.Name = "btn_fotopengurus"
        Me.btn_fotopengurus.Size = New System.Drawing.Size(94, 30)
        Me.btn_fotopengurus.TabIndex = 15
        Me.btn_fotopengurus.Text = "Foto"
        Me.btprint.Location = New System.Drawing.Point(212, 376)
        Me.btprint.Name = "btprint"
        Me.btprint.Size = New System.Drawing.Size(94, 30)
        Me.btprint.TabIndex = 16
        Me.btprint.Text = "Print"
        Me.btn_keluar.Location = New System.Drawing.Point(312, 376)
        Me.btn_keluar.Name = "btn_keluar"
        Me.btn_keluar.Size = New System.Drawing.Size(94, 30)
        Me.btn_keluar.TabIndex = 17
        Me.btn_keluar.Text = "Logout"
        Me.PictureBox2.Location = New System.Drawing.Point(250, 12)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(150, 150)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.DataGridView1.Location = New System.Drawing.Point(420, 12)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(560, 400)
        Me.DataGridView1.TabIndex = 18
        Me.ClientSize = New System.Drawing.Size(992, 424)
        Me.Controls.Add(Me.txtid)
        Me.Controls.Add(Me.txtnama)
        Me.Controls.Add(Me.txtpassword)
        Me.Controls.Add(Me.txtnohp)
        Me.Controls.Add(Me.txtalamat)
        Me.Controls.Add(Me.txtemail)
        Me.Controls.Add(Me.txtfoto)
        Me.Controls.Add(Me.cmbrole)
        Me.Controls.Add(Me.cmbjabatan)
        Me.Controls.Add(Me.cmbstatus)
        Me.Controls.Add(Me.btsimpan)
        Me.Controls.Add(Me.btcari)
        Me.Controls.Add(Me.btedit)
        Me.Controls.Add(Me.btclear)
        Me.Controls.Add(Me.btdelete)
        Me.Controls.Add(Me.btn_fotopengurus)
        Me.Controls.Add(Me.btprint)
        Me.Controls.Add(Me.btn_keluar)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.DataGridView1)
        Me.Text = "Data Pengurus"
        Me.ResumeLayout(False)
        Me.PerformLayout()
        AddHandler Me.DataGridView1.CellClick, AddressOf tb1_pengurus_CellClick
        AddHandler Me.DataGridView1.DataError, AddressOf DataGridView1_DataError
        AddHandler Me.cmbrole.SelectedIndexChanged, AddressOf cmbrole_SelectedIndexChanged
        AddHandler Me.PrintDocument1.PrintPage, AddressOf PrintDocument1_PrintPage
        AddHandler Me.btsimpan.Click, AddressOf btsimpan_Click
        AddHandler Me.btcari.Click, AddressOf btcari_Click
        AddHandler Me.btedit.Click, AddressOf btedit_Click
        AddHandler Me.btclear.Click, AddressOf btclear_Click
        AddHandler Me.btdelete.Click, AddressOf btdelete_Click
        AddHandler Me.btn_fotopengurus.Click, AddressOf btn_fotopengurus_Click
        AddHandler Me.btprint.Click, AddressOf btprint_Click
        AddHandler Me.btn_keluar.Click, AddressOf btn_keluar_Click
    End Sub

    Friend WithEvents txtid As System.Windows.Forms.TextBox
    Friend WithEvents txtnama As System.Windows.Forms.TextBox
    Friend WithEvents txtpassword As System.Windows.Forms.TextBox
    Friend WithEvents txtnohp As System.Windows.Forms.TextBox
    Friend WithEvents txtalamat As System.Windows.Forms.TextBox
    Friend WithEvents txtemail As System.Windows.Forms.TextBox
    Friend WithEvents txtfoto As System.Windows.Forms.TextBox
    Friend WithEvents cmbrole As System.Windows.Forms.ComboBox
    Friend WithEvents cmbjabatan As System.Windows.Forms.ComboBox
    Friend WithEvents cmbstatus As System.Windows.Forms.ComboBox
    Friend WithEvents btsimpan As System.Windows.Forms.Button
    Friend WithEvents btcari As System.Windows.Forms.Button
    Friend WithEvents btedit As System.Windows.Forms.Button
    Friend WithEvents btclear As System.Windows.Forms.Button
    Friend WithEvents btdelete As System.Windows.Forms.Button
    Friend WithEvents btn_fotopengurus As System.Windows.Forms.Button
    Friend WithEvents btprint As System.Windows.Forms.Button
    Friend WithEvents btn_keluar As System.Windows.Forms.Button
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
End Class

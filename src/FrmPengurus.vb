Imports System.Data.SqlClient
Imports System.IO


Public Class FrmPengurus : Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Path read by the save handler. With VB string comparison, a value of Nothing compares equal
    ''' to "", so the file is read only after a path has been assigned. ClearInput resets it to "".
    ''' </summary>
    Dim imagePath As String
    ''' <summary>
    ''' Shared connection. Koneksi replaces it with a new one on every call. Search, edit, delete
    ''' and tampildata each close it in their Finally blocks. GenerateNextPID reuses it, and the
    ''' save handler overwrites it with its own connection.
    ''' </summary>
    Dim conn As SqlConnection
    Dim cmd As SqlCommand
    ''' <summary>
    ''' Adapter and DataSet that tampildata refills on each call. The grid is built from them by
    ''' hand, not bound to them.
    ''' </summary>
    Dim tabel As SqlDataAdapter
    Dim data As DataSet
    Dim dr As SqlDataReader
    Dim record As New BindingSource
    Dim newID As Integer
    Dim bmp As Bitmap
    ''' <summary>
    ''' Index of the first grid row the next PrintPage call draws. btprint_Click resets it to 0, and
    ''' PrintPage moves it forward when a page runs out of room.
    ''' </summary>
    Dim nextPrintRow As Integer
    Dim garis As New Label
    Private ReadOnly _logger As Object
    Private ReadOnly Guard As Object

    ''' <summary>
    ''' InitializeComponent has to run first because every later call touches controls. The grid is
    ''' loaded, both fixed combos are filled, and then the next tbuser id is shown in txtid.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        tampildata()
        IsiComboJabatan()
        Sc()
        GenerateNextID()
    End Sub

    ''' <summary>
    ''' The setter is private, so code outside the class can only read this value. SetNameAndPrice
    ''' writes the backing field directly.
    ''' </summary>
    Public Property Name As String
        Get
            Return _Name
        End Get
        Private Set(value As String)
            _Name = value
        End Set
    End Property
    Private _Name As String

    Public Property Description As String
        Get
            Return _Description
        End Get
        Private Set(value As String)
            _Description = value
        End Set
    End Property
    Private _Description As String

    Public Property Price As Decimal
        Get
            Return _Price
        End Get
        Private Set(value As Decimal)
            _Price = value
        End Set
    End Property
    Private _Price As Decimal

    Public Property PictureUri As String
        Get
            Return _PictureUri
        End Get
        Private Set(value As String)
            _PictureUri = value
        End Set
    End Property
    Private _PictureUri As String

    Public Property CatalogTypeId As Integer
        Get
            Return _CatalogTypeId
        End Get
        Private Set(value As Integer)
            _CatalogTypeId = value
        End Set
    End Property
    Private _CatalogTypeId As Integer

    Public Property CatalogType As Object
        Get
            Return _CatalogType
        End Get
        Private Set(value As Object)
            _CatalogType = value
        End Set
    End Property
    Private _CatalogType As Object

    Public Property CatalogBrandId As Integer
        Get
            Return _CatalogBrandId
        End Get
        Private Set(value As Integer)
            _CatalogBrandId = value
        End Set
    End Property
    Private _CatalogBrandId As Integer

    Public Property CatalogBrand As Object
        Get
            Return _CatalogBrand
        End Get
        Private Set(value As Object)
            _CatalogBrand = value
        End Set
    End Property
    Private _CatalogBrand As Object

    ''' <summary>
    ''' Writes both backing fields without checks, so any string (including Nothing) and any Decimal
    ''' (including negative values) are stored as given.
    ''' </summary>
    Public Sub SetNameAndPrice(newName As String, newPrice As Decimal)
        _Name = newName
        _Price = newPrice
    End Sub


    ''' <summary>
    ''' Clearing first keeps repeated calls from adding the three positions twice. The combo starts
    ''' disabled, and cmbrole_SelectedIndexChanged enables it for every role except "Admin".
    ''' </summary>
    Private Sub IsiComboJabatan()
        cmbjabatan.Items.Clear()
        cmbjabatan.Items.Add("Sekretaris")
        cmbjabatan.Items.Add("Bendahara")
        cmbjabatan.Items.Add("Donatur")
        cmbjabatan.Enabled = False
    End Sub

    Private Sub btkeluar_Click(sender As Object, e As EventArgs)
        Dim f1 As Object = Nothing
        f1.Show()
        Me.Hide()
    End Sub

    Private Sub btc_donatur_Click(sender As Object, e As EventArgs)
        Dim f2 As Object = Nothing
        f2.Show()
        Me.Hide()
    End Sub

    Private Sub btc_ptgzakat_Click(sender As Object, e As EventArgs)
        Dim f3 As Object = Nothing
        f3.Show()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Clearing first keeps a second call from duplicating the two status values.
    ''' </summary>
    Private Sub Sc()
        cmbstatus.Items.Clear()
        cmbstatus.Items.Add("Aktif")
        cmbstatus.Items.Add("Tidak Aktif")
    End Sub

    ''' <summary>
    ''' A fresh connection is always Closed, so Open runs on every successful call. If opening
    ''' fails, only a message is shown and conn is left unopened. The caller's next command then
    ''' throws inside the caller's own Try and is reported there.
    ''' </summary>
    Public Sub Koneksi()
        Try
            conn = New SqlConnection(My.Settings.ConnectionString)
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
        Catch ex As Exception
            MessageBox.Show("Koneksi Gagal: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike ClearInput, this leaves PictureBox2, imagePath and the enabled state of cmbjabatan
    ''' untouched. A SelectedIndex of -1 leaves a combo with no selection.
    ''' </summary>
    Sub ClearDataPengurus()
        txtid.Text = ""                 ' Mengosongkan textbox ID
        txtnama.Text = ""               ' Mengosongkan textbox Nama
        txtnohp.Text = ""               ' Mengosongkan textbox No HP
        txtpassword.Text = ""           ' Mengosongkan textbox Password
        txtalamat.Text = ""             ' Mengosongkan textbox Alamat
        txtemail.Text = ""              ' Mengosongkan textbox Email
        txtfoto.Text = ""               ' Mengosongkan textbox Foto (mengosongkan path gambar)

        ' Mengosongkan ComboBox
        cmbjabatan.SelectedIndex = -1   ' Mengosongkan pilihan combobox jabatan
        cmbrole.SelectedIndex = -1      ' Mengosongkan pilihan combobox role
        cmbstatus.SelectedIndex = -1    ' Mengosongkan pilihan combobox status
    End Sub

    ''' <summary>
    ''' The local conn and cmd hide the fields of the same names, so the shared connection is never
    ''' opened or closed here. The id shown is only a preview, because the save handler takes the
    ''' real id from OUTPUT INSERTED.id_user.
    ''' </summary>
    Private Sub GenerateNextID()
        Dim conn As New SqlConnection(My.Settings.ConnectionString)
        Try
            conn.Open()
            ' ISNULL turns the NULL that MAX returns on an empty table into 0. Existing ids 1, 2
            ' and 5 give 5 + 1 = 6, and an empty table gives 0 + 1 = 1.
            Dim query As String = "SELECT ISNULL(MAX(id_user), 0) + 1 FROM tbuser"
            Dim cmd As New SqlCommand(query, conn)
            Dim dr As SqlDataReader = cmd.ExecuteReader()
            ' An aggregate without GROUP BY always yields one row, so Read succeeds whenever the
            ' query runs.
            If dr.Read() Then
                txtid.Text = dr(0).ToString()
            End If
            ' Disabled so the previewed id can't be typed over.
            txtid.Enabled = False
        Catch ex As Exception
            MessageBox.Show("Gagal mengambil ID: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on success and failure. Closing the connection also ends the open reader.
            conn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Returns MAX(id_user) + 1 from tbpengurus, not from tbuser. If the query fails, nextID keeps
    ''' its starting value, so the function returns 0 after showing the message. The shared
    ''' connection is created only when it is still Nothing, and it is closed again in Finally.
    ''' </summary>
    Public Function GenerateNextPID() As Integer
        Dim nextID As Integer = 0
        If conn Is Nothing Then
            conn = New SqlConnection(My.Settings.ConnectionString)
        End If
        Try
            If conn.State = ConnectionState.Closed Then
                conn.Open()
            End If
            Dim query As String = "SELECT ISNULL(MAX(id_user), 0) + 1 FROM tbpengurus" ' Tambahkan +1
            Dim cmd As New SqlCommand(query, conn)
            ' ExecuteScalar returns the first column of the single aggregate row, and
            ' Convert.ToInt32 turns it into an Integer.
            nextID = Convert.ToInt32(cmd.ExecuteScalar())
        Catch ex As Exception
            MessageBox.Show("Error saat mengambil ID: " & ex.Message)
        Finally
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try

        Return nextID
    End Function


    ''' <summary>
    ''' The picked image goes into PictureBox2, and that image, not txtfoto, is what the save and
    ''' edit handlers encode into the foto column. Image.FromFile keeps the file open for as long as
    ''' the image lives.
    ''' </summary>
    Private Sub btn_fotopengurus_Click(sender As Object, e As EventArgs)
        Dim ofd As New OpenFileDialog()
        ofd.Filter = "Image Files|*.jpg;*.jpeg;*.png;*.bmp;*.gif"
        If ofd.ShowDialog() = DialogResult.OK Then
            txtfoto.Text = ofd.FileName
            PictureBox2.Image = Image.FromFile(ofd.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid by hand: it fills the DataSet, recreates nine fixed columns and adds one
    ''' grid row per table row. The save and delete handlers call it again to show changes.
    ''' SqlDataAdapter.Fill opens a closed connection itself, and Finally closes conn afterwards.
    ''' </summary>
    Public Sub tampildata()
        Koneksi() ' Pastikan koneksi sudah dibuka

        Try

            ' Query untuk menampilkan data dari tabel pengurus
            tabel = New SqlDataAdapter("SELECT * FROM tbpengurus", conn)
            data = New DataSet()
            tabel.Fill(data, "tbpengurus")

            ' Menghapus kolom lama di DataGridView untuk memastikan tidak ada duplikasi
            DataGridView1.Columns.Clear()
            DataGridView1.Rows.Clear()

            ' Menambahkan kolom-kolom ke DataGridView
            DataGridView1.Columns.Add("username", "Username")
            DataGridView1.Columns.Add("alamat", "Alamat")
            DataGridView1.Columns.Add("email", "Email")
            DataGridView1.Columns.Add("nohp", "No HP")
            DataGridView1.Columns.Add("role", "Role")
            DataGridView1.Columns.Add("jabatan", "Jabatan")
            DataGridView1.Columns.Add("status", "Status")
            DataGridView1.Columns.Add("password", "Password")
            ' The Zoom layout scales each photo to fit its cell and keeps the aspect ratio.
            Dim imgColumn As New DataGridViewImageColumn()
            imgColumn.Name = "foto"
            imgColumn.HeaderText = "Foto"
            imgColumn.ImageLayout = DataGridViewImageCellLayout.Zoom
            DataGridView1.Columns.Add(imgColumn)

            ' Menambahkan data per baris
            For Each row As DataRow In data.Tables("tbpengurus").Rows
                Dim img As Image = Nothing

                ' Pastikan kalau ada gambar, kita konversi menjadi Image object
                If Not IsDBNull(row("foto")) AndAlso row("foto") IsNot Nothing Then
                    Try
                        ' Ubah byte array menjadi Image
                        Dim imageBytes As Byte() = DirectCast(row("foto"), Byte())
                        Using ms As MemoryStream = New MemoryStream(imageBytes)
                            ' A copy, as an image read from a stream needs the stream for as long as it lives.
                            img = New Bitmap(Image.FromStream(ms))
                        End Using
                    Catch ex As Exception
                        img = Nothing
                    End Try
                End If

                ' Menambahkan data lainnya ke DataGridView dan kolom gambar
                DataGridView1.Rows.Add(row("username").ToString(),
                                   row("alamat").ToString(),
                                   row("email").ToString(),
                                   row("nohp").ToString(),
                                   row("role").ToString(),
                                   row("jabatan").ToString(),
                                   row("status").ToString(),
                                   "••••••",
                                   img) ' Menambahkan gambar ke kolom
            Next
        Catch ex As Exception
            MessageBox.Show("Gagal load data: " & ex.Message)
        Finally
            conn.Close() ' Pastikan koneksi tetap tertutup setelah penggunaan selesai
        End Try
    End Sub


    ''' <summary>
    ''' Validation runs in the order written. The first rule that fails shows a warning and exits
    ''' before anything is written. Only after every check passes are the rows inserted in one
    ''' transaction, and the grid is reloaded whether the save succeeds or fails.
    ''' </summary>
    Private Sub btsimpan_Click(sender As Object, e As EventArgs)

        ' Membatasi panjang input
        txtnama.MaxLength = 10
        txtpassword.MaxLength = 7
        txtnohp.MaxLength = 10
        txtemail.MaxLength = 20

        ' ==== VALIDASI INPUT ====

        ' Username minimal 3 karakter
        If txtnama.Text.Length < 3 Then
            MessageBox.Show("Username minimal 3 karakter!", "Peringatan", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Password minimal 3 karakter
        If txtpassword.Text.Length < 3 Then
            MessageBox.Show("Password minimal 3 karakter!", "Peringatan", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Nomor HP maksimal 10 karakter
        If txtnohp.Text.Length > 10 Then
            MessageBox.Show("No HP maksimal 10 digit!", "Peringatan", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Email harus menggunakan @gmail.com
        If Not txtemail.Text.EndsWith("@gmail.com") Then
            MessageBox.Show("Email harus menggunakan @gmail.com", "Peringatan", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Pastikan semua field terisi
        If txtnama.Text = "" Or txtpassword.Text = "" Or txtalamat.Text = "" Or
       txtemail.Text = "" Or txtnohp.Text = "" Or cmbrole.Text = "" Or cmbstatus.Text = "" Then
            MessageBox.Show("Semua data harus diisi!", "Peringatan", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Jika role bukan Admin, jabatan wajib diisi
        If cmbrole.Text <> "Admin" AndAlso cmbjabatan.Text = "" Then
            MessageBox.Show("Jabatan harus diisi jika bukan Admin!", "Peringatan", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Password minimal 3 karakter
        If txtpassword.Text.Length < 3 Then
            MessageBox.Show("Password minimal 3 karakter.", "Peringatan", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Validasi format email
        Try
            Dim validEmail = New Net.Mail.MailAddress(txtemail.Text)
        Catch ex As FormatException
            MessageBox.Show("Email tidak valid!", "Peringatan", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try

        ' Validasi telepon hanya angka
        If Not IsNumeric(txtnohp.Text) Then
            MessageBox.Show("No HP harus angka!", "Peringatan", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' ==== PROSES SIMPAN DATA ====

        Dim newIDPengurus As Integer = GenerateNextPID()
        Dim selectedRole As String = cmbrole.Text
        ' Admins are stored with "-" as their position. The same value later decides whether a
        ' tbdonatur row is added.
        Dim selectedJabatan As String = If(cmbrole.Text = "Admin", "-", cmbjabatan.Text)
        Dim imageBytes As Byte() = Nothing

        If imagePath <> "" Then
            imageBytes = File.ReadAllBytes(imagePath)
        End If

        ' All three inserts share one transaction. If any of them throws, nothing is committed,
        ' and closing the connection in Catch discards the uncommitted work, so no partial user or
        ' board-member row remains.
        Try
            conn = New SqlConnection(My.Settings.ConnectionString)
            conn.Open()

            ' Every command below has to be created with trans. SqlClient rejects a command on a
            ' connection with a pending local transaction unless the command is enlisted in it.
            Dim trans As SqlTransaction = conn.BeginTransaction()

            Dim newIdUser As Integer ' Tempat menyimpan ID yang dihasilkan

            ' Insert ke tbuser
            Dim queryUser As String = "INSERT INTO tbuser (username, alamat, email, nohp, role, password) OUTPUT INSERTED.id_user VALUES (@username, @alamat, @email, @nohp, @role, @password)"
            Using cmdUser As New SqlCommand(queryUser, conn, trans)
                cmdUser.Parameters.AddWithValue("@username", txtnama.Text)
                cmdUser.Parameters.AddWithValue("@alamat", txtalamat.Text)
                cmdUser.Parameters.AddWithValue("@email", txtemail.Text)
                cmdUser.Parameters.AddWithValue("@nohp", txtnohp.Text)
                ' Requires a role picked from the list. If the combo has text but no selected
                ' item, SelectedItem is Nothing, the call throws, and control goes to Catch with
                ' nothing committed.
                cmdUser.Parameters.AddWithValue("@role", cmbrole.SelectedItem.ToString())
                cmdUser.Parameters.AddWithValue("@password", txtpassword.Text)

                ' Mengambil ID yang dihasilkan
                newIdUser = Convert.ToInt32(cmdUser.ExecuteScalar())
            End Using

            ' Insert ke tbpengurus dengan id_user yang diambil dari tbuser
            Dim queryPengurus As String = "INSERT INTO tbpengurus (id_user, username, alamat, email, nohp, role, jabatan, status, password, foto) 
            VALUES (@id_user, @username, @alamat, @email, @nohp, @role, @jabatan, @status, @password, @foto)"
            Using cmdPengurus As New SqlCommand(queryPengurus, conn, trans)
                cmdPengurus.Parameters.AddWithValue("@id_user", newIdUser) ' Menggunakan ID yang didapat dari tbuser
                cmdPengurus.Parameters.AddWithValue("@username", txtnama.Text)
                cmdPengurus.Parameters.AddWithValue("@alamat", txtalamat.Text)
                cmdPengurus.Parameters.AddWithValue("@email", txtemail.Text)
                cmdPengurus.Parameters.AddWithValue("@nohp", txtnohp.Text)
                cmdPengurus.Parameters.AddWithValue("@role", cmbrole.SelectedItem.ToString())

                ' Simpan jabatan ("-" untuk Admin)
                cmdPengurus.Parameters.AddWithValue("@jabatan", selectedJabatan)

                cmdPengurus.Parameters.AddWithValue("@status", cmbstatus.Text)

                ' Menambahkan password
                cmdPengurus.Parameters.AddWithValue("@password", txtpassword.Text)

                ' ==== Handle Foto ====
                If PictureBox2.Image IsNot Nothing Then
                    Using ms As New MemoryStream()
                        PictureBox2.Image.Save(ms, Drawing.Imaging.ImageFormat.Jpeg)
                        cmdPengurus.Parameters.AddWithValue("@foto", ms.ToArray())
                    End Using
                Else
                    cmdPengurus.Parameters.AddWithValue("@foto", DBNull.Value)
                End If

                cmdPengurus.ExecuteNonQuery()
            End Using

            ' ==== Insert ke tbdonatur hanya jika jabatan adalah Donatur ====
            If selectedJabatan.ToLower() = "donatur" Then
                Dim queryDonatur As String = "INSERT INTO tbdonatur (username) VALUES (@username)"
                Using cmdDonatur As New SqlCommand(queryDonatur, conn, trans)
                    cmdDonatur.Parameters.AddWithValue("@username", txtnama.Text)
                    cmdDonatur.ExecuteNonQuery()
                End Using
            End If

            trans.Commit()
            MessageBox.Show("Data berhasil disimpan!")

        Catch ex As Exception
            ' Closing a connection that still has an uncommitted transaction rolls that
            ' transaction back.
            If conn IsNot Nothing Then conn.Close()
            MessageBox.Show("Gagal menyimpan data: " & ex.Message)
        Finally
            If conn IsNot Nothing AndAlso conn.State = ConnectionState.Open Then conn.Close()
            ' Runs after both success and failure. tampildata calls Koneksi, which replaces conn
            ' again.
            tampildata()
        End Try
    End Sub
    ''' <summary>
    ''' Compared with ClearDataPengurus, this also drops the picture and imagePath and disables
    ''' cmbjabatan. It leaves txtid, cmbstatus and txtfoto as they are.
    ''' </summary>
    Private Sub ClearInput()
        txtnama.Clear()
        txtpassword.Clear()
        txtalamat.Clear()
        txtemail.Clear()
        txtnohp.Clear()
        cmbrole.SelectedIndex = -1
        cmbjabatan.SelectedIndex = -1
        cmbjabatan.Enabled = False
        PictureBox2.Image = Nothing
        imagePath = ""
    End Sub

    ''' <summary>
    ''' Only a Yes answer closes this form. No leaves everything as it was.
    ''' </summary>
    Private Sub btn_keluar_Click(sender As Object, e As EventArgs)
        Dim result As DialogResult = MessageBox.Show("Apakah Anda yakin ingin logout?", "Konfirmasi Logout", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            Dim Login As New Form()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Clearing the position when the role becomes Admin keeps a stale choice out of the form. The
    ''' save handler then stores "-" for Admins.
    ''' </summary>
    Private Sub cmbrole_SelectedIndexChanged(sender As Object, e As EventArgs)
        If cmbrole.Text = "Admin" Then
            cmbjabatan.Enabled = False
            cmbjabatan.SelectedIndex = -1
        Else
            cmbjabatan.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Row index -1 is the header row. Only the photo is copied to PictureBox2, and the text fields
    ''' are not filled from the clicked row. A cell without an image holds Nothing,
    ''' IsDBNull(Nothing) is False, and DirectCast(Nothing, Image) gives Nothing, so the picture box
    ''' is cleared in that case too.
    ''' </summary>
    Private Sub tb1_pengurus_CellClick(sender As Object, e As DataGridViewCellEventArgs)
        ' Pastikan tidak klik header
        If e.RowIndex >= 0 Then
            Dim row As DataGridViewRow = DataGridView1.Rows(e.RowIndex)

            ' Menampilkan gambar dari kolom "foto"
            If Not IsDBNull(row.Cells("foto").Value) Then
                ' The picture box and the grid cell now share the same Image instance.
                PictureBox2.Image = DirectCast(row.Cells("foto").Value, Image)
            Else
                PictureBox2.Image = Nothing
            End If


        End If
    End Sub


    ''' <summary>
    ''' Setting ThrowException to False swallows cell errors, so the grid neither rethrows them nor
    ''' shows its default error dialog.
    ''' </summary>
    Private Sub DataGridView1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs)
        e.ThrowException = False
    End Sub
    ''' <summary>
    ''' The grid is temporarily made tall enough for every row and drawn into bmp, then restored.
    ''' With 12 rows and a template height of 22, the grid becomes 264 pixels high for the snapshot.
    ''' </summary>
    Private Sub btprint_Click(sender As Object, e As EventArgs)
        ' Ensure the DataGridView has enough height for all rows
        Dim temp As Integer = DataGridView1.Height
        DataGridView1.Height = DataGridView1.RowCount * DataGridView1.RowTemplate.Height

        ' Create a new bitmap with the full size of the DataGridView
        bmp = New Bitmap(DataGridView1.Width, DataGridView1.Height)

        ' Draw the DataGridView's content to the bitmap
        DataGridView1.DrawToBitmap(bmp, New System.Drawing.Rectangle(0, 0, DataGridView1.Width, DataGridView1.Height))

        ' Revert the height back to its original value
        DataGridView1.Height = temp
        ' Reset before Print so a new job starts at the first row. Print raises PrintPage once per
        ' page for as long as HasMorePages is True.
        nextPrintRow = 0
        PrintDocument1.Print()
    End Sub

    ''' <summary>
    ''' Each page repeats the title, rule, timestamp and header row, then draws rows from
    ''' nextPrintRow until the next row would cross footerY. In that case it stores the row index,
    ''' asks for another page and returns. The total line and signature block are therefore drawn
    ''' only on the page where the rows run out.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        ' Setup Font dan Graphic
        Dim titleFont As New Font("Times New Roman", 23, FontStyle.Bold)
        Dim tableFont As New Font("Arial", 10, FontStyle.Regular)
        Dim headerFont As New Font("Arial", 8, FontStyle.Regular)
        Dim brush As New SolidBrush(Color.Black)

        ' Tinggi dan lebar standar
        Dim rowHeight As Integer = 55
        Dim startX As Integer = 50
        Dim startY As Integer = 50
        Dim format As New StringFormat With {
        .Alignment = StringAlignment.Near,
        .LineAlignment = StringAlignment.Center
    }

        Dim fontBold As New Font("Arial", 11, FontStyle.Bold)
        Dim fontRegular As New Font("Arial", 11)
        Dim kotaPenandatanganan As String = "Bekasi"
        ' The id-ID culture gives Indonesian month names in the signature date. The timestamp near
        ' the title uses the current culture.
        Dim tanggalCetak As String = DateTime.Now.ToString("dd MMMM yyyy", System.Globalization.CultureInfo.CreateSpecificCulture("id-ID"))

        ' Posisi bagian bawah halaman (footer)
        Dim footerY As Integer = e.MarginBounds.Bottom - 130
        Dim footerX As Integer = e.PageBounds.Right - 300

        Dim centerAlign As New StringFormat()
        centerAlign.Alignment = StringAlignment.Center
        Dim tengahHalaman As Single = e.PageBounds.Width / 2

        e.Graphics.DrawString("REPORT DATA PENGURUS ZAKAT", titleFont, brush, startX + 58, startY)
        startY += 65

        ' Draw a line under the title
        e.Graphics.DrawLine(Pens.Black, startX, startY, e.MarginBounds.Right, startY)
        startY += 40

        ' Print the date
        e.Graphics.DrawString("Tanggal Cetak: " & Now.ToString("dd MMMM yyyy HH:mm:ss"), tableFont, brush, startX, startY)
        startY += 45

        ' Header Table
        Dim headers() As String = {"ID", "Pengurus", "Alamat", "Jabatan", "Password", "No HP", "Status", "Email", "Role", "Foto"}
        Dim colWidths() As Integer = {40, 80, 100, 65, 60, 70, 55, 110, 60, 60}
        Dim x As Integer = startX

        ' Gambarkan header dengan garis pemisah dan latar belakang
        For i As Integer = 0 To headers.Length - 1
            e.Graphics.FillRectangle(Brushes.LightGray, x, startY, colWidths(i), rowHeight) ' background header
            e.Graphics.DrawRectangle(Pens.Black, x, startY, colWidths(i), rowHeight)        ' border
            e.Graphics.DrawString(headers(i), headerFont, brush, New RectangleF(x, startY, colWidths(i), rowHeight), format)
            x += colWidths(i)
        Next
        startY += rowHeight

        ' Isi data
        For Each row As DataGridViewRow In DataGridView1.Rows
            ' Skips the grid's new-row placeholder and any rows already printed on earlier pages.
            If row.IsNewRow OrElse row.Index < nextPrintRow Then Continue For

            ' Baris yang tidak muat di atas footer dicetak di halaman berikutnya
            If startY + rowHeight > footerY Then
                nextPrintRow = row.Index
                e.HasMorePages = True
                Return
            End If

            x = startX

            ' ID
            e.Graphics.DrawRectangle(Pens.Black, x, startY, colWidths(0), rowHeight) ' Garis untuk setiap sel
            ' The ID column shows the row's position plus one, not a database id.
            e.Graphics.DrawString((row.Index + 1).ToString(), headerFont, brush, New RectangleF(x, startY, colWidths(0), rowHeight), format)
            x += colWidths(0)

            ' Username
            e.Graphics.DrawRectangle(Pens.Black, x, startY, colWidths(1), rowHeight) ' Garis untuk setiap sel
            ' The ?. operator gives Nothing for an empty cell instead of throwing, and the cell is
            ' left blank.
            e.Graphics.DrawString(row.Cells("username").Value?.ToString(), headerFont, brush, New RectangleF(x, startY, colWidths(1), rowHeight), format)
            x += colWidths(1)

            ' Alamat
            e.Graphics.DrawRectangle(Pens.Black, x, startY, colWidths(2), rowHeight) ' Garis untuk setiap sel
            e.Graphics.DrawString(row.Cells("alamat").Value?.ToString(), headerFont, brush, New RectangleF(x, startY, colWidths(2), rowHeight), format)
            x += colWidths(2)

            ' Jabatan
            e.Graphics.DrawRectangle(Pens.Black, x, startY, colWidths(3), rowHeight) ' Garis untuk setiap sel
            e.Graphics.DrawString(row.Cells("jabatan").Value?.ToString(), headerFont, brush, New RectangleF(x, startY, colWidths(3), rowHeight), format)
            x += colWidths(3)

            ' Password (disembunyikan)
            e.Graphics.DrawRectangle(Pens.Black, x, startY, colWidths(4), rowHeight) ' Garis untuk setiap sel
            e.Graphics.DrawString("••••••", headerFont, brush, New RectangleF(x, startY, colWidths(4), rowHeight), format)
            x += colWidths(4)

            ' No HP
            e.Graphics.DrawRectangle(Pens.Black, x, startY, colWidths(5), rowHeight) ' Garis untuk setiap sel
            e.Graphics.DrawString(row.Cells("nohp").Value?.ToString(), headerFont, brush, New RectangleF(x, startY, colWidths(5), rowHeight), format)
            x += colWidths(5)

            ' Status
            e.Graphics.DrawRectangle(Pens.Black, x, startY, colWidths(6), rowHeight) ' Garis untuk setiap sel
            e.Graphics.DrawString(row.Cells("status").Value?.ToString(), headerFont, brush, New RectangleF(x, startY, colWidths(6), rowHeight), format)
            x += colWidths(6)

            ' Email
            e.Graphics.DrawRectangle(Pens.Black, x, startY, colWidths(7), rowHeight) ' Garis untuk setiap sel
            e.Graphics.DrawString(row.Cells("email").Value?.ToString(), headerFont, brush, New RectangleF(x, startY, colWidths(7), rowHeight), format)
            x += colWidths(7)

            ' Role
            e.Graphics.DrawRectangle(Pens.Black, x, startY, colWidths(8), rowHeight) ' Garis untuk setiap sel
            e.Graphics.DrawString(row.Cells("role").Value?.ToString(), headerFont, brush, New RectangleF(x, startY, colWidths(8), rowHeight), format)
            x += colWidths(8)

            ' Foto
            e.Graphics.DrawRectangle(Pens.Black, x, startY, colWidths(9), rowHeight) ' Garis untuk setiap sel
            ' TryCast returns Nothing for a cell without an Image, so that cell is drawn as an
            ' empty box. A present photo is scaled to 40 by 40.
            Dim img As Image = TryCast(row.Cells("foto").Value, Image)
            If img IsNot Nothing Then
                e.Graphics.DrawImage(img, New Rectangle(x + 5, startY + 5, 40, 40))
            End If
            x += colWidths(9)

            ' Pindah ke baris berikutnya
            startY += rowHeight
        Next

        ' Footer
        startY += 20
        ' Subtracting one leaves out the new-row placeholder, which the loop also skips through
        ' IsNewRow.
        e.Graphics.DrawString("Total Data: " & (DataGridView1.Rows.Count - 1).ToString(), tableFont, Brushes.Black, startX, startY)

        ' Tampilkan tanggal dan kota saat ini
        e.Graphics.DrawString("Mengetahui", fontBold, Brushes.Black, footerX, footerY)
        footerY += 35
        e.Graphics.DrawString($"{kotaPenandatanganan}, {tanggalCetak}", fontRegular, Brushes.Black, footerX, footerY)

        ' Tampilkan jabatan dan nama ketua
        footerY += 20
        e.Graphics.DrawString("Ketua Pengurus Zakat", fontRegular, Brushes.Black, footerX, footerY)

        footerY += 80
        e.Graphics.DrawString("............................................", fontRegular, Brushes.Black, footerX, footerY)

        footerY += 15
        e.Graphics.DrawString("   (Budi Santoso)", fontRegular, Brushes.Black, footerX + 28, footerY)
    End Sub

    ''' <summary>
    ''' InputBox returns "" when cancelled, so Cancel and empty input both exit before connecting.
    ''' The search is an exact match on username, and only the first matching row fills the form.
    ''' </summary>
    Private Sub btcari_Click(sender As Object, e As EventArgs)
        Dim cariNama As String = InputBox("Masukkan Nama Pengurus")
        If cariNama = "" Then Exit Sub

        Koneksi()

        Try

            ' Query untuk mencari data berdasarkan username
            Dim query As String = "SELECT * FROM tbpengurus WHERE username = @username"
            cmd = New SqlCommand(query, conn)
            cmd.Parameters.AddWithValue("@username", cariNama)
            dr = cmd.ExecuteReader()

            ' Jika data ditemukan, tampilkan di form
            If dr.Read() Then
                ' txtid now holds id_pengurus, which the edit handler uses in its WHERE clause.
                ' Searching is how an existing record gets selected for editing.
                txtid.Text = dr("id_pengurus").ToString()
                txtnama.Text = dr("username").ToString()
                txtpassword.Text = dr("password").ToString()
                txtalamat.Text = dr("alamat").ToString()
                cmbjabatan.Text = dr("jabatan").ToString()
                cmbstatus.Text = dr("status").ToString()
                cmbrole.Text = dr("role").ToString()       ' Menampilkan role
                txtnohp.Text = dr("nohp").ToString()       ' Menampilkan nomor HP
                txtemail.Text = dr("email").ToString()     ' Menampilkan email
                txtfoto.Text = ""                          ' Foto disimpan sebagai gambar, bukan path
                ' The MemoryStream is not disposed, so the decoded image can keep reading from it
                ' for as long as the image lives.
                PictureBox2.Image = If(IsDBNull(dr("foto")), Nothing, Image.FromStream(New MemoryStream(DirectCast(dr("foto"), Byte()))))       ' Menampilkan foto
            Else
                MessageBox.Show("Data tidak ditemukan!", "Informasi", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            MessageBox.Show("Error saat mencari data: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The reader is closed before the connection. If ExecuteReader failed, dr still holds
            ' the value from an earlier search, or Nothing.
            If dr IsNot Nothing Then dr.Close()
            conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites every column of the row whose id_pengurus equals txtid with the form's current
    ''' values. The photo is re-encoded from PictureBox2, so an empty picture box stores NULL over
    ''' any existing photo.
    ''' </summary>
    Private Sub btedit_Click(sender As Object, e As EventArgs)
        Koneksi()

        Try
            Dim imageBytes() As Byte = Nothing

            ' Menyiapkan gambar (jika ada gambar yang dipilih pada PictureBox)
            If PictureBox2.Image IsNot Nothing Then
                ' Mengonversi gambar ke byte array
                Using ms As MemoryStream = New MemoryStream()
                    PictureBox2.Image.Save(ms, Imaging.ImageFormat.Jpeg)
                    imageBytes = ms.ToArray()
                End Using
            End If

            ' Query untuk mengupdate data berdasarkan id_pengurus
            Dim query As String = "UPDATE tbpengurus SET username = @username, alamat = @alamat, status = @status, jabatan = @jabatan, email = @email, foto = @foto, password = @password, nohp = @nohp, role = @role WHERE id_pengurus = @id_pengurus"
            cmd = New SqlCommand(query, conn)

            ' Which row is changed depends entirely on txtid, which btcari_Click fills from
            ' id_pengurus.
            cmd.Parameters.AddWithValue("@id_pengurus", txtid.Text)
            cmd.Parameters.AddWithValue("@username", txtnama.Text)
            cmd.Parameters.AddWithValue("@jabatan", cmbjabatan.Text)
            cmd.Parameters.AddWithValue("@status", cmbstatus.Text)     ' Menambahkan status
            cmd.Parameters.AddWithValue("@email", txtemail.Text)       ' Menambahkan email
            cmd.Parameters.AddWithValue("@alamat", txtalamat.Text)
            cmd.Parameters.AddWithValue("@password", txtpassword.Text) ' Menambahkan password
            cmd.Parameters.AddWithValue("@nohp", txtnohp.Text)         ' Menambahkan nomor HP
            cmd.Parameters.AddWithValue("@role", cmbrole.Text)

            ' Menambahkan gambar (jika ada)
            If imageBytes IsNot Nothing Then
                ' Declaring the parameter as SqlDbType.Image gives it a binary type whether it
                ' carries bytes or DBNull.
                cmd.Parameters.Add("@foto", SqlDbType.Image).Value = imageBytes
            Else
                cmd.Parameters.Add("@foto", SqlDbType.Image).Value = DBNull.Value
            End If

            Dim execute As Integer = cmd.ExecuteNonQuery()

            ' Zero affected rows means no row has that id, and it is reported as not found instead
            ' of success.
            If execute > 0 Then
                MessageBox.Show("Data berhasil diperbarui!", "Informasi", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ClearDataPengurus()
            Else
                MessageBox.Show("Data tidak ditemukan!", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show("Error saat mengedit data: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Clears the same fields as ClearDataPengurus and leaves PictureBox2 as it is. Focus then goes
    ''' back to the username box.
    ''' </summary>
    Private Sub btclear_Click(sender As Object, e As EventArgs)
        ' Kosongkan semua input
        txtid.Text = ""
        txtnama.Text = ""
        cmbjabatan.SelectedIndex = -1
        cmbstatus.SelectedIndex = -1
        txtemail.Text = ""
        txtalamat.Text = ""
        txtpassword.Text = ""      ' Mengosongkan password
        txtnohp.Text = ""          ' Mengosongkan nomor HP
        cmbrole.SelectedIndex = -1
        txtfoto.Text = ""          ' Mengosongkan path foto

        ' Fokuskan kembali ke input username
        txtnama.Focus()
    End Sub
    ''' <summary>
    ''' Deletes by username, not by id, so every row with that exact username is removed from both
    ''' tables. A name that matches nothing raises no error: the commit still runs and the success
    ''' message is shown.
    ''' </summary>
    Private Sub btdelete_Click(sender As Object, e As EventArgs)
        ' Validasi apakah ada input Nama pengguna yang ingin dihapus
        If String.IsNullOrEmpty(txtnama.Text) Then
            MessageBox.Show("Username harus diisi!", "Peringatan", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Koneksi
        Koneksi()

        ' Declared outside Try so Catch can reach it. It stays Nothing when BeginTransaction
        ' itself throws, for example after Koneksi failed to open, and then Rollback is skipped.
        Dim transaction As SqlTransaction = Nothing ' Transaction untuk memastikan kedua tabel dihapus
        Try
            ' Mulai transaksi
            transaction = conn.BeginTransaction()

            ' Hapus data pengurus berdasarkan username
            Dim queryPengurus As String = "DELETE FROM tbpengurus WHERE username = @username"
            Using cmdPengurus As New SqlCommand(queryPengurus, conn, transaction)
                cmdPengurus.Parameters.AddWithValue("@username", txtnama.Text)
                cmdPengurus.ExecuteNonQuery() ' Menghapus pengurus dari tabel tbpengurus
            End Using

            ' Hapus data user berdasarkan username
            Dim queryUser As String = "DELETE FROM tbuser WHERE username = @username"
            Using cmdUser As New SqlCommand(queryUser, conn, transaction)
                cmdUser.Parameters.AddWithValue("@username", txtnama.Text)
                cmdUser.ExecuteNonQuery() ' Menghapus user dari tabel tbuser
            End Using

            ' Commit transaksi jika kedua operasi berhasil
            transaction.Commit()
            MessageBox.Show("Data berhasil dihapus dari kedua tabel!", "Informasi", MessageBoxButtons.OK, MessageBoxIcon.Information)

            ClearDataPengurus()      ' Mengosongkan form setelah hapus
            tampildata()
        Catch ex As Exception
            ' Jika terjadi kesalahan, rollback transaksi
            If transaction IsNot Nothing Then
                ' Rollback undoes both deletes, so neither table loses a row when the second
                ' delete fails.
                transaction.Rollback()
            End If

            MessageBox.Show("Error saat menghapus data: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Checking State avoids calling Close on a connection that never opened.
            If conn.State = ConnectionState.Open Then
                conn.Close()
            End If
        End Try
    End Sub

    Public Function UpdateQuantities(basketId As Integer, quantities As Dictionary(Of String, Integer)) As Task
        Guard.Against.Null(quantities, "quantities")
        Dim basket As Object = New Object()
        Guard.Against.NullBasket(basketId, basket)
        Dim quantity As Integer
        ' The calls on basket and item are resolved late, at run time. A quantity applies when
        ' item.Id.ToString() equals a dictionary key exactly, so key "7" matches an item with Id
        ' 7. Items without a key keep their quantity.
        For Each item As Object In basket.Items
            If quantities.TryGetValue(item.Id.ToString(), quantity) Then
                If _logger IsNot Nothing Then _logger.LogInformation(String.Format("Updating quantity of item ID:{0} to {1}.", item.Id, quantity))
                item.SetNewQuantity(quantity)
            End If
        Next
        ' Runs after every update, so items whose new quantity leaves them empty are removed once.
        basket.RemoveEmptyItems()
        Return basket
    End Function

End Class

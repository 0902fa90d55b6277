Imports Jn63Krt

Public Class PengurusTests

    Private screen As FrmPengurus

    <SetUp>
    Public Sub Open()
        screen = New FrmPengurus()
        screen.Show()
    End Sub

    <TearDown>
    Public Sub Close()
        ' Disposes the form, then removes every row except admin's from all three tables, so each
        ' SetUp again sees admin alone and a next id of 2.
        screen.Dispose()
        For Each table In {"tbpengurus", "tbuser", "tbdonatur"}
            GetDatatable("DELETE FROM " & table & " WHERE username <> 'admin'")
        Next
    End Sub

    ''' <summary>
    ''' Clicks while Dialogs answers the raised message boxes from answers in order, and returns the
    ''' texts those boxes showed.
    ''' </summary>
    Private Function Click(button As Button, ParamArray answers() As Object) As List(Of String)
        Using dialogs As New Dialogs(answers)
            button.PerformClick()
            Return dialogs.Texts
        End Using
    End Function

    ''' <summary>
    ''' Fills every field with values that pass all the save checks, so each case in
    ''' EachWrongFieldShowsItsMessage breaks exactly one rule.
    ''' </summary>
    Private Sub FillMember()
        screen.txtnama.Text = "budi"
        screen.txtpassword.Text = "rahasia"
        screen.txtnohp.Text = "0812345678"
        screen.txtalamat.Text = "Jl. Mawar 2"
        screen.txtemail.Text = "budi@gmail.com"
        screen.cmbrole.SelectedItem = "User"
        screen.cmbstatus.SelectedItem = "Aktif"
        screen.cmbjabatan.SelectedItem = "Donatur"
    End Sub

    <Test>
    Public Sub OpensWithTheMembersPhotosChoicesAndNextId()
        Assert.AreEqual("admin", screen.DataGridView1.Rows(0).Cells("username").Value)
        ' The grid must not show the stored password value unchanged.
        Assert.AreNotEqual(Scalar("SELECT password FROM tbpengurus WHERE username = 'admin'"), screen.DataGridView1.Rows(0).Cells("password").Value)
        Assert.IsInstanceOf(Of Image)(screen.DataGridView1.Rows(0).Cells("foto").Value)
        CollectionAssert.AreEqual({"Sekretaris", "Bendahara", "Donatur"}, screen.cmbjabatan.Items)
        Assert.IsFalse(screen.cmbjabatan.Enabled)
        CollectionAssert.AreEqual({"Aktif", "Tidak Aktif"}, screen.cmbstatus.Items)
        CollectionAssert.AreEqual({"Admin", "User"}, screen.cmbrole.Items)
        ' With admin as the only member, the form offers 2 as the next id in a box the user cannot
        ' edit.
        Assert.AreEqual("2", screen.txtid.Text)
        Assert.IsFalse(screen.txtid.Enabled)
    End Sub

    <Test>
    Public Sub RoleAdminTurnsJabatanOff()
        screen.cmbrole.SelectedItem = "User"
        Assert.IsTrue(screen.cmbjabatan.Enabled)
        screen.cmbjabatan.SelectedItem = "Bendahara"
        ' Switching to Admin both disables jabatan and clears its choice, so the Bendahara picked
        ' just before is dropped.
        screen.cmbrole.SelectedItem = "Admin"
        Assert.IsFalse(screen.cmbjabatan.Enabled)
        Assert.AreEqual(-1, screen.cmbjabatan.SelectedIndex)
    End Sub

    <Test>
    Public Sub EachWrongFieldShowsItsMessage()
        ' Only one message may appear per case, so save must stop at its first failed check. The
        ' last case has 5 characters, so it passes the 10-digit limit and reaches the digits-only
        ' check.
        Dim cases As New List(Of Tuple(Of Action, String)) From {
            Tuple.Create(Of Action, String)(Sub() screen.txtnama.Text = "bu", "Username minimal 3 karakter!"),
            Tuple.Create(Of Action, String)(Sub() screen.txtpassword.Text = "ab", "Password minimal 3 karakter!"),
            Tuple.Create(Of Action, String)(Sub() screen.txtnohp.Text = "08123456789", "No HP maksimal 10 digit!"),
            Tuple.Create(Of Action, String)(Sub() screen.txtemail.Text = "budi@yahoo.com", "Email harus menggunakan @gmail.com"),
            Tuple.Create(Of Action, String)(Sub() screen.txtalamat.Text = "", "Semua data harus diisi!"),
            Tuple.Create(Of Action, String)(Sub() screen.cmbjabatan.SelectedIndex = -1, "Jabatan harus diisi jika bukan Admin!"),
            Tuple.Create(Of Action, String)(Sub() screen.txtnohp.Text = "08abc", "No HP harus angka!")}
        For Each wrong In cases
            FillMember()
            wrong.Item1.Invoke()
            CollectionAssert.AreEqual({wrong.Item2}, Click(screen.btsimpan), wrong.Item2)
        Next
        ' No refused save may leave a user row behind.
        Assert.AreEqual(0, Scalar("SELECT COUNT(*) FROM tbuser WHERE username = 'budi'"))
    End Sub

    <Test>
    Public Sub MemberIsSavedFoundEditedAndDeleted()
        FillMember()
        ' A photo in the box makes the saved row's foto not null.
        screen.PictureBox2.Image = New Bitmap(8, 8)
        CollectionAssert.AreEqual({"Data berhasil disimpan!"}, Click(screen.btsimpan))
        Dim idUser = Scalar("SELECT id_user FROM tbuser WHERE username = 'budi'")
        ' One save writes tbuser and tbpengurus with the same id_user, and for jabatan Donatur it
        ' also writes a tbdonatur row.
        Assert.AreEqual(idUser, Scalar("SELECT id_user FROM tbpengurus WHERE username = 'budi' AND jabatan = 'Donatur' AND foto IS NOT NULL"))
        Assert.AreEqual(1, Scalar("SELECT COUNT(*) FROM tbdonatur WHERE username = 'budi'"))
        Dim row = screen.DataGridView1.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells("username").Value = "budi")
        Assert.IsInstanceOf(Of Image)(row.Cells("foto").Value)

        ClearFields()
        ' Find first asks for a name, which the answer fills. An unknown name then brings the
        ' second message.
        CollectionAssert.AreEqual({"Masukkan Nama Pengurus", "Data tidak ditemukan!"}, Click(screen.btcari, "nobody"))
        Click(screen.btcari, "budi")
        ' A found member fills the form, including the id taken from tbpengurus.
        Assert.AreEqual(Scalar("SELECT id_pengurus FROM tbpengurus WHERE username = 'budi'").ToString(), screen.txtid.Text)
        Assert.AreEqual("Jl. Mawar 2", screen.txtalamat.Text)
        Assert.AreEqual("Donatur", screen.cmbjabatan.Text)

        screen.txtalamat.Text = "Jl. Melati 9"
        CollectionAssert.AreEqual({"Data berhasil diperbarui!"}, Click(screen.btedit))
        Assert.AreEqual("Jl. Melati 9", Scalar("SELECT alamat FROM tbpengurus WHERE username = 'budi'"))
        ' A successful edit empties the fields but keeps the three choice lists filled with 3, 2
        ' and 2 items.
        Assert.AreEqual("", screen.txtnama.Text)
        Assert.AreEqual({3, 2, 2}, {screen.cmbjabatan.Items.Count, screen.cmbrole.Items.Count, screen.cmbstatus.Items.Count})

        ' Delete checks the name first, and the edit has just cleared it, so the name is typed
        ' again before deleting from both tables.
        CollectionAssert.AreEqual({"Username harus diisi!"}, Click(screen.btdelete))
        screen.txtnama.Text = "budi"
        CollectionAssert.AreEqual({"Data berhasil dihapus dari kedua tabel!"}, Click(screen.btdelete))
        Assert.AreEqual(0, Scalar("SELECT COUNT(*) FROM tbpengurus WHERE username = 'budi'"))
        Assert.AreEqual(0, Scalar("SELECT COUNT(*) FROM tbuser WHERE username = 'budi'"))
    End Sub

    Private Sub ClearFields()
        ' A field and a choice are set first, so the asserts show that btclear empties the text
        ' and sets SelectedIndex to -1 rather than to the first item.
        screen.txtnama.Text = "x"
        screen.cmbstatus.SelectedIndex = 0
        screen.btclear.PerformClick()
        Assert.AreEqual("", screen.txtnama.Text)
        Assert.AreEqual(-1, screen.cmbstatus.SelectedIndex)
    End Sub

    <Test>
    Public Sub PhotoIsChosenAndShownFromTheGrid()
        Dim photo = Path.Combine(Path.GetTempPath(), "foto.png")
        Call New Bitmap(4, 4).Save(photo, Imaging.ImageFormat.Png)
        Click(screen.btn_fotopengurus, photo)
        Assert.AreEqual(photo, screen.txtfoto.Text)
        Assert.AreEqual(4, screen.PictureBox2.Image.Width)
        ' A click on row 0, admin, shows that row's stored 16-pixel photo in place of the 4-pixel
        ' file just chosen.
        Run(screen.DataGridView1, "OnCellClick", New DataGridViewCellEventArgs(0, 0))
        Assert.AreEqual(16, screen.PictureBox2.Image.Width)
        ' A display error for column 8 arrives with ThrowException True, and the form's handler
        ' must turn it off so the grid does not throw it.
        Dim dataError As New DataGridViewDataErrorEventArgs(New FormatException(), 8, 0, DataGridViewDataErrorContexts.Display) With {.ThrowException = True}
        Run(screen.DataGridView1, "OnDataError", True, dataError)
        Assert.IsFalse(dataError.ThrowException)
    End Sub

    <Test>
    Public Sub ReportPrintsToThePdfPrinter()
        ' A print is detected by new files in a PDF folder under the user profile, counted before
        ' the click and polled after it.
        Dim pdfFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim printed = Function() If(Directory.Exists(pdfFolder), Directory.GetFiles(pdfFolder).Length, 0)
        Dim before = printed()
        Dim pages = 0
        ' Counts PrintPage calls; the grid as loaded fits on one page.
        AddHandler screen.PrintDocument1.PrintPage, Sub() pages += 1
        screen.btprint.PerformClick()
        Assert.AreEqual(1, pages)
        Assert.IsTrue(WaitFor(Function() printed() > before, 30))

        ' Twenty more rows need two pages, and the preview controller keeps this run off the
        ' printer, so the count reaches 1 plus 2.
        For i = 1 To 20
            screen.DataGridView1.Rows.Add("user" & i, "", "", "", "", "", "", "")
        Next
        screen.PrintDocument1.PrintController = New Printing.PreviewPrintController()
        screen.btprint.PerformClick()
        Assert.AreEqual(3, pages)
    End Sub

    <Test>
    Public Sub FindWithTheDatabaseDownShowsTheErrors()
        Dim settings = Global.Jn63Krt.My.MySettings.Default
        Dim connectionString = settings.ConnectionString
        ' Points the settings at a port with nothing listening and a 1-second timeout so find
        ' fails fast. The Finally restores the shared setting for later tests.
        settings("ConnectionString") = "Data Source=127.0.0.1,1;User ID=x;Password=x;Connect Timeout=1"
        Try
            Dim texts = Click(screen.btcari, "budi")
            ' Three boxes appear, and the third starts with the find error prefix.
            Assert.AreEqual(3, texts.Count)
            StringAssert.StartsWith("Error saat mencari data: ", texts(2))
        Finally
            settings("ConnectionString") = connectionString
        End Try
    End Sub

    <Test>
    Public Sub LogOutClosesAfterConfirming()
        ' Answering No to the logout question keeps the form, and Yes disposes it.
        Click(screen.btn_keluar, DialogResult.No)
        Assert.IsFalse(screen.IsDisposed)
        CollectionAssert.AreEqual({"Apakah Anda yakin ingin logout?"}, Click(screen.btn_keluar, DialogResult.Yes))
        Assert.IsTrue(screen.IsDisposed)
    End Sub

End Class

Imports System.ComponentModel
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
''' <summary>
''' Runs a weight-sampling screen for a production order. An order is chosen from the machine list,
''' typed as a serial, or found through a customer barcode, and ShowMO loads it, sets curSerialName,
''' curDocno and the part, and reads its weight limits. While the add-weight button is held, a
''' background worker reads lines from the COM8 scale, and parsedataSerial moves each reading onto
''' the UI thread and marks it inside or outside the limits. btnStartClick opens a session (inDgima)
''' only after ShowMO has set both the serial and the document; each new sample is then staged in
''' GENERALLOAD by Save_ and the grid is refreshed. The nested LyricsImporter and Slide classes take
''' text from a file or a paste window and rejoin its blank-line-separated blocks.
''' </summary>
Public Class WeightSampling
    ''' <summary>
    ''' The COM8 read loop goes on only while this is True; BtnAddWeight_MouseDown sets it and
    ''' BtnAddWeight_MouseUp clears it.
    ''' </summary>
    Public inReadMode As Boolean
    Public MIN_WEIGHT As Decimal
    ''' <summary>
    ''' A MAX_WEIGHT of 0 means no limits, and ShowIsValidWeight then hides both indicators.
    ''' </summary>
    Public MAX_WEIGHT As Decimal
    Public CUR_WEIGHT As Decimal
    Public curSerialName As String
    Public curDocno As String
    Public curPartName As String
    ''' <summary>
    ''' Set only by btnStartClick; cleared by InitDeclarations and when ShowMO finds no order or an
    ''' inactive one. It gates the sample and end buttons and the grid query.
    ''' </summary>
    Public inDgima As Boolean
    ''' <summary>
    ''' Raised while a sample is saved and the grid is rebound, so that
    ''' GridCurSerial_CurrentCellChanged leaves the weight box alone.
    ''' </summary>
    Public newWeight As Boolean


    Private Sub InitDeclarations()

        inDgima = False
        curSerialName = ""
        curDocno = ""
        SamplesCount = 0

    End Sub
    ''' <summary>
    ''' Redefines the view ROTL_T as the results of one document and serial, numbered by cavity and
    ''' with value and limits times 100; for example, if cavity 3 is the lowest cavity, its ID is
    ''' "(1) - 3". ALTER VIEW returns no rows, so GetDatatable only runs it here.
    ''' </summary>
    Public Sub SetView(ByVal DOCNO As String, ByVal SERIALNAME As String)
        Dim sql As String = "ALTER VIEW [dbo].[ROTL_T] AS  SELECT 'weight' as label, '(' + CONVERT(NVARCHAR(10) , ROW_NUMBER() OVER(ORDER BY T.ROTL_CAVITY ASC))  + ')' + ' - ' + CONVERT(NVARCHAR(10) ,T.ROTL_CAVITY) AS ID,CONVERT(FLOAT, system.dbo.tabula_hebconvert(TL.RESCODE)) * 100 as V,convert(float, TL.MINVALUE) * 100 as L,CONVERT(FLOAT ,TL.MAXVALUE) * 100 AS U FROM TRANSLABANALYSES TL INNER JOIN TRANSORDER T ON T.TRANS = TL.TRANS INNER JOIN DOCUMENTS D ON T.DOC = D.DOC AND T.TYPE = D.TYPE INNER JOIN SERIAL S ON T.SERIAL = S.SERIAL "
        sql &= " WHERE DOCNO='" & DOCNO & "' AND SERIALNAME = '" & SERIALNAME & "'"
        GetDatatable(sql)


    End Sub
    Public SamplesCount As Integer
    ''' <summary>
    ''' The placeholder is selected so that the first scan replaces it.
    ''' </summary>
    Private Sub WeightSampling_Load(ByVal sender As Object, ByVal e As EventArgs)
        initControls()
        textCustomerBarcode.Text = "ברקוד מקט לקוח"
        textCustomerBarcode.SelectAll()
        textCustomerBarcode.Focus()
        inReadMode = False
        InitDeclarations()
    End Sub
    Private Sub initControls()
        ' The '-1' row is the prompt entry, and the index change handler ignores index 0.
        Dim sql As String = "SELECT '-1' AS SERIALNAME, '00_בחר מכונה' as WORKCDES UNION SELECT SERIALNAME, WORKCDES FROM [VIEW_MO] WHERE ROTL_ISACTIVE = 'Y' ORDER BY WORKCDES"
        Dim dt As DataTable = GetDatatable(sql)
        Me.ComboMachines.DataSource = dt
        Me.ComboMachines.ValueMember = "SERIALNAME"
        Me.ComboMachines.DisplayMember = "WORKCDES"
    End Sub
    Private Sub ComboMachines_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Index 0 holds the prompt row; SelectedValue is the SERIALNAME of the chosen row.
        If ComboMachines.SelectedIndex > 0 Then
            txtMO.Text = ComboMachines.SelectedValue

            ShowMO()
        End If
    End Sub
    Private Sub ShowMO()

        lblMessage.Text = ""
        Dim sql As String = "SELECT * FROM VIEW_MO WHERE SERIALNAME = @serial"

        Dim dt As DataTable = GetDatatable(sql, New SqlParameter("@serial", txtMO.Text))
        ' An order that is not found clears the screen's order as an inactive one does.
        If dt.Rows.Count = 0 Then
            lblHod.Text = ""
            inDgima = False
            curSerialName = ""
            curDocno = ""
            Return
        End If
        ' The earlier return ensures Rows(0) exists on both sides of the non-short-circuit And.
        If dt.Rows.Count > 0 And _
        dt.Rows(0).Item("ROTL_ISACTIVE") <> "Y" Then
            lblHod.Text = " פקע לא פעילה !!! מוצר" & vbNewLine _
            & dt.Rows(0).Item("PARTNUMBER") & vbNewLine _
            & dt.Rows(0).Item("PARTNAME")
            lblHod.Text &= vbNewLine
            lblHod.Text = lblHod.Text & "מכונה " & dt.Rows(0).Item("WORKCDES")
            lblHod.ForeColor = Color.DarkRed
            inDgima = False
            curSerialName = ""
            curDocno = ""
            Return
        Else
            curSerialName = txtMO.Text
            curPartName = dt.Rows(0).Item("PARTNUMBER")
            ' The serial's sample document, joined as RefreshGrid and SetView join it.
            Dim docTable As DataTable = GetDatatable("SELECT D.DOCNO FROM DOCUMENTS D INNER JOIN TRANSORDER T ON T.DOC = D.DOC AND T.TYPE = D.TYPE INNER JOIN SERIAL S ON T.SERIAL = S.SERIAL WHERE S.SERIALNAME = @serial", New SqlParameter("@serial", curSerialName))
            ' Takes the first matching document. If there is none, curDocno stays empty and
            ' btnStartClick refuses to start.
            curDocno = If(docTable.Rows.Count = 0, "", docTable(0)("DOCNO"))
            If curDocno <> "" And curSerialName <> "" Then
            End If

            ' RefreshGrid queries only inside a session; otherwise it just recolours the rows
            ' already shown.
            RefreshGrid()
            lblHod.Text = "מוצר " & vbNewLine _
            & dt.Rows(0).Item("PARTNUMBER") & vbNewLine _
            & dt.Rows(0).Item("PARTNAME")
            lblHod.Text &= vbNewLine
            lblHod.ForeColor = Color.DarkSlateBlue
            ' -----------ROTL_QC_PARTWHEIGHTS++++++++++++++'
            sql = "SELECT * FROM ROTL_QC_PARTWHEIGHTS WHERE PARTNAME = '" & dt.Rows(0).Item("PARTNUMBER") & "'"
            dt = GetDatatable(sql)
            ' Zeroed before the lookup so that the limits of the previous order cannot linger.
            MIN_WEIGHT = 0
            MAX_WEIGHT = 0

            If dt.Rows.Count = 0 Then
                MIN_WEIGHT = 0
                MAX_WEIGHT = 0
                Me.lblLow.Visible = False
                Me.lblHigh.Visible = False
                lblMessage.Text = "לא מוגדרים גבולות משקלים"
            Else
                MIN_WEIGHT = dt.Rows(0).Item("MINVALUE")

                MAX_WEIGHT = dt.Rows(0).Item("MAXVALUE")
                ' Judges the current reading against the new limits: with limits 10 and 12, a
                ' reading of 11.5 shows the OK indicator.
                ShowIsValidWeight()
                Me.lblLow.Text = "גבול משקל תחתון"
                Me.lblLow.Text &= vbNewLine
                Me.lblLow.Text &= MIN_WEIGHT
                Me.lblLow.Visible = True

                Me.lblHigh.Text = "גבול משקל עליון"
                Me.lblHigh.Text &= vbNewLine
                Me.lblHigh.Text &= MAX_WEIGHT
                Me.lblHigh.Visible = True
            End If
        End If

    End Sub
    Private Sub textCustomerBarcode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            Dim sql As String

            sql = "SELECT S.SERIALNAME FROM CUSTPARTA CPA,CUSTPART CP,SERIAL S WHERE CPA.CUSTPART = CP.CUSTPART AND CP.PART = S.PART AND S.ROTL_ISACTIVE = 'Y' AND CPA.CUSTPARTBARCODE = @barcode"
            Dim dt As DataTable = GetDatatable(sql, New SqlParameter("@barcode", textCustomerBarcode.Text))

            ' Zero matches or more than one are both refused. DoEvents paints the message before
            ' the two-second Sleep blocks the UI thread.
            If dt.Rows.Count <> 1 Then
                Me.lblHod.Text = "אין פקע פעילה לברקוד נבחר"
                Me.lblHod.ForeColor = Color.Red
                Application.DoEvents()
                Thread.Sleep(2000)
                Me.lblHod.Text = ""
                textCustomerBarcode.Text = "ברקוד מקט לקוח"
                textCustomerBarcode.SelectAll()
                textCustomerBarcode.Focus()
                txtMO.Text = ""

                Return
            End If
            ' Moving the combo back to the prompt row fires its handler only at index 0, which
            ' does nothing, so ShowMO runs once.
            Me.ComboMachines.SelectedItem = Me.ComboMachines.Items(0)
            txtMO.Text = dt.Rows(0).Item(0)
            ShowMO()

        End If
    End Sub

    Private Sub txtMO_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ShowMO()
        End If

    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Each press opens COM8 afresh with a one-second read timeout. Any
    ''' exception, including a timeout, is passed to parsedataSerial as text with no letter g, so
    ''' the weight becomes 0.
    ''' </summary>
    Private Sub PortDataReceived(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Dim message As String = ""
        Dim sp As SerialPort = Nothing
        Try
            sp = My.Computer.Ports.OpenSerialPort("COM8")
            sp.ReadTimeout = 1000

            While True
                Dim line As String = sp.ReadLine()
                ' inReadMode is checked only after a line arrives, so a release ends the loop at
                ' the next line or at the timeout.
                If inReadMode Then Me.parsedataSerial(line) Else Exit While
            End While

        Catch ex As Exception
            parsedataSerial("Error: Serial Port read timed out.")
        Finally
            If sp IsNot Nothing Then
                sp.Close()
            End If
        End Try

    End Sub
    Public Delegate Sub PortDataReceivedParse(ByVal text As String)
    ''' <summary>
    ''' Calls from the worker thread are re-sent to the UI thread through Invoke before any control
    ''' is touched.
    ''' </summary>
    Public Sub parsedataSerial(ByVal message As String)
        If TextCustomerWeight.InvokeRequired Then
            TextCustomerWeight.Invoke(New PortDataReceivedParse(AddressOf parsedataSerial), message)
            Return

        End If
        CUR_WEIGHT = as_double(message)
        TextCustomerWeight.Text = CUR_WEIGHT
        ShowIsValidWeight()
    End Sub
    Public Sub ShowIsValidWeight()
        ' Both bounds are inclusive: with limits 10 and 12, a weight of 12 shows OK and 12.01
        ' shows the problem label.
        lblprobup.Visible = (MAX_WEIGHT > 0 And (CUR_WEIGHT > MAX_WEIGHT Or CUR_WEIGHT < MIN_WEIGHT))
        lblprobok.Visible = (MAX_WEIGHT > 0 And (CUR_WEIGHT <= MAX_WEIGHT And CUR_WEIGHT >= MIN_WEIGHT))
    End Sub
    Private Sub BtnAddWeight_MouseDown(ByVal sender As Object, ByVal e As EventArgs)
        inReadMode = True
        BackgroundWorker1.RunWorkerAsync()


    End Sub
    Private Sub BtnAddWeight_MouseUp(ByVal sender As Object, ByVal e As EventArgs)
        ' The text passed here has no letter g, so as_double gives 0 and the box shows 0 once the
        ' button is released.
        inReadMode = False
        parsedataSerial("משקל")
        ' CancelAsync only raises a request that the read loop never checks; the loop stops
        ' through inReadMode.
        BackgroundWorker1.CancelAsync()

    End Sub
    ''' <summary>
    ''' Takes the six characters that end one place before the first "g". For "  12.345 g", IndexOf
    ''' is 9 and Mid(str, 3, 6) is "12.345", giving 12.345. Mid needs a start of at least 1, so the
    ''' g must have at least seven characters before it.
    ''' </summary>
    Public Function as_double(ByVal str As String) As Double
        If str.IndexOf("g") = -1 Then Return 0
        str = Mid(str, str.IndexOf("g") - 6, 6)

        If IsNumeric(str) Then

            Return CDbl(str)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Starts a read as a button press does, then zeroes both limits, so the in/out indicators are
    ''' hidden.
    ''' </summary>
    Private Sub BtnClearWeight_Click(ByVal sender As Object, ByVal e As EventArgs)
        BtnAddWeight_MouseDown(e, e)
        MAX_WEIGHT = 0
        MIN_WEIGHT = 0
        ShowIsValidWeight()
    End Sub

    Private Sub ConvertToSampleRowBTn_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub
   
    ''' <summary>
    ''' Allowed only inside a session. After confirmation it stages the document number as the only
    ''' GENERALLOAD row, runs the ERP procedure ROTL_DOCUMENTS_G through Shell and queues a trigger
    ''' row for the same procedure.
    ''' </summary>
    Private Sub btnEndClick(ByVal sender As Object, ByVal e As EventArgs)


        If Not inDgima Then
            lblMessage.Text = "לא ניתן לצאת מדגימה לפני כניסה"
            lblMessage.Visible = True
            Return
        End If
        If MsgBox("האם אתה בטוח שברצונך לסיים את טופס הדגימה?", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            Dim sql As String
            sql = "DELETE FROM GENERALLOAD WHERE LINE > 0 "
            GetDatatable(sql)

            sql = "insert into GENERALLOAD (RECORDTYPE, LINE, TEXT1, TEXT2) VALUES('1',1,'" _
                & curDocno & " ','תיפוס')"
            GetDatatable(sql)

            Shell(My.Settings.PriorityWinrun & " """" tabula YOUR_PASSWORD \\192.168.1.1\priority\system\prep arda WINPROC -I ROTL_DOCUMENTS_G", AppWinStyle.MinimizedFocus)

            ' The next LINE is MAX(LINE) + 1, computed inside the insert itself.
            sql = "insert into ROTL_DBTRIGGER (LINE, NAME, USERNAME, PASSWORD, TYPE) VALUES((SELECT MAX(LINE) + 1 FROM ROTL_DBTRIGGER),'ROTL_DOCUMENTS_G','tabula','YOUR_PASSWORD','I')"
            GetDatatable(sql)

            sql = "SELECT * from GENERALLOAD WHERE LINE=1 AND LOADED = 'Y'"
            Dim dt As DataTable = GetDatatable(sql)

        End If
    End Sub
    ''' <summary>
    ''' The checks run in order: already in a session, then no order, then no document. A session
    ''' starts only when all three pass.
    ''' </summary>
    Private Sub btnStartClick(ByVal sender As Object, ByVal e As EventArgs)

        If inDgima Then
            lblMessage.Text = "מערכת נמצאת בתוך דגימה"
            lblMessage.Visible = True
            Return
        End If
        If curSerialName = "" Then
            lblMessage.Text = "יש לבחור פקע כדי להתחיל דגימה"
            lblMessage.Visible = True
            Return
        End If
        If curDocno = "" Then
            lblMessage.Text = "בעייה בהקמת דגימה"
            Return
        End If

        inDgima = True

    End Sub
    ''' <summary>
    ''' Refused outside a session. It saves the sample under the counter's number, advances the
    ''' counter, then refreshes the grid and the ROTL_T view for the same document and serial.
    ''' </summary>
    Private Sub NewSampleBTn_Click(ByVal sender As Object, ByVal e As EventArgs)

        If Not inDgima Then
            lblMessage.Text = "חייב להיות בדגימה כדי לתעד משקלים"
            Return
        End If
        newWeight = True
        btnStart.Enabled = False
        Save_(curDocno, curPartName, CUR_WEIGHT, curSerialName, CType(SampleCount.Value, Integer))

        SampleCount.Value += 1
        btnStart.Enabled = True
        BtnClearWeight.Visible = True
        btnEnd.Visible = True
        RefreshGrid()

        SetView(curDocno, curSerialName)

        newWeight = False
    End Sub

    ''' <summary>
    ''' Colours each row by its VALID text: green for the text the query gives valid results, pink
    ''' for anything else.
    ''' </summary>
    Private Sub RefreshGrid()
        If inDgima Then
            Dim sql As String
            sql = "SELECT T.KLINE , " _
                & "T.ROTL_CAVITY AS CAVITY, " _
                & "CONVERT(FLOAT, system.dbo.tabula_hebconvert(TL.RESCODE)) as VAL, " _
                & "CASE WHEN TL.VALID = 'Y' THEN 'תקין' ELSE 'לא תקין' END AS VALID " _
                & "FROM TRANSLABANALYSES TL INNER JOIN TRANSORDER T ON T.TRANS = TL.TRANS "
            sql &= " INNER JOIN DOCUMENTS D ON T.DOC = D.DOC AND T.TYPE = D.TYPE "
            sql &= " INNER JOIN SERIAL S ON T.SERIAL = S.SERIAL WHERE "
            sql &= "D.DOCNO = '" & curDocno & "' AND S.SERIALNAME = '" & curSerialName & "' order by CAVITY"

            Dim dt As DataTable = GetDatatable(sql)
            Me.GridCurSerial.DataSource = dt
        End If

        For i As Integer = 0 To Me.GridCurSerial.Rows.Count - 1

            ' Column 3 is VALID in the query's order: KLINE, CAVITY, VAL, VALID.
            If Me.GridCurSerial.Item(3, i).Value = "תקין" Then
                Me.GridCurSerial.Rows(i).DefaultCellStyle.BackColor = Color.LightGreen
            Else
                Me.GridCurSerial.Rows(i).DefaultCellStyle.BackColor = Color.LightPink
            End If

        Next
    End Sub
    ''' <summary>
    ''' Clears every GENERALLOAD row with LINE above 0, then writes a type-1 header with the
    ''' document number and a type-2 line with the part, the serial, 'Goods' and the sample number
    ''' in INT2. Any error is shown in a message box and not thrown.
    ''' </summary>
    Public Sub Save_(ByVal curDocno As String, ByVal curPartName As String, ByVal curCustomerWeight As Decimal, ByVal curSerialName As String, ByVal sampleNum As Integer)

        Try
            Dim sql As String
            sql = "DELETE FROM GENERALLOAD WHERE LINE > 0 "
            GetDatatable(sql)

            sql = "insert into GENERALLOAD (RECORDTYPE, LINE, TEXT1) VALUES('1',1,'" _
                & curDocno & "') "
            GetDatatable(sql)

            sql = "insert into GENERALLOAD (RECORDTYPE, LINE, TEXT1, TEXT2,TEXT3,INT2) VALUES('2',2,'" _
                & curPartName & "','" & curSerialName & "','Goods'," & sampleNum & ") "
            GetDatatable(sql)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the selected row's VAL (column 2) into the weight box, except while newWeight is
    ''' raised.
    ''' </summary>
    Private Sub GridCurSerial_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Me.GridCurSerial.CurrentRow IsNot Nothing AndAlso _
        Not newWeight Then
            TextCustomerWeight.Value = Me.GridCurSerial.Item(2, Me.GridCurSerial.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub lblMessage_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Public Class LyricsImporter

        Public Function ImportFromFile() As Object
            Using dialog As New OpenFileDialog()
                dialog.Title = "Select a song to insert."
                dialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
                dialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                ' A cancelled dialog returns Nothing; otherwise the file's text goes through
                ' ExtractLyrics.
                If dialog.ShowDialog() = DialogResult.OK Then Return ReadLyricsFile(dialog.FileName)
                Return Nothing
            End Using
        End Function

        Public Function ReadLyricsFile(ByVal filePath As String) As Object
            Dim content As String = File.ReadAllText(filePath)
            Dim lyrics As String = ExtractLyrics(content)
            Return lyrics
        End Function

        Public Function PasteLyrics() As Object
            Dim lyricsForm As New Form()
            Dim textBox As New TextBox() With {.Multiline = True, .Dock = DockStyle.Fill}
            Dim text As String = textBox.Text
            Dim lyrics As String = ExtractLyrics(text)
            lyricsForm.Controls.Add(textBox)
            lyricsForm.Text = "Paste Lyrics"
            lyricsForm.Width = 600
            lyricsForm.Height = 400
            ' A button with a DialogResult set closes the modal form with that result, so no click
            ' handler is needed.
            Dim okButton As New Button() With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            lyricsForm.Controls.Add(okButton)
            Dim cancelButton As New Button() With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}
            lyricsForm.Controls.Add(cancelButton)
            ' The text box is read again after the form closes, so the pasted text is what gets
            ' extracted.
            If lyricsForm.ShowDialog() = DialogResult.OK Then
                text = textBox.Text
                Return ExtractLyrics(text)
            Else
                Return Nothing
            End If
        End Function

        Public Function ExtractLyrics(ByVal text As String) As String
            Dim lyrics As New List(Of String)
            ' Splits on two Environment.NewLine in a row. "a", blank line, "b" gives two blocks; a
            ' third line break stays in the second block until Trim removes it.
            Dim blocks As String() = text.Split(New String() {Environment.NewLine & Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
            Console.WriteLine("Extracted Lyrics:")
            Dim slide As Slide
            Dim result As String
            For Each block As String In blocks
                Dim trimmed As String = block.Trim()
                ' Blocks that are only whitespace are dropped, so runs of blank lines give no
                ' empty entries.
                If Not String.IsNullOrWhiteSpace(trimmed) Then
                    lyrics.Add(trimmed)
                    Console.WriteLine(trimmed)
                End If
            Next
            slide = New Slide()
            result = slide.AddLyricsToSlide(lyrics)
            Return result
        End Function
    End Class

    ''' <summary>
    ''' A song slide that takes the lyrics blocks.
    ''' </summary>
    Public Class Slide
        ''' <summary>
        ''' Puts the blocks on the slide and gives its text, one blank line between blocks.
        ''' </summary>
        Public Function AddLyricsToSlide(ByVal lyrics As List(Of String)) As String
            ' An empty list gives an empty string; otherwise the blocks are joined with exactly
            ' one blank line between them.
            Return String.Join(Environment.NewLine & Environment.NewLine, lyrics)
        End Function
    End Class
End Class

Imports Jn63Krt

Public Class SamplingTests

    Private screen As WeightSampling

    <SetUp>
    Public Sub Open()
        screen = New WeightSampling()
        screen.Show()
    End Sub

    <TearDown>
    Public Sub Close()
        screen.Close()
    End Sub

    ''' <summary>
    ''' Setting SelectedValue runs the combo's selection handling as a user pick would; the value is
    ''' the order serial.
    ''' </summary>
    Private Sub PickMachine(serial As String)
        screen.ComboMachines.SelectedValue = serial
    End Sub

    <Test>
    Public Sub OpensWithTheMachinesAndTheBarcodePrompt()
        Dim machines = CType(screen.ComboMachines.DataSource, System.Data.DataTable)
        ' Row 0 is a 00_ prompt row, so the list has one row more than the active orders.
        Assert.AreEqual("00_בחר מכונה", machines.Rows(0)("WORKCDES"))
        Assert.AreEqual(Scalar("SELECT COUNT(*) FROM VIEW_MO WHERE ROTL_ISACTIVE = 'Y'") + 1, machines.Rows.Count)
        Assert.AreEqual("ברקוד מקט לקוח", screen.textCustomerBarcode.Text)
        ' The barcode box opens with its prompt fully selected, so typing replaces it.
        Assert.AreEqual(screen.textCustomerBarcode.Text.Length, screen.textCustomerBarcode.SelectionLength)
    End Sub

    <Test>
    Public Sub PickedMachineShowsProductLimitsAndSampleDocument()
        PickMachine("SR1001")
        Assert.AreEqual("SR1001", screen.txtMO.Text)
        StringAssert.Contains("P10-200" & vbNewLine & "שקית 20 ליטר", screen.lblHod.Text)
        Assert.AreEqual(Color.DarkSlateBlue, screen.lblHod.ForeColor)
        ' SR1001's limits are 48 and 52, and its open sample document is QC26-0001.
        Assert.AreEqual("גבול משקל תחתון" & vbNewLine & "48", screen.lblLow.Text)
        Assert.AreEqual("גבול משקל עליון" & vbNewLine & "52", screen.lblHigh.Text)
        Assert.IsTrue(screen.lblHigh.Visible)
        Assert.AreEqual("QC26-0001", screen.curDocno)

        PickMachine("SR1002")
        ' SR1002 has no limits, so it shows a message, hides the limits and has no document.
        Assert.AreEqual("לא מוגדרים גבולות משקלים", screen.lblMessage.Text)
        Assert.IsFalse(screen.lblLow.Visible)
        Assert.AreEqual("", screen.curDocno)
    End Sub

    <Test>
    Public Sub TypedInactiveSerialIsShownInRed()
        screen.txtMO.Text = "SR1003"
        Press(screen.txtMO, Keys.Enter)
        ' A typed inactive serial is shown in dark red with its product and machine, but it does
        ' not become the current serial.
        StringAssert.StartsWith(" פקע לא פעילה !!! מוצר", screen.lblHod.Text)
        StringAssert.EndsWith("מכונה 103 - מכונה 3", screen.lblHod.Text)
        Assert.AreEqual(Color.DarkRed, screen.lblHod.ForeColor)
        Assert.AreEqual("", screen.curSerialName)
    End Sub

    <Test>
    Public Sub TypedSerialThatIsNotFoundClearsTheOrder()
        PickMachine("SR1001")
        ' A serial containing an apostrophe finds nothing and clears the order left from SR1001.
        screen.txtMO.Text = "SR'1001"
        Press(screen.txtMO, Keys.Enter)
        Assert.AreEqual("", screen.curSerialName)
        Assert.AreEqual("", screen.lblHod.Text)
    End Sub

    <Test>
    Public Sub CustomerBarcodeFindsItsActiveSerial()
        screen.textCustomerBarcode.Text = "7290000000017"
        Press(screen.textCustomerBarcode, Keys.Enter)
        Assert.AreEqual("SR1001", screen.txtMO.Text)
        Assert.AreEqual("SR1001", screen.curSerialName)
        ' The same apostrophe in a barcode clears the order and puts the prompt back.
        screen.textCustomerBarcode.Text = "7290000000017'"
        Press(screen.textCustomerBarcode, Keys.Enter)
        Assert.AreEqual("", screen.txtMO.Text)
        Assert.AreEqual("", screen.lblHod.Text)
        Assert.AreEqual("ברקוד מקט לקוח", screen.textCustomerBarcode.Text)
    End Sub

    <Test>
    Public Sub ScaleWeightIsShownAndCheckedAgainstTheLimits()
        PickMachine("SR1001")
        ' Mouse down starts reading the scale in the background, so the value is polled. Lowering
        ' MAX_WEIGHT below 50 then flips ok to over while reading goes on.
        Run(screen.BtnAddWeight, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Assert.IsTrue(WaitFor(Function() screen.TextCustomerWeight.Value = 50), "the scale's weight")
        Assert.IsTrue(screen.lblprobok.Visible)
        Assert.IsFalse(screen.lblprobup.Visible)
        screen.MAX_WEIGHT = 49
        Assert.IsTrue(WaitFor(Function() screen.lblprobup.Visible))
        ' Mouse up ends read mode, and the worker is awaited before the next step.
        Run(screen.BtnAddWeight, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Assert.IsFalse(screen.inReadMode)
        Assert.IsTrue(WaitFor(Function() Not screen.BackgroundWorker1.IsBusy))
        ' PerformClick does nothing on a hidden button, so Clear is shown first. It zeroes
        ' MAX_WEIGHT and hides both results.
        screen.BtnClearWeight.Visible = True
        screen.BtnClearWeight.PerformClick()
        Assert.AreEqual(0, screen.MAX_WEIGHT)
        Assert.IsFalse(screen.lblprobok.Visible Or screen.lblprobup.Visible)
        ' Read mode is forced off and the worker awaited, so it does not run past the close in
        ' TearDown.
        screen.inReadMode = False
        WaitFor(Function() Not screen.BackgroundWorker1.IsBusy)
    End Sub

    <Test>
    Public Sub ScaleLinesAreReadAsGrams()
        ' A scale line gives its number in grams, while a timeout text or dashes give 0.
        Assert.AreEqual(123.45, screen.as_double("  123.45 g"))
        Assert.AreEqual(0, screen.as_double("Error: Serial Port read timed out."))
        Assert.AreEqual(0, screen.as_double("  --.-- g"))
    End Sub

    <Test>
    Public Sub SampleIsStartedRecordedAndEnded()
        ' Start refuses without an order and refuses again while a sample is open.
        screen.btnStart.PerformClick()
        Assert.AreEqual("יש לבחור פקע כדי להתחיל דגימה", screen.lblMessage.Text)
        PickMachine("SR1001")
        screen.btnStart.PerformClick()
        Assert.IsTrue(screen.inDgima)
        screen.btnStart.PerformClick()
        Assert.AreEqual("מערכת נמצאת בתוך דגימה", screen.lblMessage.Text)

        screen.NewSampleBTn.PerformClick()
        Assert.AreEqual("QC26-0001", Scalar("SELECT TEXT1 FROM GENERALLOAD WHERE LINE = 1"))
        Assert.AreEqual("SR1001", Scalar("SELECT TEXT2 FROM GENERALLOAD WHERE LINE = 2 AND INT2 = 1"))
        Assert.AreEqual(2, screen.SampleCount.Value)
        Assert.IsTrue(screen.btnEnd.Visible)
        Assert.AreEqual(2, screen.GridCurSerial.Rows.Count)
        ' Rows are green within the limits and pink outside them.
        Assert.AreEqual(Color.LightGreen, screen.GridCurSerial.Rows(0).DefaultCellStyle.BackColor)
        Assert.AreEqual(Color.LightPink, screen.GridCurSerial.Rows(1).DefaultCellStyle.BackColor)
        Assert.AreEqual("(2) - 2", Scalar("SELECT ID FROM ROTL_T ORDER BY ID DESC"))
        screen.NewSampleBTn.PerformClick()
        screen.NewSampleBTn.PerformClick()
        Assert.AreEqual(4, screen.SampleCount.Value)
        Assert.AreEqual(3, Scalar("SELECT INT2 FROM GENERALLOAD WHERE LINE = 2"))
        Assert.AreEqual(2, screen.GridCurSerial.Rows.Count)
        Assert.IsTrue(screen.Visible)

        screen.GridCurSerial.CurrentCell = screen.GridCurSerial.Rows(1).Cells(0)
        ' Selecting row 1 loads its weight of 53, which is above the 52 limit and matches its pink
        ' colour.
        Assert.AreEqual(53, screen.TextCustomerWeight.Value)

        ' OK on the end box writes the closing load and the trigger name, then starts an external
        ' run recorded in winrun.log.
        Using dialogs As New Dialogs(DialogResult.OK)
            screen.btnEnd.PerformClick()
        End Using
        Assert.AreEqual("QC26-0001 ", Scalar("SELECT TEXT1 FROM GENERALLOAD WHERE LINE = 1 AND TEXT2 = 'תיפוס'"))
        Assert.AreEqual("ROTL_DOCUMENTS_G", Scalar("SELECT NAME FROM ROTL_DBTRIGGER"))
        Assert.IsTrue(WaitFor(Function() File.Exists("winrun.log") AndAlso File.ReadAllText("winrun.log").Contains("WINPROC -I ROTL_DOCUMENTS_G")))
    End Sub

    <Test>
    Public Sub LyricsAreSplitIntoBlocksForTheSlide()
        Dim importer As New WeightSampling.LyricsImporter()
        Dim song = Path.GetTempFileName()
        ' Blank and whitespace-only lines between blocks fold into one blank line, and the
        ' trailing newline is dropped.
        File.WriteAllText(song, "Line one" & vbLf & "Line two" & vbLf & vbLf & "  " & vbLf & vbLf & "Chorus" & vbLf)
        Assert.AreEqual("Line one" & vbLf & "Line two" & vbLf & vbLf & "Chorus", importer.ReadLyricsFile(song))
        ' The paste box returns the text typed into it, and Cancel gives Nothing.
        Using dialogs As New Dialogs("Verse" & vbLf & vbLf & "Refrain", DialogResult.Cancel)
            Assert.AreEqual("Verse" & vbLf & vbLf & "Refrain", importer.PasteLyrics())
            Assert.IsNull(importer.PasteLyrics())
            Assert.IsNull(importer.ImportFromFile())
        End Using
    End Sub

End Class

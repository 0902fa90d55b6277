Imports Jn63Krt

Public Class ReportingTests

    Private screen As ROTLabelPrintManager

    <SetUp>
    Public Sub Open()
        screen = New ROTLabelPrintManager()
        screen.Show()
    End Sub

    <TearDown>
    Public Sub Close()
        screen.Close()
        ' Hides the shared LogPallets default instance, which a report shows, so it is not left
        ' open for later tests.
        Jn63Krt.My.MyProject.Forms.LogPallets.Hide()
    End Sub

    ''' <summary>Types a barcode and Enter, answering the dialogs; gives their texts.</summary>
    Private Function Scan(barcode As String, ParamArray answers() As Object) As List(Of String)
        Using dialogs As New Dialogs(answers)
            screen.txtBarcodeInput.Text = barcode
            Press(screen.txtBarcodeInput, Keys.Enter)
            Return dialogs.Texts
        End Using
    End Function

    <Test>
    Public Sub EscapeResetsForTheNextEntry()
        ' A pallet scan, plus a hand-set extra pallet, box count, stopped clock and manager mode,
        ' gives Escape something to reset.
        Scan("2.SR1003.600")
        screen.txtPlusPAL.Text = "7"
        screen.NumUpDownNumberOfBoxes.Value = 5
        screen.timerCurrentTime.Enabled = False
        SetField(screen, "isManager", True)
        Dim logGrid = Jn63Krt.My.MyProject.Forms.LogPallets.logGrid
        ' An extra LOGDATE column shows that the reset keeps the log grid's other columns and
        ' re-adds PrintCOPY and CancelRep after them, with CancelRep's fixed button text.
        logGrid.Columns.Add("LOGDATE", "LOGDATE")
        Press(screen.txtBarcodeInput, Keys.Escape)
        Assert.AreEqual("Goods", screen.lblStatus.Text)
        Assert.AreEqual("", screen.txtBarcodeInput.Text)
        Assert.IsTrue(screen.txtBarcodeInput.Enabled)
        Assert.AreSame(screen.txtBarcodeInput, screen.ActiveControl)
        Assert.AreEqual(1, screen.NumUpDownNumberOfBoxes.Value)
        Assert.AreEqual("0", screen.txtPlusPAL.Text)
        Assert.IsFalse(Field(screen, "isManager"))
        Assert.IsTrue(screen.timerCurrentTime.Enabled)
        CollectionAssert.AreEqual({"LOGDATE", "PrintCOPY", "CancelRep"}, logGrid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name))
        Assert.AreEqual("נדרש מנהל", CType(logGrid.Columns("CancelRep"), DataGridViewButtonColumn).Text)
        ' Removed so the shared log grid returns to its own columns for later tests.
        logGrid.Columns.Remove("LOGDATE")

        SetField(screen, "isManager", True)
        ' resetScreen(True) keeps the manager mode that Escape clears, and Escape in txtPlus also
        ' resets the status.
        screen.resetScreen(True)
        Assert.IsTrue(Field(screen, "isManager"))
        screen.lblStatus.Text = ""
        Press(screen.txtPlus, Keys.Escape)
        Assert.AreEqual("Goods", screen.lblStatus.Text)
    End Sub

    <Test>
    Public Sub EnterInAReportingBoxMovesToTheNextControl()
        screen.txtPlus.Focus()
        ' Enter in a reporting box moves focus to the next control, here numericRollLength.
        Press(screen.txtPlus, Keys.Enter)
        Assert.AreSame(screen.numericRollLength, screen.ActiveControl)
    End Sub

    <Test>
    Public Sub CartonScanFillsTheScreen()
        ' A carton barcode (prefix 1) raises no box. 60,000 equals its 40 boxes times the
        ' barcode's 1500, and bigbagQuant shows 1500 as 1.5.
        Assert.IsEmpty(Scan("1.SR1001.1500"))
        Assert.AreEqual("SR1001", screen.lblMoNumberValue.Text)
        Assert.AreEqual("SR1001", screen.boxBarcode.moNumber)
        Assert.AreEqual(TYPEBARCODE.BOX, screen.typeOfBarcode)
        Assert.AreEqual(40, screen.NumUpDownNumberOfBoxes.Value)
        Assert.AreEqual("60,000", screen.lblTotalValue.Text)
        Assert.AreEqual("180", screen.lblROLLReq.Text)
        Assert.AreEqual("P77/12", screen.lblLastPalName.Text)
        StringAssert.Contains("08:30", screen.lblLastTimeValue.Text)
        Assert.AreEqual(1.5, screen.bigbagQuant.Value)
        ' Input locks after a good scan, and focus moves to the box count for the operator to
        ' adjust.
        Assert.IsFalse(screen.txtBarcodeInput.Enabled)
        Assert.AreSame(screen.NumUpDownNumberOfBoxes, screen.ActiveControl)
    End Sub

    <Test>
    Public Sub RollScanFillsTheScreenAndConvertsLengthToWeight()
        ' Prefix 5 is a roll, and 5,000 remaining over the 25 standard gives the 200 rolls shown.
        Assert.IsEmpty(Scan("5.SR1002.25"))
        Assert.AreEqual(TYPEBARCODE.ROLL, screen.typeOfBarcode)
        Assert.AreEqual("5,000 קג || 200 גלילים", screen.lblRemainValue.Text)
        Assert.AreEqual("25", screen.lblRollStd.Text)
        Assert.AreEqual("100", screen.lblTotalValue.Text)
        Assert.AreSame(screen.numericRollLength, screen.ActiveControl)
        ' The product width of 50 is kept in palleteData, and the roll label prints it later.
        Assert.AreEqual("50", screen.palleteData.WIDTH)

        ' Weight tracks length at about 23 per 1000: 1000 gives 23 and passes, while 1300 gives 30
        ' and turns the alert red.
        screen.numericRollLength.Value = 1000
        Assert.AreEqual("23", screen.lblWeightValue.Text)
        Assert.AreEqual("תקין", screen.lblRollAlert.Text)
        Assert.AreEqual(Color.Green, screen.lblRollAlert.ForeColor)
        screen.numericRollLength.Value = 1300
        Assert.AreEqual("30", screen.lblWeightValue.Text)
        Assert.AreEqual("נדרש אישור מנהל לדיווח בחריגה של 15%", screen.lblRollAlert.Text)
        Assert.AreEqual(Color.Red, screen.lblRollAlert.ForeColor)
        ' Setting Value to 0 leaves 1 shown; only pressing the 0 key in the box recomputes it to
        ' 0.
        screen.numericRollLength.Value = 0
        Assert.AreEqual("1", screen.lblWeightValue.Text)
        Press(screen.numericRollLength, Keys.D0)
        Assert.AreEqual("0", screen.lblWeightValue.Text)
    End Sub

    <Test>
    Public Sub PalletScanShowsItsStockAndFollowsTheSurplusCheckbox()
        Assert.IsEmpty(Scan("2.SR1003.600"))
        Assert.AreEqual(TYPEBARCODE.PAL, screen.typeOfBarcode)
        Assert.AreEqual("במלאי", screen.lblStatus.Text)
        Assert.IsFalse(screen.btnReportAndPrint.Enabled)
        Assert.IsFalse(screen.lblApproveYitrot.Visible)
        ' Escape resets before the rescan. With the surplus box ticked, the same in-stock pallet
        ' enables reporting and the extra-box count.
        Press(screen.txtBarcodeInput, Keys.Escape)
        screen.chkTiyrotFlag.Checked = True
        Scan("2.SR1003.600")
        Assert.IsTrue(screen.btnReportAndPrint.Enabled)
        Assert.IsTrue(screen.NumUpDownNumberOfBoxesADDPAL.Enabled)
    End Sub

    <Test>
    Public Sub WrongBarcodesShowTheirMessageAndStop()
        ' Each barcode fails one check: prefix 9, no quantity part, an unknown order, three orders
        ' the data refuses for different reasons, 1000 against a 1500 standard, 1500 on a 25 roll,
        ' and a non-numeric quantity.
        Dim refusals As New Dictionary(Of String, String) From {
            {"9.SR1001.1500", "יש להקליד ברקוד קרטון/גליל או משטח חלקי להשלמה"},
            {"1.SR1001", "תקלה במבנה ברקוד שהוקלד"},
            {"1.NOPE.1500", "לא ניתן להשיג נתוני פקע"},
            {"1.SR0900.1500", "פקע ישנה"},
            {"1.SR0901.1500", "הפקע לא מסומנת כמותר לדיווח ייצור - יש לבדוק ביצוע ראש סדרה"},
            {"1.SR0902.1500", "לא ניתן לדווח לפקע לא פעילה"},
            {"1.SR1001.1000", "הכמות בקרטון של הברקוד לא תואמת את תקן המוצר רק מנהל רשאי לבצע"},
            {"5.SR1002.1500", "הכמות בקרטון של הברקוד לא תואמת את תקן המוצר רק מנהל רשאי לבצע"},
            {"1.SR1001.x", "בעיה בקריאת כמויות"}}
        For Each refusal In refusals
            ' Each case gives exactly one message, leaves reporting off and re-enables input for a
            ' rescan.
            CollectionAssert.AreEqual({refusal.Value}, Scan(refusal.Key), refusal.Key)
            Assert.IsFalse(screen.btnReportAndPrint.Enabled, refusal.Key)
            Assert.IsTrue(screen.txtBarcodeInput.Enabled, refusal.Key)
        Next
        ' A good scan afterwards still enables reporting, so no refusal leaves state behind.
        Scan("1.SR1001.1500")
        Assert.IsTrue(screen.btnReportAndPrint.Enabled)
    End Sub

    <Test>
    Public Sub OnlyAManagerPassesAnOpenPreviousPallet()
        ' A non-manager gets one box for each open-previous-pallet case, and the input is cleared
        ' but still enabled.
        StringAssert.StartsWith("המשטח הקודם קודם של משטח זה הוא משטח יתרות", Scan("1.SR0904.1500").Single())
        Assert.AreEqual("", screen.txtBarcodeInput.Text)
        StringAssert.StartsWith("המשטח האחרון שדווח לפקע זו הוא משטח חלקי", Scan("1.SR0903.1500").Single())
        Assert.AreEqual("", screen.txtBarcodeInput.Text)
        Assert.IsTrue(screen.txtBarcodeInput.Enabled)

        SetField(screen, "isManager", True)
        ' As manager, the first box is answered OK and a second asks to confirm. Cancel there
        ' clears the input, while OK accepts and locks it as after a good scan.
        Assert.AreEqual(2, Scan("1.SR0903.1500", DialogResult.OK, DialogResult.Cancel).Count)
        Assert.AreEqual("", screen.txtBarcodeInput.Text)
        CollectionAssert.Contains(Scan("1.SR0903.1500", DialogResult.OK, DialogResult.OK), "האם לאשר פעולה כמנהל?")
        Assert.IsFalse(screen.txtBarcodeInput.Enabled)
    End Sub

    <Test>
    Public Sub LeavingThePalletSurplusEmptyPutsZero()
        ' Leaving with non-numeric surplus writes 0 there and also resets the new quantity to 0.
        screen.txtPlusPAL.Text = "abc"
        screen.lblNewQnty.Text = ""
        Run(screen.txtPlusPAL, "OnLeave", EventArgs.Empty)
        Assert.AreEqual("0", screen.txtPlusPAL.Text)
        Assert.AreEqual("0", screen.lblNewQnty.Text)
    End Sub

    <Test>
    Public Sub ManagerPicksAReportTimeWithinTwoHours()
        Dim datetimeToReport As ReportDateTime = Field(screen, "datetimeToReport")
        Dim chosen = Now.AddMinutes(-30)
        SetField(screen, "isManager", True)
        Dim texts As List(Of String)
        ' The answers come in order: unparsable text, OK on its error, a time three hours back, OK
        ' on its error, then 30 minutes back, which is accepted. That gives five boxes, with the
        ' errors at 1 and 3.
        Using dialogs As New Dialogs("bad", DialogResult.OK, Now.AddHours(-3).ToString("dd/MM/yy HH:mm"), DialogResult.OK, chosen.ToString("dd/MM/yy HH:mm"))
            Run(screen, "timerCurrentTime_Tick", screen, EventArgs.Empty)
            texts = dialogs.Texts
        End Using
        Assert.AreEqual("בעייה בפורמט תאריך שעה - נסה שוב", texts(1))
        Assert.AreEqual("לא ניתן לדווח יותר משעתיים אחורה", texts(3))
        Assert.AreEqual(5, texts.Count)
        ' An accepted time stops the clock timer, colours the clock dark green and marks the
        ' report time as user-chosen.
        Assert.IsFalse(screen.timerCurrentTime.Enabled)
        Assert.AreEqual(Color.DarkGreen, screen.lblCurrentTime.ForeColor)
        Assert.IsTrue(datetimeToReport.isUserDateTime)
        Assert.AreEqual(chosen.ToString("dd/MM/yy HH:mm"), datetimeToReport.inputDateTime.ToString("dd/MM/yy HH:mm"))

        ' The next tick with a chosen time in place drops it, giving a live clock, the timer on
        ' and black text.
        Run(screen, "timerCurrentTime_Tick", screen, EventArgs.Empty)
        Assert.IsTrue(screen.timerCurrentTime.Enabled)
        Assert.IsFalse(datetimeToReport.isUserDateTime)
        Assert.AreEqual(Color.Black, screen.lblCurrentTime.ForeColor)

        ' Cancelling the only box keeps the live time.
        Using dialogs As New Dialogs(DialogResult.Cancel)
            Run(screen, "timerCurrentTime_Tick", screen, EventArgs.Empty)
            Assert.AreEqual(1, dialogs.Texts.Count)
        End Using
        Assert.IsTrue(screen.timerCurrentTime.Enabled)
        Assert.IsFalse(datetimeToReport.isUserDateTime)
        SetField(screen, "isManager", False)
    End Sub

    Private Function PrintedLabel() As String()
        ' The last two log lines are the print command and the data line it printed.
        Dim log = File.ReadAllLines("BarTender.log")
        Return {log(log.Length - 2), log(log.Length - 1)}
    End Function

    <Test>
    Public Sub ReportButtonPrintsTheCartonPalletLabel()
        Scan("1.SR1001.1500")
        Dim bartend = Path.Combine(Path.GetTempPath(), "bartend")
        ' Two copies of sleep, started under the label engine's name for 30 each, must be ended by
        ' the report: the click returns within 10 seconds and both have exited.
        File.Copy("/bin/sleep", bartend, True)
        Dim labelEngines = {Process.Start(bartend, "30"), Process.Start(bartend, "30")}
        Dim started = Now
        screen.btnReportAndPrint.PerformClick()
        Assert.Less((Now - started).TotalSeconds, 10)
        Assert.IsTrue(labelEngines.All(Function(engine) engine.HasExited))
        Dim printed = PrintedLabel()
        Assert.AreEqual("\\192.168.1.1\renvador\btw540\MoReportLabels\PALLETEHEB_PAL.btw /PRN=""""/d=c:\RIT\btw.txt /p /c=2", printed(0))
        ' The data file named in the command has its header as the second-to-last line. Fields are
        ' matched by header name, so column order does not matter.
        Dim header = File.ReadAllLines("c:\RIT\btw.txt").Reverse().Skip(1).First().Split(","c).ToList()
        Dim label = printed(1).Split(","c)
        Assert.AreEqual(header.Count, label.Length)
        Dim fieldOf = Function(name As String) label(header.IndexOf(name))
        Assert.AreEqual("רותם פלסט", fieldOf("name1"))
        Assert.AreEqual("שקית 20 ליטר", fieldOf("ProductName"))
        Assert.AreEqual("SR1001", fieldOf("moNumber"))
        Assert.AreEqual("3", fieldOf("rowsInBox"))
        ' PCNAME is the machine name plus the carton range 1-40 from the scanned box count.
        Assert.AreEqual(Environment.MachineName & " 1-40", fieldOf("PCNAME"))
        Assert.AreEqual("12", fieldOf("PALNUMBER"))
        Assert.AreEqual("MAC101", fieldOf("MAC_CODE"))
        ' Only the first six characters of barcodeDate must equal today's ddMMyy.
        Assert.AreEqual(Now.ToString("ddMMyy"), fieldOf("barcodeDate").Substring(0, 6))
        Assert.IsTrue(Jn63Krt.My.MyProject.Forms.LogPallets.Visible)
    End Sub

    <Test>
    Public Sub EnglishCustomerRollLabelCarriesLengthWeightAndCustomer()
        Scan("5.SR1002.25")
        screen.numericRollLength.Value = 1000
        screen.btnReportAndPrint.PerformClick()
        Dim printed = PrintedLabel()
        ' The roll label uses another template, ends with /c=1, and carries the 1000 length, 23
        ' weight and 50 width from earlier.
        StringAssert.Contains("\ROLLPALHEB_PAL.btw ", printed(0))
        StringAssert.EndsWith("/c=1", printed(0))
        StringAssert.Contains(",Nylon roll 50 mic,SR1002,", printed(1))
        StringAssert.Contains(",CP-55,Acme Ltd,clear.jpg,1000,23,50,0.5,0.92,", printed(1))
    End Sub

    <Test>
    Public Sub MissingLabelDataPrintsNothingAndResets()
        ' This order's barcode has no pallet label data, so it gives one box, adds nothing to the
        ' log and re-enables input.
        Scan("1.G24001.1")
        Dim printedBefore = If(File.Exists("BarTender.log"), File.ReadAllLines("BarTender.log").Length, 0)
        Using dialogs As New Dialogs()
            screen.btnReportAndPrint.PerformClick()
            CollectionAssert.AreEqual({"לא ניתן להשיג נתוני תווית משטח"}, dialogs.Texts)
        End Using
        Assert.AreEqual(printedBefore, If(File.Exists("BarTender.log"), File.ReadAllLines("BarTender.log").Length, 0))
        Assert.IsTrue(screen.txtBarcodeInput.Enabled)
    End Sub

End Class

Imports Jn63Krt

Public Class FloorTests

    ''' <summary>
    ''' A new layout is built and shown for each test and closed after it, so no drawn control
    ''' carries over between tests.
    ''' </summary>
    Private screen As FloorLayout

    <SetUp>
    Public Sub Open()
        screen = New FloorLayout()
        screen.Show()
        ' Waits until tile MAC_101 has text, so each test begins on a drawn first page rather than
        ' racing the load.
        Assert.IsTrue(WaitFor(Function() screen.MAC_101.Text <> ""))
    End Sub

    <TearDown>
    Public Sub Close()
        screen.Close()
    End Sub

    Private Sub Refresh()
        ' Invokes the refresh timer's OnTick at once, so a refresh happens in step with the
        ' asserts instead of waiting for the interval.
        Run(screen.RefreshTimer, "OnTick", EventArgs.Empty)
    End Sub

    <Test>
    Public Sub ShownPageDrawsEachMachinesOrderAndPercent()
        Assert.AreEqual("מכונה 1" & vbCrLf & "P10", screen.MAC_101.Text)
        Assert.AreEqual(screen.ActiveColor, screen.MAC_101.BackColor)
        Assert.IsTrue(screen.BAR_101.Visible)
        Assert.AreEqual(50, screen.BAR_101.Value)
        Assert.AreEqual(75, screen.BAR_102.Value)
        Assert.AreEqual("אין פקע פעילה", screen.MAC_103.Text)
        Assert.AreEqual(screen.InActiveColor, screen.MAC_103.BackColor)
        Assert.AreEqual("גריסה" & vbCrLf & "G-REGRIND", screen.MAC_GRND1.Text)
        ' The percent label is found by the machine caption plus _text, and it sits 1 pixel right
        ' of and 30 below its tile's top-left corner.
        Dim percent = screen.TabPage1.Controls("מכונה 1_text")
        Assert.AreEqual("פקע: 50%", percent.Text)
        Assert.AreEqual(New Point(screen.MAC_101.Left + 1, screen.MAC_101.Top + 30), percent.Location)
    End Sub

    <Test>
    Public Sub RefreshShowsTheShredAndDropsItFromAnIdleMachine()
        Refresh()
        Dim shred = screen.TabPage1.Controls("SHRED_101")
        Assert.AreEqual("GRND1 - G-REGRIND", shred.Text)
        Assert.IsNull(screen.TabPage1.Controls("SHRED_102"))
        ' Renames 101's orders to IDLE for one refresh. The Finally puts them back before any
        ' assert can fail, so later tests see the same data.
        GetDatatable("UPDATE VIEW_MO_MINIMAL SET WORKCNAME = 'IDLE' WHERE WORKCNAME = '101'")
        Try
            Refresh()
        Finally
            GetDatatable("UPDATE VIEW_MO_MINIMAL SET WORKCNAME = '101' WHERE WORKCNAME = 'IDLE'")
        End Try
        Assert.AreEqual("אין פקע פעילה", screen.MAC_101.Text)
        Assert.IsNull(screen.TabPage1.Controls("SHRED_101"))
    End Sub

    <Test>
    Public Sub ShredClickHandsItsScanCodeToTheReportingScreen()
        Refresh()
        ' Clicking the shred label stores its barcode on the layout and fills the reporting form's
        ' default instance as a scan of that code would.
        Run(screen.TabPage1.Controls("SHRED_101"), "OnClick", EventArgs.Empty)
        Assert.AreEqual("1.G24001.1", screen.barcode)
        Dim reporting = Jn63Krt.My.MyProject.Forms.ROTLabelPrintManager
        Assert.AreEqual("G24001", reporting.lblMoNumberValue.Text)
        Assert.AreEqual("1.G24001.1", reporting.txtBarcodeInput.Text)
        Assert.AreEqual(TYPEBARCODE.SHRED, reporting.typeOfBarcode)
        Assert.AreEqual("G1/1", reporting.lblLastPalName.Text)
        reporting.Close()
    End Sub

End Class

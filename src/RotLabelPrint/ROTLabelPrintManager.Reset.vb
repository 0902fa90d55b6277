' Returns the label-printing form to its starting state and switches the reporting controls on or
' off. resetScreen clears the scan input, sets the box count back to one, hides the yield labels,
' restarts first/last box tracking and refocuses the barcode box for the next scan. It also
' rebuilds the copy and cancel button columns of the pallet log grid. Manager mode is dropped
' unless the caller asks to keep it.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Drawing.Printing
Imports System.Runtime.CompilerServices

Partial Public Class ROTLabelPrintManager
    Dim flag As Boolean
    Private firstBox As String = "0"
    Private lastBox As String = "0"
    Private lastBox_Serial As String = ""
    Private firstBox_Serial As String = ""
    Private FULL_WEIGHT As Double = 500
    Private isManager As Boolean
    Private plusBox As Boolean
    Private timeisWithinLimitsToReport As Boolean
    Private ReadOnly lblNewBoxQnty As Object
    Private ReadOnly checkbox_firstlastneeded As Object
    Private ReadOnly CheckBox_FirstLastBox As Object
    Private ReadOnly chkFlrInventory As Object
    Private ReadOnly PalNumber As String
    Private ReadOnly lblLastBox_Meesege As Object
    Private ReadOnly lblLastBox As Object
    Property typeOfBarcode As TYPEBARCODE
    Property boxBarcode As New ScannedBarcode
    Property totalToReport As Object
    Property palleteData As New PalleteLabel
    Private totalToPrint As Object
    Private datetimeToReport As New ReportDateTime

    ''' <summary>
    ''' Pass keepManagerState True to reset the form while leaving an active manager session, its
    ''' clock timer and its clock colour untouched.
    ''' </summary>
    Public Sub resetScreen(Optional ByVal keepManagerState As Boolean = False)

        lblStatus.Text = "Goods"
        txtBarcodeInput.Enabled = True
        txtBarcodeInput.Text = ""


        NumUpDownNumberOfBoxes.Value = 1


        If Not keepManagerState Then

            isManager = False
            timerCurrentTime.Enabled = True
            lblCurrentTime.ForeColor = Color.Black

        End If

        LogPallets.picIsManger.Visible = False

        Dim printToFromSystemGrid As New DataGridViewButtonColumn
        With printToFromSystemGrid
            .Name = "PrintCOPY"
            .HeaderText = "העתק"
            .Text = "נדרש מנהל"
            .UseColumnTextForButtonValue = True
        End With
        ' Each column is removed by name and then added again, so the grid keeps a single column
        ' of that name, placed last, showing the default button text.
        LogPallets.logGrid.Columns.Remove("PrintCOPY")
        LogPallets.logGrid.Columns.Add(printToFromSystemGrid)

        Dim CancelSystemGrid As New DataGridViewButtonColumn
        With CancelSystemGrid
            .Name = "CancelRep"
            .HeaderText = "בטל דיווח"
            .Text = "נדרש מנהל"
            .UseColumnTextForButtonValue = True
        End With
        LogPallets.logGrid.Columns.Remove("CancelRep")
        LogPallets.logGrid.Columns.Add(CancelSystemGrid)

        ' Only pallet scans reset the copy button and the pallet extra count.
        If typeOfBarcode = TYPEBARCODE.PAL Then
            btnPrintCopy.Visible = False
            txtPlusPAL.Text = 0
        End If
        plusBox = False

        txtBarcodeInput.Enabled = True
        txtBarcodeInput.Focus()


        lblYITROT.Visible = False
        lblCancelYitrot.Visible = False
        lblApproveYitrot.Visible = False

        ' Box range tracking restarts from zero, but the serial fields keep their values.
        firstBox = 0
        lblFirstBox.Text = "0"
        lastBox = 0

    End Sub

    ''' <summary>
    ''' Turns the controls that report the scanned goods on or off.
    ''' </summary>
    Private Sub enableControls(ByVal enable As Boolean)
        ' The same flag goes to all six controls in this array.
        For Each reportControl As Control In {NumUpDownNumberOfBoxes, NumUpDownNumberOfBoxesADDPAL, numericRollLength, txtPlus, txtPlusPAL, btnReportAndPrint}
            reportControl.Enabled = enable
        Next
    End Sub

    ''' <summary>
    ''' Moves focus forward through tab stops, including nested controls, wrapping around after the
    ''' last one.
    ''' </summary>
    Private Sub NextControl_KeyDown(sender As Object, e As KeyEventArgs)
        SelectNextControl(ActiveControl, True, True, True, True)
    End Sub

End Class

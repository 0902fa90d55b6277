Imports Jn63Krt
Namespace Global.Jn63Krt
Partial Public Class ROTLabelPrintManager

    ''' <summary>
    ''' Weight estimate from roll length, thickness and width (both divided by 10), gravity, times
    ''' 100 and divided by 1000. Example: length 100, THICK 50, WIDTH 1000, GRAVITY 0.92 gives 4600,
    ''' shown as "4,600", which is then checked against the roll standard.
    ''' </summary>
    Private Sub numericRollLength_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)

        Dim tryWeight As Double = CDbl(numericRollLength.Value) * 100 * (CDbl(palleteData.THICK) / 10) * (CDbl(palleteData.WIDTH) / 10) * CDbl(palleteData.GRAVITY) / 1000
        If tryWeight > 1 Then
            lblWeightValue.Text = Format(tryWeight, "##,##")
        Else
            lblWeightValue.Text = "0"
        End If

        ' The limit is 15% above lblRollStd. With a standard of 4000 the limit is 4600, so a
        ' weight of exactly 4600 still gets the green status. This relies on the formatted text in
        ' lblWeightValue parsing back to a number.
        If CDbl(lblWeightValue.Text) <= CDbl(lblRollStd.Text) * 1.15 Then
            lblRollAlert.Text = "תקין"
            lblRollAlert.ForeColor = Color.Green
        Else
            lblRollAlert.Text = "נדרש אישור מנהל לדיווח בחריגה של 15%"
            lblRollAlert.ForeColor = Color.Red
        End If

    End Sub
    ''' <summary>
    ''' Repeats the KeyUp calculation, so the value is recomputed both on keystrokes and on spinner
    ''' changes.
    ''' </summary>
    Private Sub numericRollLength_ValueChanged(sender As Object, e As EventArgs)

        Dim tryWeight As Double = CDbl(numericRollLength.Value) * 100 * (CDbl(palleteData.THICK) / 10) * (CDbl(palleteData.WIDTH) / 10) * CDbl(palleteData.GRAVITY) / 1000
        If tryWeight > 1 Then
            lblWeightValue.Text = Format(tryWeight, "##,##")
        Else
            lblWeightValue.Text = "1"
        End If


        If CDbl(lblWeightValue.Text) <= CDbl(lblRollStd.Text) * 1.15 Then
            lblRollAlert.Text = "תקין"
            lblRollAlert.ForeColor = Color.Green
        Else
            lblRollAlert.Text = "נדרש אישור מנהל לדיווח בחריגה של 15%"
            lblRollAlert.ForeColor = Color.Red
        End If

    End Sub
    Private Sub txtBarcodeinput_KeyUp(sender As Object, e As KeyEventArgs)

        ' Escape clears the screen without submitting. Enter runs the same barcode check that
        ' txtForEZbarcode triggers.
        If e.KeyCode = Keys.Escape Then resetScreen(False)
        If e.KeyCode = Keys.Enter Then checkBarcode()

    End Sub
    Private Sub txtPlusPAL_Leave(sender As Object, e As EventArgs)

        ' Non-numeric text is reset to "0" here because setPalleteData later applies CDbl to
        ' txtPlusPAL.Text.
        If IsNumeric(txtPlusPAL.Text) = False Then txtPlusPAL.Text = "0"
        If IsNumeric(lblNewQnty.Text) = False Then lblNewQnty.Text = "0"

    End Sub
    ''' <summary>
    ''' Loads label data for boxBarcode.moNumber into palleteData. Returns False when the view has
    ''' no row, or when a roll lacks numeric dimensions.
    ''' </summary>
    Public Function setPalleteData() As Boolean

        Dim result As Boolean = False


        Dim query As String = "SELECT * FROM VIEW_PALLETE_LABEL_DATA WHERE MONUMBER='" & boxBarcode.moNumber & "'"

        Dim data As DataTable = GetDatatable(query)


        If data.Rows.Count = 0 Then

            result = False
        Else


            ' firstBox and lastBox are loaded from the database only while they are still zero, so
            ' values that are already set are kept.
            If firstBox = 0 Then firstBox = data(0)("ROTL_FIRSTBOX").ToString
            If lastBox = 0 Then lastBox = data(0)("ROTL_LASTBOX").ToString

            palleteData.name1 = data(0)("NAME1").ToString
            palleteData.name2 = data(0)("NAME2").ToString
            palleteData.name3 = data(0)("NAME3").ToString

            palleteData.productNumber = data(0)("PRODUCTNUMBER").ToString
            palleteData.ProductName = data(0)("PRODUCTNAME").ToString.Replace(",", " ")
            palleteData.ProductEName = data(0)("EPRODUCTNAME").ToString.Replace(",", " ")
            palleteData.moNumber = data(0)("MONUMBER").ToString

            palleteData.labelCopies = data(0)("LABELCOPIES").ToString

            If typeOfBarcode = TYPEBARCODE.PAL Then
                ' Pallet box count adds partial boxes from the unfinished pallet. Example: 5 new
                ' boxes plus 30 units in a pallet at 60 per box gives 5.5.
                palleteData.totalBoxes = NumUpDownNumberOfBoxesADDPAL.Value + (CDbl(boxBarcode.qntyInNotFinishedPallet) / CDbl(boxBarcode.qntyInBOX))

                If lblTotalValueADDPAL.Text = "" Then lblTotalValueADDPAL.Text = "0"

                palleteData.palleteQnty = CDbl(lblTotalValueADDPAL.Text) + boxBarcode.qntyInNotFinishedPallet + CDbl(txtPlusPAL.Text)


            Else
                palleteData.totalBoxes = NumUpDownNumberOfBoxes.Value
                palleteData.palleteQnty = Format(CDbl(lblTotalValue.Text) + CDbl(txtPlus.Text), "##,##")


            End If

            palleteData.qntyInBox = CDbl(boxBarcode.qntyInBOX)
            palleteData.qntyInRow = data(0)("QNTYINROW").ToString
            palleteData.WEIGHT = CDbl(lblWeightValue.Text)
            palleteData.LENGTH = numericRollLength.Value
            palleteData.WIDTH = data(0)("WIDTH").ToString
            palleteData.THICK = data(0)("THICK").ToString
            palleteData.GRAVITY = data(0)("GRAVITY").ToString


            If typeOfBarcode = TYPEBARCODE.ROLL Then

                ' The check runs after most palleteData fields have already been filled. On
                ' failure the function returns False without clearing them.
                If Not (IsNumeric(palleteData.WIDTH) And IsNumeric(palleteData.THICK) And IsNumeric(palleteData.GRAVITY)) Then
                    MsgBox("חסרים נתוני גליל כדי לתרגם אורך למשקל")
                    result = False
                    Return result
                End If
            End If

            ' A zero units-per-row means one row per box. Otherwise rows = qntyInBox / qntyInRow,
            ' so 120 / 40 gives 3.
            If CDbl(palleteData.qntyInRow) = 0 Then
                palleteData.rowsInBox = 1

            Else
                palleteData.rowsInBox = palleteData.qntyInBox / CDbl(palleteData.qntyInRow)

            End If

            ' A result below one row, such as 30 / 40, is raised to 1.
            If palleteData.rowsInBox < 1 Then palleteData.rowsInBox = 1

            Dim dateAndTime As DateTime
            ' A date chosen by the user overrides the current time. Both the displayed time and
            ' the compact barcode date come from this same moment.
            If datetimeToReport.isUserDateTime Then
                dateAndTime = datetimeToReport.inputDateTime
            Else
                dateAndTime = Now
            End If
            palleteData.time = dateAndTime.ToString("HH:mm")
            palleteData.barcodeDate = dateAndTime.ToString("ddMMyyHHmm")

            Dim queryIsEnglish As String = "SELECT * FROM ROTL_ISMOENGLISH WHERE SERIALNAME='" & data(0)("MONUMBER") & "'"

            Dim dataIsEnglish As DataTable = GetDatatable(queryIsEnglish)

            ' With no matching row in ROTL_ISMOENGLISH, the label defaults to Hebrew with no
            ' customer details. Otherwise it is Hebrew only when ISENGLISH is "N".
            If dataIsEnglish.Rows.Count = 0 Then
                palleteData.customerItemNumber = ""
                palleteData.customerName = ""
                palleteData.isHebrew = True
                palleteData.isCustomer = False
            Else
                palleteData.customerItemNumber = dataIsEnglish(0)("CUSTPARTNAME").ToString
                palleteData.customerName = dataIsEnglish(0)("CUSTDES").ToString
                palleteData.isHebrew = dataIsEnglish(0)("ISENGLISH") = "N"

                palleteData.isCustomer = dataIsEnglish(0)("ISCUST") = "Y"
            End If

            palleteData.inProgressPallet = data(0)("INPROGRESS") = 1

            ' PLUSBOX stays unchanged for roll barcodes.
            If typeOfBarcode = TYPEBARCODE.BOX Then palleteData.PLUSBOX = txtPlus.Text
            If typeOfBarcode = TYPEBARCODE.PAL Then palleteData.PLUSBOX = txtPlusPAL.Text

            palleteData.machineCode = data(0)("MAC_NAME")
            result = True

        End If

        Return result
    End Function
    ''' <summary>
    ''' Runs a barcode supplied by code as if it had been typed and submitted. The screen is reset
    ''' first so that earlier input does not carry over.
    ''' </summary>
    Sub txtForEZbarcode(ByVal txt As String)

        resetScreen(False)
        txtBarcodeInput.Text = txt
        checkBarcode()

    End Sub
End Class
End Namespace

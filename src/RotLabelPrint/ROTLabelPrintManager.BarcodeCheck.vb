' Validates a scanned barcode against its production-order row and prepares the label-printing
' form for the kind of item scanned. The first character selects the kind: box or shred, pallet,
' or roll. The order row from VIEW_MO and the pallet status from VIEW_PALLETS drive a chain of
' checks, and each failure shows a message and stops. A passing scan fills quantity, weight and
' label fields, moves focus to the next input for that kind, and ends by setting flag to True. The
' order number, pallet barcode and box quantity are read from boxBarcode, which this routine never
' assigns apart from allBarcode and dotLocation.
Imports System.Runtime.InteropServices
Imports System.Timers

Partial Public Class ROTLabelPrintManager

    ''' <summary>
    ''' Each rejection after the first-character test calls enableControls(False) before leaving,
    ''' except the two manager-override checks, which clear and refocus the input instead.
    ''' </summary>
    Sub checkBarcode()
        enableControls(True)
        If Not (Mid(txtBarcodeInput.Text, 1, 1) = "1" Or Mid(txtBarcodeInput.Text, 1, 1) = "5" Or Mid(txtBarcodeInput.Text, 1, 1) = "2") Then
            MsgBox("יש להקליד ברקוד קרטון/גליל או משטח חלקי להשלמה")
            enableControls(False)
            Exit Sub
        End If

        boxBarcode.allBarcode = txtBarcodeInput.Text
        ' The dot search starts at index 2, or at the text's end if it is shorter, so a dot in the
        ' first two characters is ignored. For "1A.5" the search starts at index 2 and finds the
        ' dot there.
        boxBarcode.dotLocation = boxBarcode.allBarcode.IndexOf(".", Math.Min(2, boxBarcode.allBarcode.Length))

        If boxBarcode.dotLocation = -1 Then
            MsgBox("תקלה במבנה ברקוד שהוקלד")
            enableControls(False)
            Exit Sub

        End If

        Dim barType As String
        Dim strSql As String


        Dim moTable As DataTable
        Dim palletStatusTable As DataTable
        barType = Mid(txtBarcodeInput.Text, 1, 1)

        ' The first-character test above leaves only "1", "2" and "5", so one of these cases
        ' always sets typeOfBarcode.
        Select Case barType
            Case "1"

                If boxBarcode.moNumber.StartsWith("G") Then
                    typeOfBarcode = TYPEBARCODE.SHRED

                Else
                    typeOfBarcode = TYPEBARCODE.BOX

                End If
            Case "2"

                typeOfBarcode = TYPEBARCODE.PAL
                lblApproveYitrot.Visible = True
            Case "5"

                typeOfBarcode = TYPEBARCODE.ROLL

        End Select

        ' Apostrophes are doubled so the values can be placed inside the quoted SQL literals.
        strSql = "SELECT * FROM VIEW_MO WHERE SERIALNAME='" & Replace(boxBarcode.moNumber, "'", "''") & "'"
        moTable = GetDatatable(strSql)
        palletStatusTable = GetDatatable("select status from VIEW_PALLETS where id = '" & Replace(boxBarcode.palletBarcode, "'", "''") & "'")


        If moTable.Rows.Count = 0 Then
            MsgBox("לא ניתן להשיג נתוני פקע")
            enableControls(False)
            Exit Sub
        End If
        ' A closed order blocks only box scans, while an inactive order blocks box and roll scans.
        ' The report-allowed flag must be "Y" for every kind.
        If moTable(0)("CLOSED") = "C" And typeOfBarcode = TYPEBARCODE.BOX Then

            MsgBox("פקע ישנה", vbCritical)
            enableControls(False)
            Exit Sub
        End If
        If moTable(0)("ROTL_ALLOWREPORT") <> "Y" Then
            MsgBox("הפקע לא מסומנת כמותר לדיווח ייצור - יש לבדוק ביצוע ראש סדרה", vbCritical)
            enableControls(False)
            Exit Sub
        End If
        If moTable(0)("ROTL_ISACTIVE") <> "Y" And (typeOfBarcode = TYPEBARCODE.BOX Or typeOfBarcode = TYPEBARCODE.ROLL) Then

            MsgBox("לא ניתן לדווח לפקע לא פעילה", vbCritical)
            enableControls(False)
            Exit Sub
        End If

        ' PACKQUANT is divided by 1000, so 500000 gives a full weight of 500.
        FULL_WEIGHT = moTable(0)("PACKQUANT") / 1000

        bigbagQuant.Value = FULL_WEIGHT

        chBigbagFull.Checked = True


        lblRollCOEF.Text = ""

        lblRollCOEF.Text = moTable.Rows(0)("ROLL_COEF")


        If typeOfBarcode = TYPEBARCODE.PAL Or typeOfBarcode = TYPEBARCODE.ROll_PAL Or typeOfBarcode = TYPEBARCODE.SHRED Then
            ' Pallet and shred scans count as one unit and skip the quantity check.
            boxBarcode.qntyInBOX = 1
        Else

            If Not IsNumeric(boxBarcode.qntyInBOX) Then
                MsgBox("בעיה בקריאת כמויות")
                Call enableControls(False)
                Exit Sub
            End If
            ' Boxes must match PACKQUANT exactly, and rolls must match PACKQUANT/1000. With
            ' PACKQUANT 25000, a roll barcode must carry 25.
            If (boxBarcode.qntyInBOX <> moTable(0)("PACKQUANT") And typeOfBarcode <> TYPEBARCODE.ROLL) Or (boxBarcode.qntyInBOX <> moTable(0)("PACKQUANT") / 1000 And typeOfBarcode = TYPEBARCODE.ROLL) Then

                MsgBox("הכמות בקרטון של הברקוד לא תואמת את תקן המוצר רק מנהל רשאי לבצע")
                Call enableControls(False)
                Exit Sub

            End If

        End If

        ' A null pack count means one pack per pallet, and a non-numeric value falls back to 20.
        If IsDBNull(moTable(0)("PACKSINPALLET")) Then
            boxBarcode.boxesInPallet = 1
        Else

            If Not IsNumeric(moTable(0)("PACKSINPALLET")) Then
                MsgBox("לא מוגדר לפריט כמות אריזות במשטח פריוריטי ,המערכת תציע 20 כברירת מחדל")
                boxBarcode.boxesInPallet = 20

            Else
                boxBarcode.boxesInPallet = moTable(0)("PACKSINPALLET")

            End If

        End If
        boxBarcode.productNumber = moTable(0)("PARTNUMBER")
        boxBarcode.productName = moTable(0)("PARTNAME")
        lblMoNumberValue.Text = boxBarcode.moNumber

        lblLastTimeValue.Text = moTable(0)("LASTTIME")
        ' The flag is always True here, so the focus step below depends only on the barcode kind.
        timeisWithinLimitsToReport = True

        Select Case typeOfBarcode
            Case TYPEBARCODE.ROLL
                lblRemainValue.Text = Format(CDbl(moTable(0)("REMAIN_QUANT")), "##,##") & " קג || " & Format(CDbl(moTable(0)("REMAIN_PALS")), "#,##") & " גלילים"


                lblRollStd.Text = Format(CDbl(boxBarcode.qntyInBOX), "##,##")

                NumUpDownNumberOfBoxes.Value = boxBarcode.boxesInPallet
                ' The "##,##" format groups thousands. For example, 12 per box times 40 boxes
                ' gives "480".
                lblTotalValue.Text = Format(CDbl(boxBarcode.qntyInBOX) * CDbl(NumUpDownNumberOfBoxes.Value), "##,##")
            Case TYPEBARCODE.BOX

                NumUpDownNumberOfBoxes.Value = boxBarcode.boxesInPallet
                lblTotalValue.Text = Format(CDbl(boxBarcode.qntyInBOX) * CDbl(NumUpDownNumberOfBoxes.Value), "##,##")

                If Not CDbl(lblRollCOEF.Text) = 0.0 Then
                    ' Required roll amount is total/1000 × coefficient. For example, a total of
                    ' 12,000 with coefficient 2.5 gives 30.
                    lblROLLReq.Text = Format(CDbl(lblTotalValue.Text) / 1000 * CDbl(lblRollCOEF.Text), "##,##")
                End If


                txtPlus.Text = "0"

            Case TYPEBARCODE.PAL

                txtPlus.Text = "0"
                btnPrintCopy.Visible = isManager
                lblYITROT.Visible = False
            Case TYPEBARCODE.ROll_PAL
                Dim lengthOfRoll As Double
                lengthOfRoll = 10619
                lblRollPalLength.Text = Format(lengthOfRoll, "##,##")

        End Select

        Dim ROTLAPPROVEREQ As String
        ' On pallet scans the approval label, the extra-boxes input and the report button follow
        ' the checkbox state. A missing VIEW_PALLETS row shows a not-in-stock status.
        If typeOfBarcode = TYPEBARCODE.PAL Or typeOfBarcode = TYPEBARCODE.ROll_PAL Then
            lblApproveYitrot.Visible = chkTiyrotFlag.Checked
            NumUpDownNumberOfBoxesADDPAL.Enabled = chkTiyrotFlag.Checked
            btnReportAndPrint.Enabled = chkTiyrotFlag.Checked

            If palletStatusTable.Rows.Count = 0 Then
                lblStatus.Text = "לא במלאי"
            Else
                lblStatus.Text = palletStatusTable.Rows(0)(0)

            End If

        Else
            lblLastPalName.Text = moTable(0)("LASTPAL")

        End If
        ' Box scans are held while the previous pallet is marked with the ROW3YITROT flag. A
        ' manager may continue by pressing OK, and anyone else gets a cleared, refocused input.
        If typeOfBarcode = typeOfBarcode.BOX And moTable(0)("ROW3YITROT") = "Y" Then
            MsgBox("המשטח הקודם קודם של משטח זה הוא משטח יתרות - יש לסיים אותו לפני דיווח משטח נוסף")

            If (isManager) Then
                If MsgBox("האם לאשר פעולה כמנהל?", MsgBoxStyle.OkCancel, "אישור מנהל") = MsgBoxResult.Ok Then
                Else
                    txtBarcodeInput.Text = ""

                    txtBarcodeInput.Focus()
                    Exit Sub
                End If
            Else
                txtBarcodeInput.Text = ""

                txtBarcodeInput.Focus()
                Exit Sub
            End If
        End If
        ' The same manager override applies when the last pallet for this order is marked not
        ' full.
        If typeOfBarcode = typeOfBarcode.BOX And moTable(0)("LAST_IS_FULL") = "N" Then
            MsgBox("המשטח האחרון שדווח לפקע זו הוא משטח חלקי שיש לדווח עבורו השלמת יתרה" & vbNewLine & _
           " אנא בצע השלמת מלאי למשטח האחרון לפני דיווח משטח חדש" & vbNewLine & "מנהל יכול לבצע דיווח למשטח מלא חדש")
            If (isManager) Then
                If MsgBox("האם לאשר פעולה כמנהל?", MsgBoxStyle.OkCancel, "אישור מנהל") = MsgBoxResult.Ok Then

                Else
                    txtBarcodeInput.Text = ""

                    txtBarcodeInput.Focus()

                    Exit Sub
                End If
            Else

                txtBarcodeInput.Text = ""

                txtBarcodeInput.Focus()

                Exit Sub
            End If

        End If

        txtBarcodeInput.Enabled = False


        If (timeisWithinLimitsToReport And typeOfBarcode <> TYPEBARCODE.ROll_PAL) Then
            txtBarcodeInput.Enabled = False
            Select Case typeOfBarcode
                Case TYPEBARCODE.ROLL
                    numericRollLength.Focus()
                    ' Roll scans also need pallet label data, and failing to get it aborts the
                    ' scan.
                    If Not setPalleteData() Then
                        MsgBox("לא ניתן להשיג נתוני תווית משטח")
                        enableControls(False)
                        Exit Sub
                    End If
                Case TYPEBARCODE.BOX
                    NumUpDownNumberOfBoxes.Focus()
                Case TYPEBARCODE.PAL
                    NumUpDownNumberOfBoxesADDPAL.Focus()
            End Select

        Else
            txtBarcodeInput.Focus()
            txtBarcodeInput.Text = ""

        End If
        If typeOfBarcode = TYPEBARCODE.BOX Then
            ' firstBox is set to 0 only when it is empty. lastBox is reset on every box scan.
            If firstBox = "" Then firstBox = 0
            lblFirstBox.Text = firstBox
            lastBox = 0
        End If

        ROTLAPPROVEREQ = moTable.Rows(0)("ROTL_APPRVREQ")

        ' Reached only when every check above passed.
        flag = True
    End Sub

End Class

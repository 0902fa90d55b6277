' Handles the pallet-label steps of the label print manager form, all working on shared form
' state: palleteData, typeOfBarcode and datetimeToReport. The timer tick handler lets a manager
' stop the live clock and enter a report time. That time is stored in datetimeToReport.
' clickLogPallet first needs setPalleteData to succeed. It then builds one comma-separated record
' from palleteData and on-screen labels, writes it under a header line to a data file, and has the
' label application print it with a chosen template. After printing it shows the pallet log. The
' key handler maps Escape to a screen reset and Enter to moving to the next control.
Imports System.IO

Partial Public Class ROTLabelPrintManager

    ''' <summary>
    ''' For non-managers every tick forces the clock on and clears any user time. For managers each
    ''' tick flips the timer, and only the tick that turns it off opens the time prompt.
    ''' </summary>
    Private Sub timerCurrentTime_Tick(sender As Object, e As EventArgs)
        Dim currentTime As Date = Now()
        Dim reportToAuto As Integer = 2
        ' Now minus two hours, used only in the prompt text as the earliest time allowed.
        currentTime = currentTime.AddHours(reportToAuto * (-1))
        If isManager Then
            timerCurrentTime.Enabled = Not timerCurrentTime.Enabled

            If timerCurrentTime.Enabled = False Then
                datetimeToReport.isUserDateTime = True
                While True
                    Dim tempTime As Date
                    ' Repeats until the user enters an accepted time or an empty answer, which
                    ' restores the live clock.
                    Dim userChooseTime = InputBox("לא ניתן לדווח לפני " & currentTime, "פורמט דיווח DD/MM/YY HH:MM", "")
                    If userChooseTime = "" Then
                        timerCurrentTime.Enabled = True
                        lblCurrentTime.ForeColor = Color.Black
                        lblShift.ForeColor = Color.Black
                        datetimeToReport.isUserDateTime = False
                        Exit While
                    End If
                    Try
                        ' Input must match dd/MM/yy HH:mm exactly, for example "05/03/24 14:30". A
                        ' null provider means the current culture is used, and a mismatch throws
                        ' and asks again.
                        tempTime = DateTime.ParseExact(userChooseTime, "dd/MM/yy HH:mm", Nothing)
                    Catch ex As Exception
                        MsgBox("בעייה בפורמט תאריך שעה - נסה שוב")
                        Continue While
                    End Try

                    ' DateDiff by hour counts hour boundaries crossed. From 12:10 to 14:05 it
                    ' gives 2 and is accepted. From 11:59 to 14:00 it gives 3 and is rejected.
                    If DateDiff(DateInterval.Hour, tempTime, Now()) > reportToAuto Then
                        MsgBox("לא ניתן לדווח יותר משעתיים אחורה")
                    Else
                        lblCurrentTime.Text = tempTime
                        ' Green labels mark that a user time replaces the clock. The time and
                        ' current shift are stored for reporting.
                        lblCurrentTime.ForeColor = Color.DarkGreen
                        lblShift.ForeColor = Color.DarkGreen
                        datetimeToReport.isUserDateTime = True
                        datetimeToReport.inputDateTime = tempTime
                        datetimeToReport.inputShift = lblShift.Text
                        Exit While
                    End If
                End While
            Else
                timerCurrentTime.Enabled = True
                lblCurrentTime.ForeColor = Color.Black
                lblShift.ForeColor = Color.Black
                datetimeToReport.isUserDateTime = False
            End If
        Else
            timerCurrentTime.Enabled = True
            lblCurrentTime.ForeColor = Color.Black
            lblShift.ForeColor = Color.Black
            datetimeToReport.isUserDateTime = False
        End If

    End Sub

    Public Sub clickLogPallet(sender As Object, e As EventArgs)
        If Not setPalleteData() Then
            MsgBox("לא ניתן להשיג נתוני תווית משטח")
            resetScreen(False)
        Else
            palleteData.totalBoxes = lblAlredyBoxQnty.Text
            palleteData.palleteQnty = boxBarcode.qntyInNotFinishedPallet
            ' barcodeDate is read as ddMMyyHHmm with 1-based Mid. For example "0503241430" becomes
            ' 5 March 2024 at 14:30. Invalid parts make the Date constructor throw.
            Dim barcodeDate As Date = New Date("20" & Mid(palleteData.barcodeDate, 5, 2),
                      Mid(palleteData.barcodeDate, 3, 2),
                      Mid(palleteData.barcodeDate, 1, 2),
                      Mid(palleteData.barcodeDate, 7, 2),
                      Mid(palleteData.barcodeDate, 9, 2), 0)
            palleteData.time = barcodeDate.ToString("HH:mm")
            palleteData.barcodeDate = barcodeDate.ToString("ddMMyyHHmm")
            ' Each field is appended in the same order as the header names written below.
            Dim labelLayout As String = palleteData.name1
            labelLayout += "," & palleteData.name2
            labelLayout += "," & palleteData.name3
            labelLayout += "," & palleteData.productNumber

            Dim bartendPath As String
            ' Hebrew labels use the roll template for ROLL and ROll_PAL, and otherwise choose by
            ' in-progress state. Non-Hebrew labels use the roll template only for ROLL. Both
            ' languages fill the ProductName column, each with its own product name.
            If palleteData.isHebrew Then
                If typeOfBarcode = TYPEBARCODE.ROLL Or typeOfBarcode = TYPEBARCODE.ROll_PAL Then
                    bartendPath = "ROLLPALHEB_PAL.btw"
                Else
                    If palleteData.inProgressPallet Then
                        bartendPath = "PALLETEHEB_INPROG_PAL.btw"
                    Else
                        bartendPath = "PALLETEHEB_PAL.btw"
                    End If
                End If

                labelLayout += "," & palleteData.ProductName
            Else
                If typeOfBarcode = TYPEBARCODE.ROLL Then
                    bartendPath = "ROLLPALHEB_PAL.btw"
                Else
                    bartendPath = "PALLETEENG_PAL.btw"
                End If
                labelLayout += "," & palleteData.ProductEName
            End If

            labelLayout += "," & palleteData.moNumber
            labelLayout += "," & palleteData.palleteQnty
            labelLayout += "," & palleteData.totalBoxes
            ' Format "###" drops decimals after rounding, and a zero gives an empty string. That
            ' is why a zero qntyInRow is written as an explicit 0.
            labelLayout += "," & Format(CDbl(palleteData.rowsInBox), "###")
            If palleteData.qntyInRow <> 0 Then
                labelLayout += "," & Format(CDbl(palleteData.qntyInRow), "###")
            Else
                labelLayout += ",0"
            End If

            labelLayout += "," & Format(CDbl(palleteData.qntyInBox), "###")
            labelLayout += "," & palleteData.barcodeDate
            labelLayout += "," & palleteData.fixedDate

            labelLayout += "," & palleteData.stars

            labelLayout += "," & palleteData.time

            labelLayout += "," & palleteData.shift

            ' Non-customer pallets leave the customerItemNumber and customerName columns empty.
            If palleteData.isCustomer Then
                labelLayout += "," & palleteData.customerItemNumber
                labelLayout += "," & palleteData.customerName
            Else
                labelLayout += ",,"
            End If


            labelLayout += ",clear.jpg"
            ' For roll pallets the length comes from the on-screen value and WEIGHT is left empty.
            If typeOfBarcode = TYPEBARCODE.ROll_PAL Then
                labelLayout += "," & Format(CDbl(lblRollPalLength.Text), "###") ''length
                labelLayout += ","
            Else
                labelLayout += "," & palleteData.LENGTH
                labelLayout += "," & palleteData.WEIGHT
            End If
            labelLayout += "," & palleteData.WIDTH
            labelLayout += "," & palleteData.THICK
            labelLayout += "," & palleteData.GRAVITY

            labelLayout += "," & palleteData.workerNameForLabel

            ' The PCNAME column holds the machine name plus the first-to-last box range.
            labelLayout += "," & Environment.MachineName & " " & firstBox & "-" & lastBox

            labelLayout += "," & palleteData.PLUSBOX
            ' DB is empty. REQUESTED, REPORTED and BATCH are empty for roll pallets and 0
            ' otherwise.
            labelLayout += ","
            If typeOfBarcode = TYPEBARCODE.ROll_PAL Then
                labelLayout += ","
                labelLayout += ","
                labelLayout += ","
            Else
                labelLayout += ",0"
                labelLayout += ",0"
                labelLayout += ",0"
            End If

            ' TYPE is Copy for each of the four listed types. Any other type appends nothing.
            Select Case typeOfBarcode
                Case TYPEBARCODE.ROLL
                    labelLayout += ",Copy"
                Case TYPEBARCODE.BOX
                    labelLayout += ",Copy"
                Case TYPEBARCODE.ROll_PAL
                    labelLayout += ",Copy"
                Case TYPEBARCODE.PAL
                    labelLayout += ",Copy"
            End Select

            ' IndexOf is 0-based and Mid is 1-based, so adding 2 starts just after the first
            ' slash. For example "12/34" gives "34". With no slash, IndexOf returns -1 and the
            ' whole text is used.
            labelLayout += "," & Mid(lblLastPalName.Text, lblLastPalName.Text.IndexOf("/") + 2) '' כאן חייב להיות את מתוך המשטח של 2 ריכז 
            labelLayout += "," & palleteData.machineCode

            ' Opened in append mode with Unicode encoding, so earlier content in the file stays.
            Dim sw As New StreamWriter("c:\RIT\btw.txt", True, System.Text.Encoding.Unicode)
            If bartendPath = "ACTNAME_BOX.btw" Then
                sw.WriteLine(labelLayout.Replace(",", Chr(9)))
            Else
                ' Adding or moving a field needs the same change here and in the record built
                ' above.
                sw.WriteLine("name1,name2,name3,productNumber,ProductName,moNumber,palleteQnty,totalBoxes,rowsInBox,qntyInRow,qntyInBox,barcodeDate,fixedDate,stars,time,shift,customerItemNumber,customerName,picname,LENGTH,WEIGHT,WIDTH,THICK,GRAVITY,WORKERNAME,PCNAME,PLUSBOX,DB,REQUESTED,REPORTED,BATCH,TYPE,PALNUMBER,MAC_CODE")
                sw.WriteLine(labelLayout)
            End If
            sw.Close()
            Dim copiesLabel As String = palleteData.labelCopies
            ' Late-bound COM object. The command opens the chosen template, reads data from the
            ' file written above, prints, and sets the copy count from labelCopies.
            Dim shell As Object = CreateObject("BarTender.Application")
            shell.CommandLine("\\192.168.1.1\renvador\btw540\MoReportLabels\" & bartendPath & " /PRN=""""/d=c:\RIT\btw.txt /p /c=" & copiesLabel)
            Dim btwcount As Integer = 0

            ' Polls every 500 ms. From the 10th poll on, about 5 seconds in, the first process named
            ' bartend is killed at each poll, until none remain, so the pallet log opens only after
            ' printing ends.
            While Process.GetProcessesByName("bartend").Count > 0
                Threading.Thread.Sleep(500)
                btwcount = btwcount + 1
                If btwcount >= 10 Then
                    Process.GetProcessesByName("bartend")(0).Kill()
                End If
            End While
            ' The pallet log is shown only once the print processes are gone.
            If LogPallets.IsAccessible Then
                LogPallets.Show()
            End If
        End If
    End Sub

    Private Sub textBox_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Escape
                resetScreen(False)
            Case Keys.Enter
                ' The key event args are passed as both the sender and the args.
                NextControl_KeyDown(e, e)
        End Select
    End Sub

End Class

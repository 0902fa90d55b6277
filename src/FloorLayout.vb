' Shows a floor plan of machines spread over the tab pages of HADPASA. Each label named MAC_<id>
' is captioned and coloured from the matching VIEW_MO_MINIMAL row for work center <id>. drawScreen
' runs once per page when the form is shown: it fills MACS with each machine's screen name,
' position, tab and progress, then adds a percentage caption for each slot on that page.
' updateScreenShreds re-reads the view for all pages, refreshing captions, bars and MACS, and
' adds, moves or removes a clickable SHRED_<id> label under each machine. Clicking a shred label
' passes a barcode built from the shred's serial name to ROTLabelPrintManager.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Security.AccessControl

Public Class FloorLayout
    ''' <summary>
    ''' These are declared without a type, so they hold Color values as Object. InActiveColor marks
    ''' machines with no active row and ActiveColor marks those with one.
    ''' </summary>
    Public SelectedColor = Color.LightSteelBlue, UnSelectCOlor = Color.DarkSalmon, ActiveColor = Color.GreenYellow, InActiveColor = Color.HotPink, PREV_COLOR = Color.GreenYellow
    ''' <summary>
    ''' ShredLabel_Click sets this to the last barcode it built, just before handing it to
    ''' ROTLabelPrintManager.
    ''' </summary>
    Public barcode As String = ""


    ''' <summary>
    ''' The array is indexed by the numeric machine id taken from the label name, so ids must
    ''' convert to integers from 0 to 1000. Slots that are never written keep their default values,
    ''' with tab left as Nothing.
    ''' </summary>
    Public MACS(1000) As MachineSlot

    ''' <summary>
    ''' Holds one machine's last drawn state and is shared by drawScreen and updateScreenShreds. The
    ''' tab field stores the TabPage name, which is used to find the page again when captions are
    ''' drawn.
    ''' </summary>
    Structure MachineSlot
        Public id As String
        Public name As String
        Public location As Point
        Public serialpercent As Integer
        Public serialPercentBackground As Color
        Public tab As String
        Public shredName As String
        Public shredPart As String
        Public shredLocation As Point
    End Structure

    Private index As Integer
    Private lblMessege As Object

    Private Sub updateScreenMACsText()
        For Each page As TabPage In HADPASA.TabPages
            For Each ctrl As Control In page.Controls
                If TypeOf ctrl Is Label AndAlso ctrl.Name.StartsWith("MAC") Then

                End If

            Next

        Next
    End Sub
    Sub updateScreenShreds()
        ' The view is read once per refresh and then filtered in memory for each label, so one
        ' query serves every page.
        Dim dt As DataTable = GetDatatable("SELECT * FROM VIEW_MO_MINIMAL")
        For Each page As TabPage In HADPASA.TabPages
            For Each ctrl As Control In page.Controls
                If TypeOf ctrl Is Label AndAlso ctrl.Name.StartsWith("MAC") Then
                    Dim lblName As String = ctrl.Name
                    ' The id is the text after the first underscore, so MAC_12 gives 12. A name
                    ' without an underscore gives an empty id, which matches no row.
                    Dim underscorePos As Integer = lblName.IndexOf("_"c)
                    Dim macid As String = If(underscorePos >= 0, lblName.Substring(underscorePos + 1), String.Empty)
                    Dim dataRows As DataRow() = dt.Select("WORKCNAME = '" & macid & "'")

                    If dataRows.Length = 0 Then
                        ctrl.Text = "אין פקע פעילה"
                        ctrl.BackColor = InActiveColor
                        Dim shredLabel As Label = TryCast(page.Controls("SHRED_" & macid), Label)
                        If shredLabel IsNot Nothing Then
                            page.Controls.Remove(shredLabel)
                        End If
                    Else
                        Dim row As DataRow = dataRows(0)
                        ' Only the first three characters of the part number are shown, so a part
                        ' number shorter than three characters makes Substring throw.
                        ctrl.Text = row("MAC_FOR_SCREEN") & vbCrLf & row("PARTNUMBER").ToString().Substring(0, 3)
                        ctrl.BackColor = ActiveColor
                        Dim progressBar As ProgressBar = TryCast(page.Controls("BAR_" & macid), ProgressBar)
                        If progressBar IsNot Nothing Then
                            progressBar.Visible = True
                            progressBar.Height = 30
                            Dim percent As Integer
                            ' A part number of 000 counts as no progress. Otherwise, 45 reported
                            ' out of 60 required rounds to 75.
                            If row("PARTNUMBER") = "000" Then
                                percent = 0
                            Else
                                percent = Math.Round(row("REPORTED") / row("REQUIRED") * 100)
                            End If
                            ' ProgressBar.Value must stay within 0 to 100, so the bar and the slot
                            ' take at most 100; the colour uses the raw figure, so 130 turns DarkBlue.
                            progressBar.Value = Math.Min(percent, 100)
                            progressBar.ForeColor = If(percent > 100, Color.DarkBlue, Color.LightSkyBlue)


                            ' macid is converted implicitly to the array index here, so a
                            ' non-numeric id throws. The slot is updated only when the machine has
                            ' a BAR_ progress bar.
                            MACS(macid).id = macid
                            MACS(macid).name = row("MAC_FOR_SCREEN")
                            MACS(macid).location = ctrl.Location
                            MACS(macid).tab = page.Name
                            MACS(macid).serialpercent = progressBar.Value
                            MACS(macid).serialPercentBackground = progressBar.ForeColor

                        End If
                        'הצגת שרד אם קיים
                        Dim shred As String = row.Field(Of String)("SHRED").Trim()
                        If shred <> "" Then
                            ' Looks up the shred's own work center. Only the part number from its
                            ' first row is used, so the shred must have a row in the view.
                            Dim shredTable As DataTable = GetDatatable("SELECT PARTNUMBER FROM VIEW_MO_MINIMAL WHERE WORKCNAME = @shred", New SqlParameter("@shred", shred))
                            Dim shredLabel As Label = TryCast(page.Controls("SHRED_" & macid), Label)
                            ' The label is created once and reused on later refreshes, so the
                            ' Click handler is attached only at creation and is never added twice.
                            If shredLabel Is Nothing Then
                                shredLabel = New Label() With {
    .Name = "SHRED_" & macid,
    .Size = New Size(ctrl.Width - 10, 25),
    .Font = New Font("Arial", 10, FontStyle.Bold),
    .BackColor = Color.LightYellow,
    .BorderStyle = BorderStyle.FixedSingle,
    .TextAlign = ContentAlignment.MiddleCenter,
    .Cursor = Cursors.Hand
}
                                AddHandler shredLabel.Click, AddressOf ShredLabel_Click
                                page.Controls.Add(shredLabel)
                            End If
                            shredLabel.Text = shred & " - " & shredTable.Rows(0)("PARTNUMBER")
                            ' The shred label is placed 5 pixels in and a fifth of the way down
                            ' the machine label. A machine label at (100, 200) with height 50 puts
                            ' the shred at (105, 210).
                            Dim shredX As Integer = ctrl.Location.X + 5
                            Dim shredY As Integer = ctrl.Location.Y + CInt(ctrl.Height * 0.2)
                            shredLabel.Location = New Point(shredX, shredY)
                            ' Tag carries the shred work center name for ShredLabel_Click.
                            shredLabel.Tag = shred
                            shredLabel.Visible = True
                            shredLabel.BringToFront()

                        Else
                            ' When a machine's shred field is blank, any shred label left from an
                            ' earlier refresh is removed.
                            Dim shredLabel As Label = TryCast(page.Controls("SHRED_" & macid), Label)
                            If shredLabel IsNot Nothing Then
                                page.Controls.Remove(shredLabel)
                            End If
                        End If

                    End If
                End If
            Next
        Next

    End Sub

    Private Sub ShredLabel_Click(sender As Object, e As EventArgs)
        Dim shredLabel As Label = CType(sender, Label)
        Dim shred As String = shredLabel.Tag.ToString()
        ' Single quotes are doubled so a quote in the work center name stays inside the SQL string
        ' literal.
        Dim sql = "SELECT SERIALNAME FROM VIEW_MO_MINIMAL WHERE WORKCNAME = '" & shred.Replace("'", "''") & "'"
        Dim dt As DataTable = GetDatatable(sql)
        ' If the shred has no row in the view, barcode and the print manager are left untouched.
        If dt.Rows.Count = 0 Then
            Exit Sub
        End If
        Dim FZ_CODE As String = dt.Rows(0).Field(Of String)("SERIALNAME")
        ' A serial name of ABC gives the barcode 1.ABC.1.
        Dim scanCode As String = "1." + FZ_CODE + ".1"
        barcode = scanCode
        ROTLabelPrintManager.Show()
        ROTLabelPrintManager.txtForEZbarcode(barcode)

    End Sub

    ''' <summary>
    ''' Draws every page once the form is shown; RefreshTimer then refreshes the machines and shreds.
    ''' </summary>
    Private Sub FloorLayout_Shown(sender As Object, e As EventArgs)
        For Each page As TabPage In HADPASA.TabPages
            ' Each page is passed as sender, so drawScreen reads the page's controls and name
            ' through late binding.
            drawScreen(page, e)
        Next
    End Sub

    Private Sub drawScreen(sender As Object, e As EventArgs)
        Dim dt As DataTable
        Try
            Dim sql = "SELECT * FROM VIEW_MO_MINIMAL"
            dt = GetDatatable(sql)

            For Each lbl As Control In sender.Controls
               If TypeOf lbl Is Label AndAlso Mid(lbl.Name, 1, 3) = "MAC" Then
                    Dim underscorePos As Integer = lbl.Name.IndexOf("_"c)
                    Dim macId As String = If(underscorePos < 0, String.Empty, lbl.Name.Substring(underscorePos + 1))
                    Dim rows = dt.Select("WORKCNAME = '" & macId & "'")
                    If rows.Length = 0 Then
                        'אין פקע פעילה על המקום
                        lbl.Text = "אין פקע פעילה"
                        lbl.BackColor = InActiveColor
                    Else
                        'יש פקע פעילה
                        Dim row = rows(0)
                        Debug.Print(row("MAC_FOR_SCREEN") & "|" & row("PARTNUMBER"))
                        ' A part number of 000 shows only the machine name in the inactive colour
                        ' and leaves MACS and the bar untouched.
                        If row("PARTNUMBER") = "000" Then

                            lbl.Text = row("MAC_FOR_SCREEN")
                            lbl.BackColor = InActiveColor

                        Else

                            ' GRND work centers show the full part number. Unlike other machines,
                            ' they get no MACS slot and no bar, so no percentage caption is drawn
                            ' for them.
                            If row("WORKCNAME").ToString().StartsWith("GRND") Then
                                lbl.Text = row("MAC_FOR_SCREEN") & vbCrLf & row("PARTNUMBER").ToString()
                                lbl.BackColor = ActiveColor
                            Else
                                lbl.Text = row("MAC_FOR_SCREEN") & vbCrLf & row("PARTNUMBER").ToString().Substring(0, 3)
                                lbl.BackColor = ActiveColor
                                index = CType(macId, Integer)
                                ' The new slot replaces the old one, so serialpercent and its
                                ' colour go back to 0 and an empty Color until the bar below sets
                                ' them.
                                Me.MACS(index) = New MachineSlot() With {
                                    .id = macId,
                                    .name = row("MAC_FOR_SCREEN"),
                                    .location = lbl.Location,
                                    .tab = sender.Name}
                                Dim lblSerialPercent As ProgressBar = TryCast(sender.Controls("BAR_" & MACS(index).id), ProgressBar)
                                If lblSerialPercent IsNot Nothing Then
                                    If row("PARTNUMBER") = "000" Then
                                        lblSerialPercent.Visible = False
                                    Else
                                        lblSerialPercent.Visible = True
                                        lblSerialPercent.Size = New Size(lblSerialPercent.Size.Width, 30)
                                        lblSerialPercent.Visible = True
                                        ' For example, a ratio of 1.2 gives 120, which shows a
                                        ' full bar of 100 in DarkBlue, while 75 stays
                                        ' LightSkyBlue. The slot records the capped value.
                                        Dim percent As Integer = Math.Round((row("REPORTED") / row("REQUIRED")) * 100)
                                        lblSerialPercent.Value = If(percent <= 100, percent, 100)
                                        lblSerialPercent.ForeColor = If(percent <= 100, Color.LightSkyBlue, Color.DarkBlue)
                                        MACS(index).serialpercent = lblSerialPercent.Value
                                        MACS(index).serialPercentBackground = lblSerialPercent.ForeColor
                                    End If
                                End If
                            End If
                        End If
                    End If


                End If

            Next

            ' Every slot is scanned, including those filled on earlier pages, but captions are
            ' drawn only for slots whose tab matches this page's name.
            For i = 0 To MACS.Length - 1
                If MACS(i).tab = sender.Name Then
                    Dim myLabel As New Label()
                    myLabel.Name = MACS(i).name + "_text"
                    myLabel.Size = New Size(30, 5)

                    ' The caption sits 1 pixel right of and 30 pixels below the machine label's
                    ' top-left corner and uses the same colour as its bar.
                    myLabel.Location = New Point(MACS(i).location.X + 1, MACS(i).location.Y + 30)
                    myLabel.BackColor = MACS(i).serialPercentBackground
                    myLabel.Font = New Font("Arial", 12, FontStyle.Bold)
                    ' Set the text of the label.
                    myLabel.Text = "פקע: " & MACS(i).serialpercent & "%"
                    ' Set label so that it grows automatically with the text.
                    myLabel.AutoSize = True
                    ' Each call adds a new caption label; earlier captions on the page are not
                    ' removed.
                    HADPASA.TabPages(MACS(i).tab).Controls.Add(myLabel)
                    myLabel.BringToFront()
                End If
            Next i
        Catch ex As Exception
            ' Any failure while drawing shows its message and skips the rest of this page,
            ' including the captions.
            MsgBox(ex.Message)
        End Try
    End Sub

End Class

Public Class LayoutHelper
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ROTLabelPrintManager
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtBarcodeInput = New System.Windows.Forms.TextBox()
        Me.NumUpDownNumberOfBoxes = New System.Windows.Forms.NumericUpDown()
        Me.txtPlus = New System.Windows.Forms.TextBox()
        Me.numericRollLength = New System.Windows.Forms.NumericUpDown()
        Me.NumUpDownNumberOfBoxesADDPAL = New System.Windows.Forms.NumericUpDown()
        Me.txtPlusPAL = New System.Windows.Forms.TextBox()
        Me.btnReportAndPrint = New System.Windows.Forms.Button()
        Me.btnPrintCopy = New System.Windows.Forms.Button()
        Me.chkTiyrotFlag = New System.Windows.Forms.CheckBox()
        Me.chBigbagFull = New System.Windows.Forms.CheckBox()
        Me.bigbagQuant = New System.Windows.Forms.NumericUpDown()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblMoNumberValue = New System.Windows.Forms.Label()
        Me.lblLastTimeValue = New System.Windows.Forms.Label()
        Me.lblLastPalName = New System.Windows.Forms.Label()
        Me.lblTotalValue = New System.Windows.Forms.Label()
        Me.lblROLLReq = New System.Windows.Forms.Label()
        Me.lblRollCOEF = New System.Windows.Forms.Label()
        Me.lblRemainValue = New System.Windows.Forms.Label()
        Me.lblRollStd = New System.Windows.Forms.Label()
        Me.lblFirstBox = New System.Windows.Forms.Label()
        Me.lblCurrentTime = New System.Windows.Forms.Label()
        Me.lblShift = New System.Windows.Forms.Label()
        Me.lblWeightValue = New System.Windows.Forms.Label()
        Me.lblRollAlert = New System.Windows.Forms.Label()
        Me.lblTotalValueADDPAL = New System.Windows.Forms.Label()
        Me.lblNewQnty = New System.Windows.Forms.Label()
        Me.lblAlredyBoxQnty = New System.Windows.Forms.Label()
        Me.lblRollPalLength = New System.Windows.Forms.Label()
        Me.lblYITROT = New System.Windows.Forms.Label()
        Me.lblCancelYitrot = New System.Windows.Forms.Label()
        Me.lblApproveYitrot = New System.Windows.Forms.Label()
        Me.timerCurrentTime = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        Me.txtBarcodeInput.Location = New System.Drawing.Point(12, 12)
        Me.txtBarcodeInput.Name = "txtBarcodeInput"
        Me.txtBarcodeInput.Size = New System.Drawing.Size(300, 26)
        Me.txtBarcodeInput.TabIndex = 0
        Me.NumUpDownNumberOfBoxes.Location = New System.Drawing.Point(330, 12)
        Me.NumUpDownNumberOfBoxes.Name = "NumUpDownNumberOfBoxes"
        Me.NumUpDownNumberOfBoxes.Size = New System.Drawing.Size(250, 26)
        Me.NumUpDownNumberOfBoxes.TabIndex = 1
        Me.NumUpDownNumberOfBoxes.Maximum = 100000
        Me.txtPlus.Location = New System.Drawing.Point(330, 44)
        Me.txtPlus.Name = "txtPlus"
        Me.txtPlus.Size = New System.Drawing.Size(250, 26)
        Me.txtPlus.TabIndex = 2
        Me.txtPlus.Text = "0"
        Me.numericRollLength.Location = New System.Drawing.Point(330, 76)
        Me.numericRollLength.Name = "numericRollLength"
        Me.numericRollLength.Size = New System.Drawing.Size(250, 26)
        Me.numericRollLength.TabIndex = 3
        Me.numericRollLength.Maximum = 1000000
        Me.NumUpDownNumberOfBoxesADDPAL.Location = New System.Drawing.Point(330, 172)
        Me.NumUpDownNumberOfBoxesADDPAL.Name = "NumUpDownNumberOfBoxesADDPAL"
        Me.NumUpDownNumberOfBoxesADDPAL.Size = New System.Drawing.Size(250, 26)
        Me.NumUpDownNumberOfBoxesADDPAL.TabIndex = 4
        Me.NumUpDownNumberOfBoxesADDPAL.Maximum = 100000
        Me.txtPlusPAL.Location = New System.Drawing.Point(330, 204)
        Me.txtPlusPAL.Name = "txtPlusPAL"
        Me.txtPlusPAL.Size = New System.Drawing.Size(250, 26)
        Me.txtPlusPAL.TabIndex = 5
        Me.txtPlusPAL.Text = "0"
        Me.btnReportAndPrint.Location = New System.Drawing.Point(600, 300)
        Me.btnReportAndPrint.Name = "btnReportAndPrint"
        Me.btnReportAndPrint.Size = New System.Drawing.Size(200, 32)
        Me.btnReportAndPrint.TabIndex = 6
        Me.btnReportAndPrint.Text = "דווח והדפס"
        Me.btnPrintCopy.Location = New System.Drawing.Point(600, 340)
        Me.btnPrintCopy.Name = "btnPrintCopy"
        Me.btnPrintCopy.Size = New System.Drawing.Size(200, 32)
        Me.btnPrintCopy.TabIndex = 7
        Me.btnPrintCopy.Text = "העתק"
        Me.btnPrintCopy.Visible = False
        Me.chkTiyrotFlag.Location = New System.Drawing.Point(600, 12)
        Me.chkTiyrotFlag.Name = "chkTiyrotFlag"
        Me.chkTiyrotFlag.Size = New System.Drawing.Size(200, 26)
        Me.chkTiyrotFlag.TabIndex = 8
        Me.chkTiyrotFlag.Text = "יתרות"
        Me.chBigbagFull.Location = New System.Drawing.Point(600, 44)
        Me.chBigbagFull.Name = "chBigbagFull"
        Me.chBigbagFull.Size = New System.Drawing.Size(200, 26)
        Me.chBigbagFull.TabIndex = 9
        Me.chBigbagFull.Text = "ביגבג מלא"
        Me.bigbagQuant.Location = New System.Drawing.Point(330, 364)
        Me.bigbagQuant.Name = "bigbagQuant"
        Me.bigbagQuant.Size = New System.Drawing.Size(250, 26)
        Me.bigbagQuant.TabIndex = 13
        Me.bigbagQuant.DecimalPlaces = 1
        Me.bigbagQuant.Maximum = 100000
        Me.lblStatus.Location = New System.Drawing.Point(12, 44)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(250, 26)
        Me.lblStatus.Text = "Goods"
        Me.lblMoNumberValue.Location = New System.Drawing.Point(12, 76)
        Me.lblMoNumberValue.Name = "lblMoNumberValue"
        Me.lblMoNumberValue.Size = New System.Drawing.Size(250, 26)
        Me.lblLastTimeValue.Location = New System.Drawing.Point(12, 108)
        Me.lblLastTimeValue.Name = "lblLastTimeValue"
        Me.lblLastTimeValue.Size = New System.Drawing.Size(250, 26)
        Me.lblLastPalName.Location = New System.Drawing.Point(12, 140)
        Me.lblLastPalName.Name = "lblLastPalName"
        Me.lblLastPalName.Size = New System.Drawing.Size(250, 26)
        Me.lblTotalValue.Location = New System.Drawing.Point(12, 172)
        Me.lblTotalValue.Name = "lblTotalValue"
        Me.lblTotalValue.Size = New System.Drawing.Size(250, 26)
        Me.lblROLLReq.Location = New System.Drawing.Point(12, 204)
        Me.lblROLLReq.Name = "lblROLLReq"
        Me.lblROLLReq.Size = New System.Drawing.Size(250, 26)
        Me.lblRollCOEF.Location = New System.Drawing.Point(12, 236)
        Me.lblRollCOEF.Name = "lblRollCOEF"
        Me.lblRollCOEF.Size = New System.Drawing.Size(250, 26)
        Me.lblRemainValue.Location = New System.Drawing.Point(12, 268)
        Me.lblRemainValue.Name = "lblRemainValue"
        Me.lblRemainValue.Size = New System.Drawing.Size(250, 26)
        Me.lblRollStd.Location = New System.Drawing.Point(12, 300)
        Me.lblRollStd.Name = "lblRollStd"
        Me.lblRollStd.Size = New System.Drawing.Size(250, 26)
        Me.lblRollStd.Text = "0"
        Me.lblFirstBox.Location = New System.Drawing.Point(12, 332)
        Me.lblFirstBox.Name = "lblFirstBox"
        Me.lblFirstBox.Size = New System.Drawing.Size(250, 26)
        Me.lblFirstBox.Text = "0"
        Me.lblCurrentTime.Location = New System.Drawing.Point(12, 428)
        Me.lblCurrentTime.Name = "lblCurrentTime"
        Me.lblCurrentTime.Size = New System.Drawing.Size(250, 26)
        Me.lblShift.Location = New System.Drawing.Point(12, 460)
        Me.lblShift.Name = "lblShift"
        Me.lblShift.Size = New System.Drawing.Size(250, 26)
        Me.lblWeightValue.Location = New System.Drawing.Point(330, 108)
        Me.lblWeightValue.Name = "lblWeightValue"
        Me.lblWeightValue.Size = New System.Drawing.Size(250, 26)
        Me.lblWeightValue.Text = "0"
        Me.lblRollAlert.Location = New System.Drawing.Point(330, 140)
        Me.lblRollAlert.Name = "lblRollAlert"
        Me.lblRollAlert.Size = New System.Drawing.Size(250, 26)
        Me.lblTotalValueADDPAL.Location = New System.Drawing.Point(330, 236)
        Me.lblTotalValueADDPAL.Name = "lblTotalValueADDPAL"
        Me.lblTotalValueADDPAL.Size = New System.Drawing.Size(250, 26)
        Me.lblTotalValueADDPAL.Text = "0"
        Me.lblNewQnty.Location = New System.Drawing.Point(330, 268)
        Me.lblNewQnty.Name = "lblNewQnty"
        Me.lblNewQnty.Size = New System.Drawing.Size(250, 26)
        Me.lblNewQnty.Text = "0"
        Me.lblAlredyBoxQnty.Location = New System.Drawing.Point(330, 332)
        Me.lblAlredyBoxQnty.Name = "lblAlredyBoxQnty"
        Me.lblAlredyBoxQnty.Size = New System.Drawing.Size(250, 26)
        Me.lblAlredyBoxQnty.Text = "0"
        Me.lblRollPalLength.Location = New System.Drawing.Point(330, 396)
        Me.lblRollPalLength.Name = "lblRollPalLength"
        Me.lblRollPalLength.Size = New System.Drawing.Size(250, 26)
        Me.lblYITROT.Location = New System.Drawing.Point(600, 172)
        Me.lblYITROT.Name = "lblYITROT"
        Me.lblYITROT.Size = New System.Drawing.Size(250, 26)
        Me.lblYITROT.Text = "יתרות"
        Me.lblYITROT.Visible = False
        Me.lblCancelYitrot.Location = New System.Drawing.Point(600, 204)
        Me.lblCancelYitrot.Name = "lblCancelYitrot"
        Me.lblCancelYitrot.Size = New System.Drawing.Size(250, 26)
        Me.lblCancelYitrot.Text = "בטל יתרות"
        Me.lblCancelYitrot.Visible = False
        Me.lblApproveYitrot.Location = New System.Drawing.Point(600, 236)
        Me.lblApproveYitrot.Name = "lblApproveYitrot"
        Me.lblApproveYitrot.Size = New System.Drawing.Size(250, 26)
        Me.lblApproveYitrot.Text = "אשר יתרות"
        Me.lblApproveYitrot.Visible = False
        Me.timerCurrentTime.Enabled = True
        Me.timerCurrentTime.Interval = 1000
        Me.ClientSize = New System.Drawing.Size(820, 510)
        Me.Controls.Add(Me.txtBarcodeInput)
        Me.Controls.Add(Me.NumUpDownNumberOfBoxes)
        Me.Controls.Add(Me.txtPlus)
        Me.Controls.Add(Me.numericRollLength)
        Me.Controls.Add(Me.NumUpDownNumberOfBoxesADDPAL)
        Me.Controls.Add(Me.txtPlusPAL)
        Me.Controls.Add(Me.btnReportAndPrint)
        Me.Controls.Add(Me.btnPrintCopy)
        Me.Controls.Add(Me.chkTiyrotFlag)
        Me.Controls.Add(Me.chBigbagFull)
        Me.Controls.Add(Me.bigbagQuant)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblMoNumberValue)
        Me.Controls.Add(Me.lblLastTimeValue)
        Me.Controls.Add(Me.lblLastPalName)
        Me.Controls.Add(Me.lblTotalValue)
        Me.Controls.Add(Me.lblROLLReq)
        Me.Controls.Add(Me.lblRollCOEF)
        Me.Controls.Add(Me.lblRemainValue)
        Me.Controls.Add(Me.lblRollStd)
        Me.Controls.Add(Me.lblFirstBox)
        Me.Controls.Add(Me.lblCurrentTime)
        Me.Controls.Add(Me.lblShift)
        Me.Controls.Add(Me.lblWeightValue)
        Me.Controls.Add(Me.lblRollAlert)
        Me.Controls.Add(Me.lblTotalValueADDPAL)
        Me.Controls.Add(Me.lblNewQnty)
        Me.Controls.Add(Me.lblAlredyBoxQnty)
        Me.Controls.Add(Me.lblRollPalLength)
        Me.Controls.Add(Me.lblYITROT)
        Me.Controls.Add(Me.lblCancelYitrot)
        Me.Controls.Add(Me.lblApproveYitrot)
        Me.Name = "ROTLabelPrintManager"
        Me.Text = "דיווח ייצור"
        Me.ResumeLayout(False)
        Me.PerformLayout()
        AddHandler Me.txtBarcodeInput.KeyUp, AddressOf txtBarcodeinput_KeyUp
        AddHandler Me.numericRollLength.KeyUp, AddressOf numericRollLength_KeyUp
        AddHandler Me.numericRollLength.ValueChanged, AddressOf numericRollLength_ValueChanged
        AddHandler Me.txtPlusPAL.Leave, AddressOf txtPlusPAL_Leave
        AddHandler Me.timerCurrentTime.Tick, AddressOf timerCurrentTime_Tick
        AddHandler Me.btnReportAndPrint.Click, AddressOf clickLogPallet
        AddHandler Me.txtPlus.KeyDown, AddressOf textBox_KeyDown
        AddHandler Me.txtPlusPAL.KeyDown, AddressOf textBox_KeyDown
        AddHandler Me.NumUpDownNumberOfBoxes.KeyDown, AddressOf textBox_KeyDown
        AddHandler Me.NumUpDownNumberOfBoxesADDPAL.KeyDown, AddressOf textBox_KeyDown
    End Sub

    Friend WithEvents txtBarcodeInput As System.Windows.Forms.TextBox
    Friend WithEvents NumUpDownNumberOfBoxes As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtPlus As System.Windows.Forms.TextBox
    Friend WithEvents numericRollLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUpDownNumberOfBoxesADDPAL As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtPlusPAL As System.Windows.Forms.TextBox
    Friend WithEvents btnReportAndPrint As System.Windows.Forms.Button
    Friend WithEvents btnPrintCopy As System.Windows.Forms.Button
    Friend WithEvents chkTiyrotFlag As System.Windows.Forms.CheckBox
    Friend WithEvents chBigbagFull As System.Windows.Forms.CheckBox
    Friend WithEvents bigbagQuant As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblMoNumberValue As System.Windows.Forms.Label
    Friend WithEvents lblLastTimeValue As System.Windows.Forms.Label
    Friend WithEvents lblLastPalName As System.Windows.Forms.Label
    Friend WithEvents lblTotalValue As System.Windows.Forms.Label
    Friend WithEvents lblROLLReq As System.Windows.Forms.Label
    Friend WithEvents lblRollCOEF As System.Windows.Forms.Label
    Friend WithEvents lblRemainValue As System.Windows.Forms.Label
    Friend WithEvents lblRollStd As System.Windows.Forms.Label
    Friend WithEvents lblFirstBox As System.Windows.Forms.Label
    Friend WithEvents lblCurrentTime As System.Windows.Forms.Label
    Friend WithEvents lblShift As System.Windows.Forms.Label
    Friend WithEvents lblWeightValue As System.Windows.Forms.Label
    Friend WithEvents lblRollAlert As System.Windows.Forms.Label
    Friend WithEvents lblTotalValueADDPAL As System.Windows.Forms.Label
    Friend WithEvents lblNewQnty As System.Windows.Forms.Label
    Friend WithEvents lblAlredyBoxQnty As System.Windows.Forms.Label
    Friend WithEvents lblRollPalLength As System.Windows.Forms.Label
    Friend WithEvents lblYITROT As System.Windows.Forms.Label
    Friend WithEvents lblCancelYitrot As System.Windows.Forms.Label
    Friend WithEvents lblApproveYitrot As System.Windows.Forms.Label
    Friend WithEvents timerCurrentTime As System.Windows.Forms.Timer
End Class

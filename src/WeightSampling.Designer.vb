<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class WeightSampling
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
        Me.textCustomerBarcode = New System.Windows.Forms.TextBox()
        Me.ComboMachines = New System.Windows.Forms.ComboBox()
        Me.txtMO = New System.Windows.Forms.TextBox()
        Me.BtnAddWeight = New System.Windows.Forms.Button()
        Me.BtnClearWeight = New System.Windows.Forms.Button()
        Me.TextCustomerWeight = New System.Windows.Forms.NumericUpDown()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.NewSampleBTn = New System.Windows.Forms.Button()
        Me.SampleCount = New System.Windows.Forms.NumericUpDown()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.GridCurSerial = New System.Windows.Forms.DataGridView()
        Me.lblHod = New System.Windows.Forms.Label()
        Me.lblLow = New System.Windows.Forms.Label()
        Me.lblHigh = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lblprobok = New System.Windows.Forms.Label()
        Me.lblprobup = New System.Windows.Forms.Label()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.SuspendLayout()
        Me.textCustomerBarcode.Location = New System.Drawing.Point(12, 12)
        Me.textCustomerBarcode.Name = "textCustomerBarcode"
        Me.textCustomerBarcode.Size = New System.Drawing.Size(250, 26)
        Me.textCustomerBarcode.TabIndex = 0
        Me.ComboMachines.Location = New System.Drawing.Point(280, 12)
        Me.ComboMachines.Name = "ComboMachines"
        Me.ComboMachines.Size = New System.Drawing.Size(250, 26)
        Me.ComboMachines.TabIndex = 1
        Me.ComboMachines.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtMO.Location = New System.Drawing.Point(548, 12)
        Me.txtMO.Name = "txtMO"
        Me.txtMO.Size = New System.Drawing.Size(200, 26)
        Me.txtMO.TabIndex = 2
        Me.BtnAddWeight.Location = New System.Drawing.Point(12, 200)
        Me.BtnAddWeight.Name = "BtnAddWeight"
        Me.BtnAddWeight.Size = New System.Drawing.Size(150, 40)
        Me.BtnAddWeight.TabIndex = 3
        Me.BtnAddWeight.Text = "שקול"
        Me.BtnClearWeight.Location = New System.Drawing.Point(170, 200)
        Me.BtnClearWeight.Name = "BtnClearWeight"
        Me.BtnClearWeight.Size = New System.Drawing.Size(150, 40)
        Me.BtnClearWeight.TabIndex = 4
        Me.BtnClearWeight.Text = "נקה משקל"
        Me.BtnClearWeight.Visible = False
        Me.TextCustomerWeight.Location = New System.Drawing.Point(12, 250)
        Me.TextCustomerWeight.Name = "TextCustomerWeight"
        Me.TextCustomerWeight.Size = New System.Drawing.Size(150, 26)
        Me.TextCustomerWeight.TabIndex = 5
        Me.TextCustomerWeight.DecimalPlaces = 2
        Me.TextCustomerWeight.Maximum = 100000
        Me.btnStart.Location = New System.Drawing.Point(12, 290)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(150, 40)
        Me.btnStart.TabIndex = 6
        Me.btnStart.Text = "התחל דגימה"
        Me.NewSampleBTn.Location = New System.Drawing.Point(170, 290)
        Me.NewSampleBTn.Name = "NewSampleBTn"
        Me.NewSampleBTn.Size = New System.Drawing.Size(150, 40)
        Me.NewSampleBTn.TabIndex = 7
        Me.NewSampleBTn.Text = "תעד דגימה"
        Me.SampleCount.Location = New System.Drawing.Point(330, 298)
        Me.SampleCount.Name = "SampleCount"
        Me.SampleCount.Size = New System.Drawing.Size(80, 26)
        Me.SampleCount.TabIndex = 8
        Me.SampleCount.Maximum = 1000
        Me.SampleCount.Value = 1
        Me.btnEnd.Location = New System.Drawing.Point(420, 290)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(150, 40)
        Me.btnEnd.TabIndex = 9
        Me.btnEnd.Text = "סיים דגימה"
        Me.btnEnd.Visible = False
        Me.GridCurSerial.Location = New System.Drawing.Point(12, 340)
        Me.GridCurSerial.Name = "GridCurSerial"
        Me.GridCurSerial.Size = New System.Drawing.Size(736, 200)
        Me.GridCurSerial.TabIndex = 10
        Me.GridCurSerial.AllowUserToAddRows = False
        Me.GridCurSerial.ReadOnly = True
        Me.lblHod.Location = New System.Drawing.Point(12, 50)
        Me.lblHod.Name = "lblHod"
        Me.lblHod.Size = New System.Drawing.Size(380, 100)
        Me.lblLow.Location = New System.Drawing.Point(400, 50)
        Me.lblLow.Name = "lblLow"
        Me.lblLow.Size = New System.Drawing.Size(170, 50)
        Me.lblLow.Visible = False
        Me.lblHigh.Location = New System.Drawing.Point(580, 50)
        Me.lblHigh.Name = "lblHigh"
        Me.lblHigh.Size = New System.Drawing.Size(170, 50)
        Me.lblHigh.Visible = False
        Me.lblMessage.Location = New System.Drawing.Point(12, 160)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(736, 26)
        Me.lblprobok.Location = New System.Drawing.Point(170, 250)
        Me.lblprobok.Name = "lblprobok"
        Me.lblprobok.Size = New System.Drawing.Size(150, 26)
        Me.lblprobok.Text = "משקל תקין"
        Me.lblprobok.ForeColor = System.Drawing.Color.Green
        Me.lblprobok.Visible = False
        Me.lblprobup.Location = New System.Drawing.Point(330, 250)
        Me.lblprobup.Name = "lblprobup"
        Me.lblprobup.Size = New System.Drawing.Size(150, 26)
        Me.lblprobup.Text = "משקל חריג"
        Me.lblprobup.ForeColor = System.Drawing.Color.Red
        Me.lblprobup.Visible = False
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        Me.ClientSize = New System.Drawing.Size(760, 552)
        Me.Controls.Add(Me.textCustomerBarcode)
        Me.Controls.Add(Me.ComboMachines)
        Me.Controls.Add(Me.txtMO)
        Me.Controls.Add(Me.BtnAddWeight)
        Me.Controls.Add(Me.BtnClearWeight)
        Me.Controls.Add(Me.TextCustomerWeight)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.NewSampleBTn)
        Me.Controls.Add(Me.SampleCount)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.GridCurSerial)
        Me.Controls.Add(Me.lblHod)
        Me.Controls.Add(Me.lblLow)
        Me.Controls.Add(Me.lblHigh)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblprobok)
        Me.Controls.Add(Me.lblprobup)
        Me.Name = "WeightSampling"
        Me.Text = "דגימת משקלים"
        Me.ResumeLayout(False)
        Me.PerformLayout()
        AddHandler Me.Load, AddressOf WeightSampling_Load
        AddHandler Me.ComboMachines.SelectedIndexChanged, AddressOf ComboMachines_SelectedIndexChanged
        AddHandler Me.textCustomerBarcode.KeyDown, AddressOf textCustomerBarcode_KeyDown
        AddHandler Me.txtMO.KeyUp, AddressOf txtMO_KeyUp
        AddHandler Me.BackgroundWorker1.DoWork, AddressOf PortDataReceived
        AddHandler Me.BtnAddWeight.MouseDown, AddressOf BtnAddWeight_MouseDown
        AddHandler Me.BtnAddWeight.MouseUp, AddressOf BtnAddWeight_MouseUp
        AddHandler Me.BtnClearWeight.Click, AddressOf BtnClearWeight_Click
        AddHandler Me.btnStart.Click, AddressOf btnStartClick
        AddHandler Me.btnEnd.Click, AddressOf btnEndClick
        AddHandler Me.NewSampleBTn.Click, AddressOf NewSampleBTn_Click
        AddHandler Me.GridCurSerial.CurrentCellChanged, AddressOf GridCurSerial_CurrentCellChanged
    End Sub

    Friend WithEvents textCustomerBarcode As System.Windows.Forms.TextBox
    Friend WithEvents ComboMachines As System.Windows.Forms.ComboBox
    Friend WithEvents txtMO As System.Windows.Forms.TextBox
    Friend WithEvents BtnAddWeight As System.Windows.Forms.Button
    Friend WithEvents BtnClearWeight As System.Windows.Forms.Button
    Friend WithEvents TextCustomerWeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents NewSampleBTn As System.Windows.Forms.Button
    Friend WithEvents SampleCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents GridCurSerial As System.Windows.Forms.DataGridView
    Friend WithEvents lblHod As System.Windows.Forms.Label
    Friend WithEvents lblLow As System.Windows.Forms.Label
    Friend WithEvents lblHigh As System.Windows.Forms.Label
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lblprobok As System.Windows.Forms.Label
    Friend WithEvents lblprobup As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FloorLayout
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
        components = New System.ComponentModel.Container()
        Me.HADPASA = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.MAC_101 = New System.Windows.Forms.Label()
        Me.BAR_101 = New System.Windows.Forms.ProgressBar()
        Me.MAC_102 = New System.Windows.Forms.Label()
        Me.BAR_102 = New System.Windows.Forms.ProgressBar()
        Me.MAC_103 = New System.Windows.Forms.Label()
        Me.BAR_103 = New System.Windows.Forms.ProgressBar()
        Me.MAC_GRND1 = New System.Windows.Forms.Label()
        Me.RefreshTimer = New System.Windows.Forms.Timer(Me.components)
        Me.HADPASA.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SuspendLayout()
        Me.HADPASA.Controls.Add(Me.TabPage1)
        Me.HADPASA.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HADPASA.Name = "HADPASA"
        Me.HADPASA.SelectedIndex = 0
        Me.HADPASA.TabIndex = 0
        Me.TabPage1.Controls.Add(Me.MAC_101)
        Me.TabPage1.Controls.Add(Me.BAR_101)
        Me.TabPage1.Controls.Add(Me.MAC_102)
        Me.TabPage1.Controls.Add(Me.BAR_102)
        Me.TabPage1.Controls.Add(Me.MAC_103)
        Me.TabPage1.Controls.Add(Me.BAR_103)
        Me.TabPage1.Controls.Add(Me.MAC_GRND1)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Text = "הדפסה"
        Me.MAC_101.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MAC_101.Location = New System.Drawing.Point(20, 20)
        Me.MAC_101.Name = "MAC_101"
        Me.MAC_101.Size = New System.Drawing.Size(170, 60)
        Me.BAR_101.Location = New System.Drawing.Point(20, 110)
        Me.BAR_101.Name = "BAR_101"
        Me.BAR_101.Size = New System.Drawing.Size(170, 30)
        Me.BAR_101.Visible = False
        Me.MAC_102.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MAC_102.Location = New System.Drawing.Point(210, 20)
        Me.MAC_102.Name = "MAC_102"
        Me.MAC_102.Size = New System.Drawing.Size(170, 60)
        Me.BAR_102.Location = New System.Drawing.Point(210, 110)
        Me.BAR_102.Name = "BAR_102"
        Me.BAR_102.Size = New System.Drawing.Size(170, 30)
        Me.BAR_102.Visible = False
        Me.MAC_103.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MAC_103.Location = New System.Drawing.Point(400, 20)
        Me.MAC_103.Name = "MAC_103"
        Me.MAC_103.Size = New System.Drawing.Size(170, 60)
        Me.BAR_103.Location = New System.Drawing.Point(400, 110)
        Me.BAR_103.Name = "BAR_103"
        Me.BAR_103.Size = New System.Drawing.Size(170, 30)
        Me.BAR_103.Visible = False
        Me.MAC_GRND1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MAC_GRND1.Location = New System.Drawing.Point(590, 20)
        Me.MAC_GRND1.Name = "MAC_GRND1"
        Me.MAC_GRND1.Size = New System.Drawing.Size(170, 60)
        Me.RefreshTimer.Enabled = True
        Me.RefreshTimer.Interval = 10000
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.HADPASA)
        Me.Text = "floorLayout"
        Me.HADPASA.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.ResumeLayout(False)
        AddHandler Me.Shown, AddressOf FloorLayout_Shown
        AddHandler Me.RefreshTimer.Tick, AddressOf updateScreenShreds
    End Sub

    Friend WithEvents HADPASA As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents MAC_101 As System.Windows.Forms.Label
    Friend WithEvents BAR_101 As System.Windows.Forms.ProgressBar
    Friend WithEvents MAC_102 As System.Windows.Forms.Label
    Friend WithEvents BAR_102 As System.Windows.Forms.ProgressBar
    Friend WithEvents MAC_103 As System.Windows.Forms.Label
    Friend WithEvents BAR_103 As System.Windows.Forms.ProgressBar
    Friend WithEvents MAC_GRND1 As System.Windows.Forms.Label
    Friend WithEvents RefreshTimer As System.Windows.Forms.Timer
End Class

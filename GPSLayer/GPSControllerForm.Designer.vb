<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GPSControllerForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GPSControllerForm))
        Me.btnStop = New System.Windows.Forms.Button
        Me.btnStart = New System.Windows.Forms.Button
        Me.chkPan = New System.Windows.Forms.CheckBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblLon = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblLat = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblSatCount = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblPDOP = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnDetect = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.cbComPort = New System.Windows.Forms.ComboBox
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.btnSymbol = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnStop
        '
        Me.btnStop.Enabled = False
        Me.btnStop.Location = New System.Drawing.Point(80, 112)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(48, 23)
        Me.btnStop.TabIndex = 21
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(32, 112)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(48, 23)
        Me.btnStart.TabIndex = 20
        Me.btnStart.Text = "Start"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'chkPan
        '
        Me.chkPan.AutoSize = True
        Me.chkPan.Location = New System.Drawing.Point(136, 112)
        Me.chkPan.Name = "chkPan"
        Me.chkPan.Size = New System.Drawing.Size(88, 17)
        Me.chkPan.TabIndex = 18
        Me.chkPan.Text = "Pan To Point"
        Me.chkPan.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(48, 56)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(27, 13)
        Me.lblStatus.TabIndex = 17
        Me.lblStatus.Text = "N/A"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Status:"
        '
        'lblLon
        '
        Me.lblLon.AutoSize = True
        Me.lblLon.Location = New System.Drawing.Point(144, 32)
        Me.lblLon.Name = "lblLon"
        Me.lblLon.Size = New System.Drawing.Size(67, 13)
        Me.lblLon.TabIndex = 15
        Me.lblLon.Text = "-000.000000"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(112, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(28, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Lon:"
        '
        'lblLat
        '
        Me.lblLat.AutoSize = True
        Me.lblLat.Location = New System.Drawing.Point(40, 32)
        Me.lblLat.Name = "lblLat"
        Me.lblLat.Size = New System.Drawing.Size(58, 13)
        Me.lblLat.TabIndex = 13
        Me.lblLat.Text = "00.000000"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(25, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Lat:"
        '
        'lblSatCount
        '
        Me.lblSatCount.AutoSize = True
        Me.lblSatCount.Location = New System.Drawing.Point(176, 8)
        Me.lblSatCount.Name = "lblSatCount"
        Me.lblSatCount.Size = New System.Drawing.Size(27, 13)
        Me.lblSatCount.TabIndex = 27
        Me.lblSatCount.Text = "N/A"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(96, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(78, 13)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Satellite Count:"
        '
        'lblPDOP
        '
        Me.lblPDOP.AutoSize = True
        Me.lblPDOP.Location = New System.Drawing.Point(48, 8)
        Me.lblPDOP.Name = "lblPDOP"
        Me.lblPDOP.Size = New System.Drawing.Size(27, 13)
        Me.lblPDOP.TabIndex = 25
        Me.lblPDOP.Text = "N/A"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 13)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "PDOP:"
        '
        'btnDetect
        '
        Me.btnDetect.Location = New System.Drawing.Point(152, 80)
        Me.btnDetect.Name = "btnDetect"
        Me.btnDetect.Size = New System.Drawing.Size(48, 23)
        Me.btnDetect.TabIndex = 30
        Me.btnDetect.Text = "Detect"
        Me.btnDetect.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "COM Port:"
        '
        'cbComPort
        '
        Me.cbComPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbComPort.FormattingEnabled = True
        Me.cbComPort.Location = New System.Drawing.Point(72, 80)
        Me.cbComPort.Name = "cbComPort"
        Me.cbComPort.Size = New System.Drawing.Size(72, 21)
        Me.cbComPort.TabIndex = 29
        '
        'SerialPort1
        '
        Me.SerialPort1.BaudRate = 4800
        Me.SerialPort1.ReadTimeout = 2000
        '
        'btnSymbol
        '
        Me.btnSymbol.Image = CType(resources.GetObject("btnSymbol.Image"), System.Drawing.Image)
        Me.btnSymbol.Location = New System.Drawing.Point(8, 112)
        Me.btnSymbol.Name = "btnSymbol"
        Me.btnSymbol.Size = New System.Drawing.Size(24, 23)
        Me.btnSymbol.TabIndex = 31
        Me.btnSymbol.UseVisualStyleBackColor = True
        '
        'GPSControllerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(222, 143)
        Me.Controls.Add(Me.btnSymbol)
        Me.Controls.Add(Me.btnDetect)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cbComPort)
        Me.Controls.Add(Me.lblSatCount)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblLat)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.lblPDOP)
        Me.Controls.Add(Me.chkPan)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblLon)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(230, 170)
        Me.MinimumSize = New System.Drawing.Size(230, 50)
        Me.Name = "GPSControllerForm"
        Me.Text = "GPS Layer"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents chkPan As System.Windows.Forms.CheckBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblLon As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblLat As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblSatCount As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblPDOP As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnDetect As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbComPort As System.Windows.Forms.ComboBox
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents btnSymbol As System.Windows.Forms.Button
End Class

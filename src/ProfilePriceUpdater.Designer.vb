<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProfilePriceUpdater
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
        Me.components = New System.ComponentModel.Container()
        Me.GetUpdatesWorker = New System.ComponentModel.BackgroundWorker()
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.txtInterval = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkTimer = New System.Windows.Forms.Timer(Me.components)
        Me.chkClosingPricesUpdate = New System.Windows.Forms.CheckBox()
        Me.CBWebpage = New System.Windows.Forms.CheckBox()
        Me.CBChart = New System.Windows.Forms.CheckBox()
        Me.CBUseProxy = New System.Windows.Forms.CheckBox()
        Me.TBProxyServer = New System.Windows.Forms.TextBox()
        Me.TBDomain = New System.Windows.Forms.TextBox()
        Me.TBUsername = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TBProxyPort = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TBPassword = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CBVerbose = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.cbClosePricesIntraday = New System.Windows.Forms.CheckBox()
        Me.cbUpdateHistoricalPrices = New System.Windows.Forms.CheckBox()
        Me.CBDev = New System.Windows.Forms.CheckBox()
        Me.CBExitOnce = New System.Windows.Forms.CheckBox()
        Me.cbMaps = New System.Windows.Forms.CheckBox()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtLog
        '
        Me.txtLog.Location = New System.Drawing.Point(425, 64)
        Me.txtLog.Margin = New System.Windows.Forms.Padding(4)
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLog.Size = New System.Drawing.Size(783, 387)
        Me.txtLog.TabIndex = 1
        '
        'txtInterval
        '
        Me.txtInterval.Location = New System.Drawing.Point(284, 15)
        Me.txtInterval.Margin = New System.Windows.Forms.Padding(4)
        Me.txtInterval.Name = "txtInterval"
        Me.txtInterval.Size = New System.Drawing.Size(83, 22)
        Me.txtInterval.TabIndex = 2
        Me.txtInterval.Text = "60"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 18)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(225, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Main Timer Tick Interval (seconds)"
        '
        'chkTimer
        '
        Me.chkTimer.Interval = 60000
        '
        'chkClosingPricesUpdate
        '
        Me.chkClosingPricesUpdate.AutoSize = True
        Me.chkClosingPricesUpdate.Location = New System.Drawing.Point(16, 100)
        Me.chkClosingPricesUpdate.Margin = New System.Windows.Forms.Padding(4)
        Me.chkClosingPricesUpdate.Name = "chkClosingPricesUpdate"
        Me.chkClosingPricesUpdate.Size = New System.Drawing.Size(169, 21)
        Me.chkClosingPricesUpdate.TabIndex = 5
        Me.chkClosingPricesUpdate.Text = "Update Closing Prices"
        Me.chkClosingPricesUpdate.UseVisualStyleBackColor = True
        '
        'CBWebpage
        '
        Me.CBWebpage.AutoSize = True
        Me.CBWebpage.Checked = True
        Me.CBWebpage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBWebpage.Location = New System.Drawing.Point(16, 158)
        Me.CBWebpage.Margin = New System.Windows.Forms.Padding(4)
        Me.CBWebpage.Name = "CBWebpage"
        Me.CBWebpage.Size = New System.Drawing.Size(181, 21)
        Me.CBWebpage.TabIndex = 7
        Me.CBWebpage.Text = "Update Using Webpage"
        Me.CBWebpage.UseVisualStyleBackColor = True
        '
        'CBChart
        '
        Me.CBChart.AutoSize = True
        Me.CBChart.Location = New System.Drawing.Point(16, 180)
        Me.CBChart.Margin = New System.Windows.Forms.Padding(4)
        Me.CBChart.Name = "CBChart"
        Me.CBChart.Size = New System.Drawing.Size(154, 21)
        Me.CBChart.TabIndex = 8
        Me.CBChart.Text = "Update Using Chart"
        Me.CBChart.UseVisualStyleBackColor = True
        '
        'CBUseProxy
        '
        Me.CBUseProxy.AutoSize = True
        Me.CBUseProxy.Location = New System.Drawing.Point(16, 329)
        Me.CBUseProxy.Margin = New System.Windows.Forms.Padding(4)
        Me.CBUseProxy.Name = "CBUseProxy"
        Me.CBUseProxy.Size = New System.Drawing.Size(102, 21)
        Me.CBUseProxy.TabIndex = 9
        Me.CBUseProxy.Text = "Use Proxy?"
        Me.CBUseProxy.UseVisualStyleBackColor = True
        '
        'TBProxyServer
        '
        Me.TBProxyServer.Location = New System.Drawing.Point(21, 373)
        Me.TBProxyServer.Margin = New System.Windows.Forms.Padding(4)
        Me.TBProxyServer.Name = "TBProxyServer"
        Me.TBProxyServer.Size = New System.Drawing.Size(132, 22)
        Me.TBProxyServer.TabIndex = 10
        Me.TBProxyServer.Text = "10.0.0.212"
        '
        'TBDomain
        '
        Me.TBDomain.Location = New System.Drawing.Point(21, 427)
        Me.TBDomain.Margin = New System.Windows.Forms.Padding(4)
        Me.TBDomain.Name = "TBDomain"
        Me.TBDomain.Size = New System.Drawing.Size(132, 22)
        Me.TBDomain.TabIndex = 11
        Me.TBDomain.Text = "CORP"
        '
        'TBUsername
        '
        Me.TBUsername.Location = New System.Drawing.Point(21, 481)
        Me.TBUsername.Margin = New System.Windows.Forms.Padding(4)
        Me.TBUsername.Name = "TBUsername"
        Me.TBUsername.Size = New System.Drawing.Size(132, 22)
        Me.TBUsername.TabIndex = 12
        Me.TBUsername.Text = "proxyuser"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(23, 353)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(123, 17)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "ProxyServer / Port"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 407)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 17)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Domain"
        '
        'TBProxyPort
        '
        Me.TBProxyPort.Location = New System.Drawing.Point(177, 373)
        Me.TBProxyPort.Margin = New System.Windows.Forms.Padding(4)
        Me.TBProxyPort.Name = "TBProxyPort"
        Me.TBProxyPort.Size = New System.Drawing.Size(132, 22)
        Me.TBProxyPort.TabIndex = 15
        Me.TBProxyPort.Text = "8080"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(19, 462)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(73, 17)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Username"
        '
        'TBPassword
        '
        Me.TBPassword.Location = New System.Drawing.Point(207, 481)
        Me.TBPassword.Margin = New System.Windows.Forms.Padding(4)
        Me.TBPassword.Name = "TBPassword"
        Me.TBPassword.Size = New System.Drawing.Size(132, 22)
        Me.TBPassword.TabIndex = 17
        Me.TBPassword.UseSystemPasswordChar = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(203, 462)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 17)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Password"
        '
        'CBVerbose
        '
        Me.CBVerbose.AutoSize = True
        Me.CBVerbose.Location = New System.Drawing.Point(425, 485)
        Me.CBVerbose.Margin = New System.Windows.Forms.Padding(4)
        Me.CBVerbose.Name = "CBVerbose"
        Me.CBVerbose.Size = New System.Drawing.Size(219, 21)
        Me.CBVerbose.TabIndex = 19
        Me.CBVerbose.Text = "Verbose Mode for Activity Log"
        Me.CBVerbose.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(383, 9)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 17)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Activity Log"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(396, 15)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(837, 503)
        Me.Panel1.TabIndex = 21
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(27, 64)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(284, 28)
        Me.Button1.TabIndex = 22
        Me.Button1.Text = "Do Timer Tick Right Now!"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'cbClosePricesIntraday
        '
        Me.cbClosePricesIntraday.AutoSize = True
        Me.cbClosePricesIntraday.Location = New System.Drawing.Point(16, 129)
        Me.cbClosePricesIntraday.Margin = New System.Windows.Forms.Padding(4)
        Me.cbClosePricesIntraday.Name = "cbClosePricesIntraday"
        Me.cbClosePricesIntraday.Size = New System.Drawing.Size(273, 21)
        Me.cbClosePricesIntraday.TabIndex = 23
        Me.cbClosePricesIntraday.Text = "Update Closing Prices Intraday - Force"
        Me.cbClosePricesIntraday.UseVisualStyleBackColor = True
        '
        'cbUpdateHistoricalPrices
        '
        Me.cbUpdateHistoricalPrices.AutoSize = True
        Me.cbUpdateHistoricalPrices.Location = New System.Drawing.Point(16, 294)
        Me.cbUpdateHistoricalPrices.Margin = New System.Windows.Forms.Padding(4)
        Me.cbUpdateHistoricalPrices.Name = "cbUpdateHistoricalPrices"
        Me.cbUpdateHistoricalPrices.Size = New System.Drawing.Size(259, 21)
        Me.cbUpdateHistoricalPrices.TabIndex = 24
        Me.cbUpdateHistoricalPrices.Text = "Update Historical Prices Using Chart"
        Me.cbUpdateHistoricalPrices.UseVisualStyleBackColor = True
        '
        'CBDev
        '
        Me.CBDev.AutoSize = True
        Me.CBDev.Checked = True
        Me.CBDev.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBDev.Location = New System.Drawing.Point(16, 236)
        Me.CBDev.Margin = New System.Windows.Forms.Padding(4)
        Me.CBDev.Name = "CBDev"
        Me.CBDev.Size = New System.Drawing.Size(195, 21)
        Me.CBDev.TabIndex = 25
        Me.CBDev.Text = "Update To Dev DB as well"
        Me.CBDev.UseVisualStyleBackColor = True
        '
        'CBExitOnce
        '
        Me.CBExitOnce.AutoSize = True
        Me.CBExitOnce.Location = New System.Drawing.Point(16, 265)
        Me.CBExitOnce.Margin = New System.Windows.Forms.Padding(4)
        Me.CBExitOnce.Name = "CBExitOnce"
        Me.CBExitOnce.Size = New System.Drawing.Size(172, 21)
        Me.CBExitOnce.TabIndex = 26
        Me.CBExitOnce.Text = "Exit after running once"
        Me.CBExitOnce.UseVisualStyleBackColor = True
        '
        'cbMaps
        '
        Me.cbMaps.AutoSize = True
        Me.cbMaps.Checked = True
        Me.cbMaps.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbMaps.Location = New System.Drawing.Point(16, 207)
        Me.cbMaps.Margin = New System.Windows.Forms.Padding(4)
        Me.cbMaps.Name = "cbMaps"
        Me.cbMaps.Size = New System.Drawing.Size(114, 21)
        Me.cbMaps.TabIndex = 27
        Me.cbMaps.Text = "Update Maps"
        Me.cbMaps.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cbMaps.UseVisualStyleBackColor = True
        Me.cbMaps.Visible = False
        '
        'ProfilePriceUpdater
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1249, 590)
        Me.Controls.Add(Me.cbMaps)
        Me.Controls.Add(Me.CBExitOnce)
        Me.Controls.Add(Me.CBDev)
        Me.Controls.Add(Me.cbUpdateHistoricalPrices)
        Me.Controls.Add(Me.cbClosePricesIntraday)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CBVerbose)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TBPassword)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TBProxyPort)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TBUsername)
        Me.Controls.Add(Me.TBDomain)
        Me.Controls.Add(Me.TBProxyServer)
        Me.Controls.Add(Me.CBUseProxy)
        Me.Controls.Add(Me.CBChart)
        Me.Controls.Add(Me.CBWebpage)
        Me.Controls.Add(Me.chkClosingPricesUpdate)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtInterval)
        Me.Controls.Add(Me.txtLog)
        Me.Controls.Add(Me.Panel1)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "ProfilePriceUpdater"
        Me.Text = "BelnoRex Price Updater"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GetUpdatesWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents txtInterval As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkTimer As System.Windows.Forms.Timer
    Friend WithEvents chkClosingPricesUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents CBWebpage As System.Windows.Forms.CheckBox
    Friend WithEvents CBChart As System.Windows.Forms.CheckBox
    Friend WithEvents CBUseProxy As System.Windows.Forms.CheckBox
    Friend WithEvents TBProxyServer As System.Windows.Forms.TextBox
    Friend WithEvents TBDomain As System.Windows.Forms.TextBox
    Friend WithEvents TBUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TBProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TBPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CBVerbose As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents cbClosePricesIntraday As System.Windows.Forms.CheckBox
    Friend WithEvents cbUpdateHistoricalPrices As System.Windows.Forms.CheckBox
    Friend WithEvents CBDev As System.Windows.Forms.CheckBox
    Friend WithEvents CBExitOnce As System.Windows.Forms.CheckBox
    Friend WithEvents cbMaps As System.Windows.Forms.CheckBox

End Class

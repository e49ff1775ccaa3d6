<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.bNext = New System.Windows.Forms.Button()
        Me.lWelcome = New System.Windows.Forms.Label()
        Me.lSetUp1 = New System.Windows.Forms.Label()
        Me.bInstall = New System.Windows.Forms.Button()
        Me.bUninstall = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.bBack = New System.Windows.Forms.Button()
        Me.lBG = New System.Windows.Forms.Label()
        Me.pb1 = New System.Windows.Forms.PictureBox()
        Me.pb2 = New System.Windows.Forms.PictureBox()
        Me.lSetUp2 = New System.Windows.Forms.Label()
        Me.pb3 = New System.Windows.Forms.PictureBox()
        Me.lSetUp3 = New System.Windows.Forms.Label()
        Me.bCancel = New System.Windows.Forms.Button()
        Me.cbLog = New System.Windows.Forms.CheckBox()
        Me.txtStatus = New System.Windows.Forms.TextBox()
        CType(Me.pb1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pb2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pb3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bNext
        '
        Me.bNext.Location = New System.Drawing.Point(900, 920)
        Me.bNext.Name = "bNext"
        Me.bNext.Size = New System.Drawing.Size(176, 51)
        Me.bNext.TabIndex = 0
        Me.bNext.Text = "Next >"
        Me.bNext.UseVisualStyleBackColor = True
        '
        'lWelcome
        '
        Me.lWelcome.AutoSize = True
        Me.lWelcome.BackColor = System.Drawing.Color.White
        Me.lWelcome.Location = New System.Drawing.Point(58, 327)
        Me.lWelcome.Name = "lWelcome"
        Me.lWelcome.Size = New System.Drawing.Size(548, 20)
        Me.lWelcome.TabIndex = 1
        Me.lWelcome.Text = "This Setup will install/UnInstall the BELRIZO Mouse-Driver. Click ""next"" To proceed"
        '
        'lSetUp1
        '
        Me.lSetUp1.BackColor = System.Drawing.Color.White
        Me.lSetUp1.Location = New System.Drawing.Point(110, 412)
        Me.lSetUp1.Name = "lSetUp1"
        Me.lSetUp1.Size = New System.Drawing.Size(177, 33)
        Me.lSetUp1.TabIndex = 2
        '
        'bInstall
        '
        Me.bInstall.Location = New System.Drawing.Point(250, 920)
        Me.bInstall.Name = "bInstall"
        Me.bInstall.Size = New System.Drawing.Size(176, 51)
        Me.bInstall.TabIndex = 3
        Me.bInstall.Text = "Install"
        Me.bInstall.UseVisualStyleBackColor = True
        '
        'bUninstall
        '
        Me.bUninstall.Location = New System.Drawing.Point(450, 920)
        Me.bUninstall.Name = "bUninstall"
        Me.bUninstall.Size = New System.Drawing.Size(176, 49)
        Me.bUninstall.TabIndex = 4
        Me.bUninstall.Text = "UnInstall"
        Me.bUninstall.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.OrangeRed
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(33, 215)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(706, 47)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Welcome to the MouseDriver-Setup"
        '
        'bBack
        '
        Me.bBack.Location = New System.Drawing.Point(700, 922)
        Me.bBack.Name = "bBack"
        Me.bBack.Size = New System.Drawing.Size(176, 49)
        Me.bBack.TabIndex = 6
        Me.bBack.Text = "<Back"
        Me.bBack.UseVisualStyleBackColor = True
        '
        'lBG
        '
        Me.lBG.BackColor = System.Drawing.Color.White
        Me.lBG.Location = New System.Drawing.Point(1, 171)
        Me.lBG.Name = "lBG"
        Me.lBG.Size = New System.Drawing.Size(1343, 749)
        Me.lBG.TabIndex = 7
        '
        'pb1
        '
        Me.pb1.BackColor = System.Drawing.Color.White
        Me.pb1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pb1.Location = New System.Drawing.Point(62, 421)
        Me.pb1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pb1.Name = "pb1"
        Me.pb1.Size = New System.Drawing.Size(16, 16)
        Me.pb1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pb1.TabIndex = 10
        Me.pb1.TabStop = False
        '
        'pb2
        '
        Me.pb2.BackColor = System.Drawing.Color.White
        Me.pb2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pb2.Location = New System.Drawing.Point(62, 483)
        Me.pb2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pb2.Name = "pb2"
        Me.pb2.Size = New System.Drawing.Size(16, 16)
        Me.pb2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pb2.TabIndex = 12
        Me.pb2.TabStop = False
        '
        'lSetUp2
        '
        Me.lSetUp2.BackColor = System.Drawing.Color.White
        Me.lSetUp2.Location = New System.Drawing.Point(110, 474)
        Me.lSetUp2.Name = "lSetUp2"
        Me.lSetUp2.Size = New System.Drawing.Size(177, 33)
        Me.lSetUp2.TabIndex = 11
        '
        'pb3
        '
        Me.pb3.BackColor = System.Drawing.Color.White
        Me.pb3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pb3.Location = New System.Drawing.Point(62, 543)
        Me.pb3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pb3.Name = "pb3"
        Me.pb3.Size = New System.Drawing.Size(16, 16)
        Me.pb3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pb3.TabIndex = 14
        Me.pb3.TabStop = False
        '
        'lSetUp3
        '
        Me.lSetUp3.BackColor = System.Drawing.Color.White
        Me.lSetUp3.Location = New System.Drawing.Point(110, 535)
        Me.lSetUp3.Name = "lSetUp3"
        Me.lSetUp3.Size = New System.Drawing.Size(177, 33)
        Me.lSetUp3.TabIndex = 13
        '
        'bCancel
        '
        Me.bCancel.Location = New System.Drawing.Point(1150, 920)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(176, 49)
        Me.bCancel.TabIndex = 17
        Me.bCancel.Text = "Cancel"
        Me.bCancel.UseVisualStyleBackColor = True
        '
        'cbLog
        '
        Me.cbLog.BackColor = System.Drawing.Color.White
        Me.cbLog.Location = New System.Drawing.Point(297, 695)
        Me.cbLog.Name = "cbLog"
        Me.cbLog.Size = New System.Drawing.Size(1015, 45)
        Me.cbLog.TabIndex = 19
        Me.cbLog.Text = "Create log-data"
        Me.cbLog.UseVisualStyleBackColor = False
        '
        'txtStatus
        '
        Me.txtStatus.Location = New System.Drawing.Point(297, 390)
        Me.txtStatus.Multiline = True
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.ReadOnly = True
        Me.txtStatus.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtStatus.Size = New System.Drawing.Size(1015, 299)
        Me.txtStatus.TabIndex = 20
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(1341, 1001)
        Me.Controls.Add(Me.txtStatus)
        Me.Controls.Add(Me.cbLog)
        Me.Controls.Add(Me.bCancel)
        Me.Controls.Add(Me.pb3)
        Me.Controls.Add(Me.lSetUp3)
        Me.Controls.Add(Me.pb2)
        Me.Controls.Add(Me.lSetUp2)
        Me.Controls.Add(Me.pb1)
        Me.Controls.Add(Me.bBack)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.bUninstall)
        Me.Controls.Add(Me.bInstall)
        Me.Controls.Add(Me.lSetUp1)
        Me.Controls.Add(Me.lWelcome)
        Me.Controls.Add(Me.bNext)
        Me.Controls.Add(Me.lBG)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "MouseDriver-Setup"
        CType(Me.pb1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pb2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pb3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents bNext As System.Windows.Forms.Button
    Friend WithEvents lWelcome As System.Windows.Forms.Label
    Friend WithEvents lSetUp1 As System.Windows.Forms.Label
    Friend WithEvents bInstall As System.Windows.Forms.Button
    Friend WithEvents bUninstall As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents bBack As System.Windows.Forms.Button
    Friend WithEvents lBG As System.Windows.Forms.Label
    Friend WithEvents pb1 As System.Windows.Forms.PictureBox
    Friend WithEvents pb2 As System.Windows.Forms.PictureBox
    Friend WithEvents lSetUp2 As System.Windows.Forms.Label
    Friend WithEvents pb3 As System.Windows.Forms.PictureBox
    Friend WithEvents lSetUp3 As System.Windows.Forms.Label
    Friend WithEvents bCancel As System.Windows.Forms.Button
    Friend WithEvents cbLog As System.Windows.Forms.CheckBox
    Friend WithEvents txtStatus As System.Windows.Forms.TextBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.OpenOrbDialog = New System.Windows.Forms.OpenFileDialog()
        Me.Info = New System.Windows.Forms.Label()
        Me.plPublisher = New System.Windows.Forms.Panel()
        Me.lllPublisher = New System.Windows.Forms.LinkLabel()
        Me.llPublisher = New System.Windows.Forms.Label()
        Me.pbPublisher = New System.Windows.Forms.PictureBox()
        Me.plDeveloper = New System.Windows.Forms.Panel()
        Me.lllDeveloper = New System.Windows.Forms.LinkLabel()
        Me.llDeveloper = New System.Windows.Forms.Label()
        Me.pbDeveloper = New System.Windows.Forms.PictureBox()
        Me.RestoreOriginalExplorerBackup = New System.Windows.Forms.Label()
        Me.CurrentOrb = New System.Windows.Forms.Label()
        Me.CurrentOrbPreview = New System.Windows.Forms.PictureBox()
        Me.SelectChangeStartButton = New System.Windows.Forms.Label()
        Me.plPublisher.SuspendLayout()
        CType(Me.pbPublisher, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.plDeveloper.SuspendLayout()
        CType(Me.pbDeveloper, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CurrentOrbPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OpenOrbDialog
        '
        Me.OpenOrbDialog.Filter = "Bitmap|*.bmp"
        Me.OpenOrbDialog.InitialDirectory = "Sample Orbs"
        Me.OpenOrbDialog.Title = "Open new start orb bitmap:"
        '
        'Info
        '
        Me.Info.Font = New System.Drawing.Font("Segoe UI", 7.5!)
        Me.Info.Location = New System.Drawing.Point(69, 123)
        Me.Info.Name = "Info"
        Me.Info.Size = New System.Drawing.Size(302, 65)
        Me.Info.TabIndex = 29
        Me.Info.Text = resources.GetString("Info.Text")
        '
        'plPublisher
        '
        Me.plPublisher.Controls.Add(Me.lllPublisher)
        Me.plPublisher.Controls.Add(Me.llPublisher)
        Me.plPublisher.Controls.Add(Me.pbPublisher)
        Me.plPublisher.Location = New System.Drawing.Point(196, 200)
        Me.plPublisher.Name = "plPublisher"
        Me.plPublisher.Size = New System.Drawing.Size(171, 50)
        Me.plPublisher.TabIndex = 31
        '
        'lllPublisher
        '
        Me.lllPublisher.AutoSize = True
        Me.lllPublisher.Font = New System.Drawing.Font("Segoe Print", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lllPublisher.Location = New System.Drawing.Point(50, 28)
        Me.lllPublisher.Name = "lllPublisher"
        Me.lllPublisher.Size = New System.Drawing.Size(123, 19)
        Me.lllPublisher.TabIndex = 2
        Me.lllPublisher.TabStop = True
        Me.lllPublisher.Text = "publisher.example"
        '
        'llPublisher
        '
        Me.llPublisher.AutoSize = True
        Me.llPublisher.Font = New System.Drawing.Font("Segoe Print", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llPublisher.Location = New System.Drawing.Point(51, 3)
        Me.llPublisher.Name = "llPublisher"
        Me.llPublisher.Size = New System.Drawing.Size(120, 21)
        Me.llPublisher.TabIndex = 1
        Me.llPublisher.Text = "Northwind Tips"
        '
        'pbPublisher
        '
        Me.pbPublisher.Image = My.Resources.PublisherIcon
        Me.pbPublisher.Location = New System.Drawing.Point(0, 0)
        Me.pbPublisher.Name = "pbPublisher"
        Me.pbPublisher.Size = New System.Drawing.Size(50, 50)
        Me.pbPublisher.TabIndex = 0
        Me.pbPublisher.TabStop = False
        '
        'plDeveloper
        '
        Me.plDeveloper.Controls.Add(Me.lllDeveloper)
        Me.plDeveloper.Controls.Add(Me.llDeveloper)
        Me.plDeveloper.Controls.Add(Me.pbDeveloper)
        Me.plDeveloper.Location = New System.Drawing.Point(12, 200)
        Me.plDeveloper.Name = "plDeveloper"
        Me.plDeveloper.Size = New System.Drawing.Size(171, 50)
        Me.plDeveloper.TabIndex = 30
        '
        'lllDeveloper
        '
        Me.lllDeveloper.AutoSize = True
        Me.lllDeveloper.Font = New System.Drawing.Font("Segoe Print", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lllDeveloper.Location = New System.Drawing.Point(56, 27)
        Me.lllDeveloper.Name = "lllDeveloper"
        Me.lllDeveloper.Size = New System.Drawing.Size(108, 21)
        Me.lllDeveloper.TabIndex = 2
        Me.lllDeveloper.TabStop = True
        Me.lllDeveloper.Text = "www.developer.example"
        '
        'llDeveloper
        '
        Me.llDeveloper.AutoSize = True
        Me.llDeveloper.Font = New System.Drawing.Font("Segoe Print", 9.5!, System.Drawing.FontStyle.Bold)
        Me.llDeveloper.Location = New System.Drawing.Point(54, 3)
        Me.llDeveloper.Name = "llDeveloper"
        Me.llDeveloper.Size = New System.Drawing.Size(111, 23)
        Me.llDeveloper.TabIndex = 1
        Me.llDeveloper.Text = "Jordan Avery"
        '
        'pbDeveloper
        '
        Me.pbDeveloper.Image = My.Resources.DeveloperIcon
        Me.pbDeveloper.Location = New System.Drawing.Point(0, 0)
        Me.pbDeveloper.Name = "pbDeveloper"
        Me.pbDeveloper.Size = New System.Drawing.Size(50, 50)
        Me.pbDeveloper.TabIndex = 0
        Me.pbDeveloper.TabStop = False
        '
        'RestoreOriginalExplorerBackup
        '
        Me.RestoreOriginalExplorerBackup.Font = New System.Drawing.Font("Segoe UI Semibold", 12.75!)
        Me.RestoreOriginalExplorerBackup.Image = My.Resources.ExplorerIconDefault
        Me.RestoreOriginalExplorerBackup.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RestoreOriginalExplorerBackup.Location = New System.Drawing.Point(67, 68)
        Me.RestoreOriginalExplorerBackup.Name = "RestoreOriginalExplorerBackup"
        Me.RestoreOriginalExplorerBackup.Size = New System.Drawing.Size(305, 54)
        Me.RestoreOriginalExplorerBackup.TabIndex = 28
        Me.RestoreOriginalExplorerBackup.Text = "Restore Original Explorer Backup"
        Me.RestoreOriginalExplorerBackup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CurrentOrb
        '
        Me.CurrentOrb.Font = New System.Drawing.Font("Segoe UI Semibold", 9.0!)
        Me.CurrentOrb.Image = My.Resources.SmallOrbIcon
        Me.CurrentOrb.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CurrentOrb.Location = New System.Drawing.Point(3, 3)
        Me.CurrentOrb.Name = "CurrentOrb"
        Me.CurrentOrb.Size = New System.Drawing.Size(67, 20)
        Me.CurrentOrb.TabIndex = 24
        Me.CurrentOrb.Text = "Current"
        Me.CurrentOrb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CurrentOrbPreview
        '
        Me.CurrentOrbPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CurrentOrbPreview.Location = New System.Drawing.Point(7, 26)
        Me.CurrentOrbPreview.Name = "CurrentOrbPreview"
        Me.CurrentOrbPreview.Size = New System.Drawing.Size(54, 162)
        Me.CurrentOrbPreview.TabIndex = 19
        Me.CurrentOrbPreview.TabStop = False
        '
        'SelectChangeStartButton
        '
        Me.SelectChangeStartButton.Font = New System.Drawing.Font("Segoe UI Semibold", 14.0!)
        Me.SelectChangeStartButton.Image = My.Resources.OrbIconDefault
        Me.SelectChangeStartButton.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.SelectChangeStartButton.Location = New System.Drawing.Point(65, 19)
        Me.SelectChangeStartButton.Name = "SelectChangeStartButton"
        Me.SelectChangeStartButton.Size = New System.Drawing.Size(315, 54)
        Me.SelectChangeStartButton.TabIndex = 27
        Me.SelectChangeStartButton.Text = "Select && Change Start Button"
        Me.SelectChangeStartButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(379, 262)
        Me.Controls.Add(Me.SelectChangeStartButton)
        Me.Controls.Add(Me.plPublisher)
        Me.Controls.Add(Me.plDeveloper)
        Me.Controls.Add(Me.Info)
        Me.Controls.Add(Me.RestoreOriginalExplorerBackup)
        Me.Controls.Add(Me.CurrentOrb)
        Me.Controls.Add(Me.CurrentOrbPreview)
        Me.Font = New System.Drawing.Font("Segoe UI Semibold", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Main"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Windows 7 Start Button Changer v2.0"
        Me.TopMost = True
        Me.plPublisher.ResumeLayout(False)
        Me.plPublisher.PerformLayout()
        CType(Me.pbPublisher, System.ComponentModel.ISupportInitialize).EndInit()
        Me.plDeveloper.ResumeLayout(False)
        Me.plDeveloper.PerformLayout()
        CType(Me.pbDeveloper, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CurrentOrbPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OpenOrbDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CurrentOrbPreview As System.Windows.Forms.PictureBox
    Friend WithEvents CurrentOrb As System.Windows.Forms.Label
    Friend WithEvents SelectChangeStartButton As System.Windows.Forms.Label
    Friend WithEvents RestoreOriginalExplorerBackup As System.Windows.Forms.Label
    Friend WithEvents Info As System.Windows.Forms.Label
    Friend WithEvents plPublisher As System.Windows.Forms.Panel
    Friend WithEvents lllPublisher As System.Windows.Forms.LinkLabel
    Friend WithEvents llPublisher As System.Windows.Forms.Label
    Friend WithEvents pbPublisher As System.Windows.Forms.PictureBox
    Friend WithEvents plDeveloper As System.Windows.Forms.Panel
    Friend WithEvents lllDeveloper As System.Windows.Forms.LinkLabel
    Friend WithEvents llDeveloper As System.Windows.Forms.Label
    Friend WithEvents pbDeveloper As System.Windows.Forms.PictureBox

End Class

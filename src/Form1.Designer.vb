<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dlgFolderBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.txtDirectoryPath = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtNewName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblNewDesignPath = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtOldStrg = New System.Windows.Forms.TextBox()
        Me.BTschreiben = New System.Windows.Forms.CheckBox()
        Me.Auftragscheib = New System.Windows.Forms.CheckBox()
        Me.Auftragsnr = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(200, 15)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(68, 23)
        Me.btnBrowse.TabIndex = 0
        Me.btnBrowse.Text = "Suchen..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'txtDirectoryPath
        '
        Me.txtDirectoryPath.Enabled = False
        Me.txtDirectoryPath.Location = New System.Drawing.Point(15, 44)
        Me.txtDirectoryPath.Name = "txtDirectoryPath"
        Me.txtDirectoryPath.Size = New System.Drawing.Size(492, 20)
        Me.txtDirectoryPath.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Pfad der alten Baugruppe"
        '
        'txtNewName
        '
        Me.txtNewName.Location = New System.Drawing.Point(15, 146)
        Me.txtNewName.Name = "txtNewName"
        Me.txtNewName.Size = New System.Drawing.Size(265, 20)
        Me.txtNewName.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 130)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "neue Zeichenfolge"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 169)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Zielpfad"
        '
        'lblNewDesignPath
        '
        Me.lblNewDesignPath.AutoSize = True
        Me.lblNewDesignPath.Location = New System.Drawing.Point(108, 169)
        Me.lblNewDesignPath.Name = "lblNewDesignPath"
        Me.lblNewDesignPath.Size = New System.Drawing.Size(0, 13)
        Me.lblNewDesignPath.TabIndex = 6
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(351, 274)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(432, 274)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Abbrechen"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(138, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "zu ersetzende Zeichenfolge"
        '
        'txtOldStrg
        '
        Me.txtOldStrg.Location = New System.Drawing.Point(15, 96)
        Me.txtOldStrg.Name = "txtOldStrg"
        Me.txtOldStrg.Size = New System.Drawing.Size(265, 20)
        Me.txtOldStrg.TabIndex = 12
        '
        'BTschreiben
        '
        Me.BTschreiben.AutoSize = True
        Me.BTschreiben.Checked = True
        Me.BTschreiben.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BTschreiben.Location = New System.Drawing.Point(15, 196)
        Me.BTschreiben.Name = "BTschreiben"
        Me.BTschreiben.Size = New System.Drawing.Size(171, 17)
        Me.BTschreiben.TabIndex = 14
        Me.BTschreiben.Text = "Bauteilnummern überschreiben"
        Me.BTschreiben.UseVisualStyleBackColor = True
        '
        'Auftragscheib
        '
        Me.Auftragscheib.AutoSize = True
        Me.Auftragscheib.Checked = True
        Me.Auftragscheib.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Auftragscheib.Location = New System.Drawing.Point(15, 220)
        Me.Auftragscheib.Name = "Auftragscheib"
        Me.Auftragscheib.Size = New System.Drawing.Size(172, 17)
        Me.Auftragscheib.TabIndex = 15
        Me.Auftragscheib.Text = "Auftragsnummer überschreiben"
        Me.Auftragscheib.UseVisualStyleBackColor = True
        '
        'Auftragsnr
        '
        Me.Auftragsnr.Location = New System.Drawing.Point(15, 244)
        Me.Auftragsnr.Name = "Auftragsnr"
        Me.Auftragsnr.Size = New System.Drawing.Size(265, 20)
        Me.Auftragsnr.TabIndex = 16
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(519, 309)
        Me.Controls.Add(Me.Auftragsnr)
        Me.Controls.Add(Me.Auftragscheib)
        Me.Controls.Add(Me.BTschreiben)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtOldStrg)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblNewDesignPath)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtNewName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtDirectoryPath)
        Me.Controls.Add(Me.btnBrowse)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.Text = "BELREVIO-Kopieren"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dlgFolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtDirectoryPath As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNewName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblNewDesignPath As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtOldStrg As System.Windows.Forms.TextBox
    Friend WithEvents BTschreiben As System.Windows.Forms.CheckBox
    Friend WithEvents Auftragscheib As System.Windows.Forms.CheckBox
    Friend WithEvents Auftragsnr As System.Windows.Forms.TextBox

End Class

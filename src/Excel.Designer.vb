<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Excel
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
        Me.browse4Excel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtExcel = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.rbtnReplace = New System.Windows.Forms.RadioButton()
        Me.rbtnAppend = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.browseForDB = New System.Windows.Forms.Button()
        Me.txtDatabase = New System.Windows.Forms.TextBox()
        Me.importButton = New System.Windows.Forms.Button()
        Me.exportButton = New System.Windows.Forms.Button()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.dlg = New System.Windows.Forms.OpenFileDialog()
        Me.ExcelTemplateButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'browse4Excel
        '
        Me.browse4Excel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.browse4Excel.Location = New System.Drawing.Point(541, 19)
        Me.browse4Excel.Name = "browse4Excel"
        Me.browse4Excel.Size = New System.Drawing.Size(24, 20)
        Me.browse4Excel.TabIndex = 12
        Me.browse4Excel.Text = "..."
        Me.browse4Excel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(-90, 129)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Database"
        '
        'txtExcel
        '
        Me.txtExcel.Location = New System.Drawing.Point(64, 18)
        Me.txtExcel.Name = "txtExcel"
        Me.txtExcel.Size = New System.Drawing.Size(462, 20)
        Me.txtExcel.TabIndex = 10
        Me.txtExcel.Text = "C:\Source\911TrainerMaint\File1.xls"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Excel file"
        '
        'rbtnReplace
        '
        Me.rbtnReplace.AutoSize = True
        Me.rbtnReplace.Checked = True
        Me.rbtnReplace.Location = New System.Drawing.Point(64, 82)
        Me.rbtnReplace.Name = "rbtnReplace"
        Me.rbtnReplace.Size = New System.Drawing.Size(148, 17)
        Me.rbtnReplace.TabIndex = 14
        Me.rbtnReplace.TabStop = True
        Me.rbtnReplace.Text = "Replace all data on import"
        Me.rbtnReplace.UseVisualStyleBackColor = True
        '
        'rbtnAppend
        '
        Me.rbtnAppend.AutoSize = True
        Me.rbtnAppend.Location = New System.Drawing.Point(64, 105)
        Me.rbtnAppend.Name = "rbtnAppend"
        Me.rbtnAppend.Size = New System.Drawing.Size(202, 17)
        Me.rbtnAppend.TabIndex = 15
        Me.rbtnAppend.Text = "Add Excel data to database on import"
        Me.rbtnAppend.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Database"
        '
        'browseForDB
        '
        Me.browseForDB.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.browseForDB.Location = New System.Drawing.Point(542, 50)
        Me.browseForDB.Name = "browseForDB"
        Me.browseForDB.Size = New System.Drawing.Size(24, 20)
        Me.browseForDB.TabIndex = 17
        Me.browseForDB.Text = "..."
        Me.browseForDB.UseVisualStyleBackColor = True
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(65, 49)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(462, 20)
        Me.txtDatabase.TabIndex = 16
        Me.txtDatabase.Text = "C:\Source\911TrainerMaint\ali.mdb"
        '
        'importButton
        '
        Me.importButton.Location = New System.Drawing.Point(119, 150)
        Me.importButton.Name = "importButton"
        Me.importButton.Size = New System.Drawing.Size(75, 23)
        Me.importButton.TabIndex = 19
        Me.importButton.Text = "Import"
        Me.importButton.UseVisualStyleBackColor = True
        '
        'exportButton
        '
        Me.exportButton.Location = New System.Drawing.Point(250, 150)
        Me.exportButton.Name = "exportButton"
        Me.exportButton.Size = New System.Drawing.Size(75, 23)
        Me.exportButton.TabIndex = 20
        Me.exportButton.Text = "Export"
        Me.exportButton.UseVisualStyleBackColor = True
        '
        'closeButton
        '
        Me.closeButton.Location = New System.Drawing.Point(381, 150)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(75, 23)
        Me.closeButton.TabIndex = 21
        Me.closeButton.Text = "Close"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'dlg
        '
        Me.dlg.FileName = "OpenFileDialog1"
        '
        'ExcelTemplateButton
        '
        Me.ExcelTemplateButton.Location = New System.Drawing.Point(174, 179)
        Me.ExcelTemplateButton.Name = "ExcelTemplateButton"
        Me.ExcelTemplateButton.Size = New System.Drawing.Size(212, 23)
        Me.ExcelTemplateButton.TabIndex = 22
        Me.ExcelTemplateButton.Text = "Create empty Excel Template"
        Me.ExcelTemplateButton.UseVisualStyleBackColor = True
        '
        'Excel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(574, 216)
        Me.Controls.Add(Me.ExcelTemplateButton)
        Me.Controls.Add(Me.closeButton)
        Me.Controls.Add(Me.exportButton)
        Me.Controls.Add(Me.importButton)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.browseForDB)
        Me.Controls.Add(Me.txtDatabase)
        Me.Controls.Add(Me.rbtnAppend)
        Me.Controls.Add(Me.rbtnReplace)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.browse4Excel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtExcel)
        Me.Name = "Excel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Excel Interface"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents browse4Excel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtExcel As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbtnReplace As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnAppend As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents browseForDB As System.Windows.Forms.Button
    Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
    Friend WithEvents importButton As System.Windows.Forms.Button
    Friend WithEvents exportButton As System.Windows.Forms.Button
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents dlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ExcelTemplateButton As System.Windows.Forms.Button
End Class

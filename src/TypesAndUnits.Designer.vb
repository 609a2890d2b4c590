<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TypesAndUnits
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
        Me.grdCallType = New System.Windows.Forms.DataGridView()
        Me.grdUnit = New System.Windows.Forms.DataGridView()
        Me.saveButton = New System.Windows.Forms.Button()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.browseButton = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtIniFile = New System.Windows.Forms.TextBox()
        Me.dlg = New System.Windows.Forms.OpenFileDialog()
        Me.importButton = New System.Windows.Forms.Button()
        Me.ExportButton = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ImpotTypesButton = New System.Windows.Forms.Button()
        Me.ImportUnitsButton = New System.Windows.Forms.Button()
        Me.TemplateButton = New System.Windows.Forms.Button()
        CType(Me.grdCallType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdCallType
        '
        Me.grdCallType.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdCallType.Location = New System.Drawing.Point(32, 68)
        Me.grdCallType.Name = "grdCallType"
        Me.grdCallType.Size = New System.Drawing.Size(605, 150)
        Me.grdCallType.TabIndex = 3
        '
        'grdUnit
        '
        Me.grdUnit.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdUnit.Location = New System.Drawing.Point(32, 270)
        Me.grdUnit.Name = "grdUnit"
        Me.grdUnit.Size = New System.Drawing.Size(605, 150)
        Me.grdUnit.TabIndex = 5
        '
        'saveButton
        '
        Me.saveButton.Location = New System.Drawing.Point(489, 427)
        Me.saveButton.Name = "saveButton"
        Me.saveButton.Size = New System.Drawing.Size(75, 23)
        Me.saveButton.TabIndex = 11
        Me.saveButton.Text = "Save"
        Me.saveButton.UseVisualStyleBackColor = True
        '
        'closeButton
        '
        Me.closeButton.Location = New System.Drawing.Point(577, 427)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(75, 23)
        Me.closeButton.TabIndex = 12
        Me.closeButton.Text = "Close"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(29, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Call Types"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(29, 254)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Units"
        '
        'browseButton
        '
        Me.browseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.browseButton.Location = New System.Drawing.Point(581, 21)
        Me.browseButton.Name = "browseButton"
        Me.browseButton.Size = New System.Drawing.Size(24, 20)
        Me.browseButton.TabIndex = 1
        Me.browseButton.Text = "..."
        Me.browseButton.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(34, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = ".ini File"
        '
        'txtIniFile
        '
        Me.txtIniFile.Location = New System.Drawing.Point(92, 20)
        Me.txtIniFile.Name = "txtIniFile"
        Me.txtIniFile.Size = New System.Drawing.Size(483, 20)
        Me.txtIniFile.TabIndex = 0
        '
        'dlg
        '
        Me.dlg.FileName = "OpenFileDialog1"
        '
        'importButton
        '
        Me.importButton.Location = New System.Drawing.Point(210, 427)
        Me.importButton.Name = "importButton"
        Me.importButton.Size = New System.Drawing.Size(75, 23)
        Me.importButton.TabIndex = 8
        Me.importButton.Text = "Import Both"
        Me.ToolTip1.SetToolTip(Me.importButton, "Imports Call Types AND units from a single Excel file.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The file must contain two worksheets" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "One" & _
                " worksheet named CallType and " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "another worksheet named UnitName.")
        Me.importButton.UseVisualStyleBackColor = True
        '
        'ExportButton
        '
        Me.ExportButton.Location = New System.Drawing.Point(401, 427)
        Me.ExportButton.Name = "ExportButton"
        Me.ExportButton.Size = New System.Drawing.Size(75, 23)
        Me.ExportButton.TabIndex = 10
        Me.ExportButton.Text = "Export"
        Me.ToolTip1.SetToolTip(Me.ExportButton, "Exports both Call Types and Units to a single Excel file.")
        Me.ExportButton.UseVisualStyleBackColor = True
        '
        'ImpotTypesButton
        '
        Me.ImpotTypesButton.Location = New System.Drawing.Point(16, 427)
        Me.ImpotTypesButton.Name = "ImpotTypesButton"
        Me.ImpotTypesButton.Size = New System.Drawing.Size(84, 23)
        Me.ImpotTypesButton.TabIndex = 6
        Me.ImpotTypesButton.Text = "Import Types"
        Me.ToolTip1.SetToolTip(Me.ImpotTypesButton, "Imports only Call Types an Excel file.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The file must contain a worksheet name" & _
                "d CallType.")
        Me.ImpotTypesButton.UseVisualStyleBackColor = True
        '
        'ImportUnitsButton
        '
        Me.ImportUnitsButton.Location = New System.Drawing.Point(113, 427)
        Me.ImportUnitsButton.Name = "ImportUnitsButton"
        Me.ImportUnitsButton.Size = New System.Drawing.Size(84, 23)
        Me.ImportUnitsButton.TabIndex = 7
        Me.ImportUnitsButton.Text = "Import Units"
        Me.ToolTip1.SetToolTip(Me.ImportUnitsButton, "Imports only Call Types an Excel file.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The file must contain a worksheet name" & _
                "d UnitName.")
        Me.ImportUnitsButton.UseVisualStyleBackColor = True
        '
        'TemplateButton
        '
        Me.TemplateButton.Location = New System.Drawing.Point(298, 427)
        Me.TemplateButton.Name = "TemplateButton"
        Me.TemplateButton.Size = New System.Drawing.Size(90, 23)
        Me.TemplateButton.TabIndex = 9
        Me.TemplateButton.Text = "CreateTemplate"
        Me.ToolTip1.SetToolTip(Me.TemplateButton, "Imports Call Types AND units from a single Excel file.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The file must contain two worksheets" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "One" & _
                " worksheet named CallType and " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "another worksheet named UnitName.")
        Me.TemplateButton.UseVisualStyleBackColor = True
        '
        'TypesAndUnits
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(668, 497)
        Me.Controls.Add(Me.TemplateButton)
        Me.Controls.Add(Me.ImportUnitsButton)
        Me.Controls.Add(Me.ImpotTypesButton)
        Me.Controls.Add(Me.ExportButton)
        Me.Controls.Add(Me.importButton)
        Me.Controls.Add(Me.browseButton)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtIniFile)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.closeButton)
        Me.Controls.Add(Me.saveButton)
        Me.Controls.Add(Me.grdUnit)
        Me.Controls.Add(Me.grdCallType)
        Me.Name = "TypesAndUnits"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Call types and Units"
        CType(Me.grdCallType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdUnit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grdCallType As System.Windows.Forms.DataGridView
    Friend WithEvents grdUnit As System.Windows.Forms.DataGridView
    Friend WithEvents saveButton As System.Windows.Forms.Button
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents browseButton As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtIniFile As System.Windows.Forms.TextBox
    Friend WithEvents dlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents importButton As System.Windows.Forms.Button
    Friend WithEvents ExportButton As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ImpotTypesButton As System.Windows.Forms.Button
    Friend WithEvents ImportUnitsButton As System.Windows.Forms.Button
    Friend WithEvents TemplateButton As System.Windows.Forms.Button
End Class

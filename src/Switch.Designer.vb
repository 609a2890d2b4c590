<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Switch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Switch))
        Me.ExcelButton = New System.Windows.Forms.Button()
        Me.callTypeButton = New System.Windows.Forms.Button()
        Me.phonesButton = New System.Windows.Forms.Button()
        Me.toolTipper = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'ExcelButton
        '
        Me.ExcelButton.Location = New System.Drawing.Point(46, 42)
        Me.ExcelButton.Name = "ExcelButton"
        Me.ExcelButton.Size = New System.Drawing.Size(148, 23)
        Me.ExcelButton.TabIndex = 0
        Me.ExcelButton.Text = "Import New ALI Database"
        Me.toolTipper.SetToolTip(Me.ExcelButton, resources.GetString("ExcelButton.ToolTip"))
        Me.ExcelButton.UseVisualStyleBackColor = True
        '
        'callTypeButton
        '
        Me.callTypeButton.Location = New System.Drawing.Point(46, 148)
        Me.callTypeButton.Name = "callTypeButton"
        Me.callTypeButton.Size = New System.Drawing.Size(148, 23)
        Me.callTypeButton.TabIndex = 1
        Me.callTypeButton.Text = "Edit Types && Unit Names"
        Me.toolTipper.SetToolTip(Me.callTypeButton, resources.GetString("callTypeButton.ToolTip"))
        Me.callTypeButton.UseVisualStyleBackColor = True
        '
        'phonesButton
        '
        Me.phonesButton.Location = New System.Drawing.Point(46, 95)
        Me.phonesButton.Name = "phonesButton"
        Me.phonesButton.Size = New System.Drawing.Size(148, 23)
        Me.phonesButton.TabIndex = 4
        Me.phonesButton.Text = "Edit Current ALI Database"
        Me.toolTipper.SetToolTip(Me.phonesButton, resources.GetString("phonesButton.ToolTip"))
        Me.phonesButton.UseVisualStyleBackColor = True
        '
        'toolTipper
        '
        Me.toolTipper.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        '
        'Switch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(250, 241)
        Me.Controls.Add(Me.phonesButton)
        Me.Controls.Add(Me.callTypeButton)
        Me.Controls.Add(Me.ExcelButton)
        Me.Name = "Switch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Simulator Database Manager"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ExcelButton As System.Windows.Forms.Button
    Friend WithEvents callTypeButton As System.Windows.Forms.Button
    Friend WithEvents phonesButton As System.Windows.Forms.Button
    Friend WithEvents toolTipper As System.Windows.Forms.ToolTip

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PlotManPaperInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.UnitsLabel = New System.Windows.Forms.Label()
        Me.MetricUnits = New System.Windows.Forms.RadioButton()
        Me.ImperialUnits = New System.Windows.Forms.RadioButton()
        Me.WidthLabel = New System.Windows.Forms.Label()
        Me.WidthTxtBox = New System.Windows.Forms.TextBox()
        Me.HeightLabel = New System.Windows.Forms.Label()
        Me.HeightTxtBox = New System.Windows.Forms.TextBox()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.NameTxtBox = New System.Windows.Forms.TextBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.CleanButton = New System.Windows.Forms.Button()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.UnitsLabel1 = New System.Windows.Forms.Label()
        Me.UnitsLabel2 = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.CustomPaperList = New System.Windows.Forms.ListBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 15.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.UnitsLabel, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.MetricUnits, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ImperialUnits, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.WidthLabel, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.WidthTxtBox, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.HeightLabel, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.HeightTxtBox, 3, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.NameLabel, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.NameTxtBox, 3, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel1, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.UnitsLabel1, 4, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.UnitsLabel2, 4, 4)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 8
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(309, 237)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'UnitsLabel
        '
        Me.UnitsLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.UnitsLabel.AutoSize = True
        Me.UnitsLabel.Location = New System.Drawing.Point(22, 44)
        Me.UnitsLabel.Name = "UnitsLabel"
        Me.UnitsLabel.Size = New System.Drawing.Size(57, 13)
        Me.UnitsLabel.TabIndex = 0
        Me.UnitsLabel.Text = "UnitsLabel"
        '
        'MetricUnits
        '
        Me.MetricUnits.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MetricUnits.AutoSize = True
        Me.MetricUnits.Checked = True
        Me.MetricUnits.Location = New System.Drawing.Point(137, 42)
        Me.MetricUnits.Name = "MetricUnits"
        Me.MetricUnits.Size = New System.Drawing.Size(78, 17)
        Me.MetricUnits.TabIndex = 1
        Me.MetricUnits.TabStop = True
        Me.MetricUnits.Text = "MetricUnits"
        Me.MetricUnits.UseVisualStyleBackColor = True
        '
        'ImperialUnits
        '
        Me.ImperialUnits.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ImperialUnits.AutoSize = True
        Me.ImperialUnits.Location = New System.Drawing.Point(137, 65)
        Me.ImperialUnits.Name = "ImperialUnits"
        Me.ImperialUnits.Size = New System.Drawing.Size(85, 17)
        Me.ImperialUnits.TabIndex = 2
        Me.ImperialUnits.Text = "ImperialUnits"
        Me.ImperialUnits.UseVisualStyleBackColor = True
        '
        'WidthLabel
        '
        Me.WidthLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.WidthLabel.AutoSize = True
        Me.WidthLabel.Location = New System.Drawing.Point(22, 91)
        Me.WidthLabel.Name = "WidthLabel"
        Me.WidthLabel.Size = New System.Drawing.Size(61, 13)
        Me.WidthLabel.TabIndex = 3
        Me.WidthLabel.Text = "WidthLabel"
        '
        'WidthTxtBox
        '
        Me.WidthTxtBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WidthTxtBox.Location = New System.Drawing.Point(137, 88)
        Me.WidthTxtBox.Name = "WidthTxtBox"
        Me.WidthTxtBox.Size = New System.Drawing.Size(120, 20)
        Me.WidthTxtBox.TabIndex = 4
        '
        'HeightLabel
        '
        Me.HeightLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.HeightLabel.AutoSize = True
        Me.HeightLabel.Location = New System.Drawing.Point(22, 117)
        Me.HeightLabel.Name = "HeightLabel"
        Me.HeightLabel.Size = New System.Drawing.Size(64, 13)
        Me.HeightLabel.TabIndex = 5
        Me.HeightLabel.Text = "HeightLabel"
        '
        'HeightTxtBox
        '
        Me.HeightTxtBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HeightTxtBox.Location = New System.Drawing.Point(137, 114)
        Me.HeightTxtBox.Name = "HeightTxtBox"
        Me.HeightTxtBox.Size = New System.Drawing.Size(120, 20)
        Me.HeightTxtBox.TabIndex = 6
        '
        'NameLabel
        '
        Me.NameLabel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.NameLabel.AutoSize = True
        Me.NameLabel.Location = New System.Drawing.Point(22, 143)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(61, 13)
        Me.NameLabel.TabIndex = 7
        Me.NameLabel.Text = "NameLabel"
        '
        'NameTxtBox
        '
        Me.NameTxtBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NameTxtBox.Location = New System.Drawing.Point(137, 140)
        Me.NameTxtBox.Name = "NameTxtBox"
        Me.NameTxtBox.Size = New System.Drawing.Size(120, 20)
        Me.NameTxtBox.TabIndex = 8
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.FlowLayoutPanel1.AutoSize = True
        Me.FlowLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.SetColumnSpan(Me.FlowLayoutPanel1, 4)
        Me.FlowLayoutPanel1.Controls.Add(Me.SaveButton)
        Me.FlowLayoutPanel1.Controls.Add(Me.CleanButton)
        Me.FlowLayoutPanel1.Controls.Add(Me.DeleteButton)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(47, 166)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(214, 29)
        Me.FlowLayoutPanel1.TabIndex = 10
        '
        'SaveButton
        '
        Me.SaveButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SaveButton.AutoSize = True
        Me.SaveButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SaveButton.Location = New System.Drawing.Point(3, 3)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(73, 23)
        Me.SaveButton.TabIndex = 9
        Me.SaveButton.Text = "SaveButton"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'CleanButton
        '
        Me.CleanButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CleanButton.AutoSize = True
        Me.CleanButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CleanButton.Location = New System.Drawing.Point(82, 3)
        Me.CleanButton.Name = "CleanButton"
        Me.CleanButton.Size = New System.Drawing.Size(75, 23)
        Me.CleanButton.TabIndex = 10
        Me.CleanButton.Text = "CleanButton"
        Me.CleanButton.UseVisualStyleBackColor = True
        '
        'DeleteButton
        '
        Me.DeleteButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.DeleteButton.AutoSize = True
        Me.DeleteButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.DeleteButton.Location = New System.Drawing.Point(163, 3)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(48, 23)
        Me.DeleteButton.TabIndex = 11
        Me.DeleteButton.Text = "Delete"
        Me.DeleteButton.UseVisualStyleBackColor = True
        '
        'UnitsLabel1
        '
        Me.UnitsLabel1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.UnitsLabel1.AutoSize = True
        Me.UnitsLabel1.Location = New System.Drawing.Point(263, 91)
        Me.UnitsLabel1.Name = "UnitsLabel1"
        Me.UnitsLabel1.Size = New System.Drawing.Size(23, 13)
        Me.UnitsLabel1.TabIndex = 11
        Me.UnitsLabel1.Text = "mm"
        '
        'UnitsLabel2
        '
        Me.UnitsLabel2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.UnitsLabel2.AutoSize = True
        Me.UnitsLabel2.Location = New System.Drawing.Point(263, 117)
        Me.UnitsLabel2.Name = "UnitsLabel2"
        Me.UnitsLabel2.Size = New System.Drawing.Size(23, 13)
        Me.UnitsLabel2.TabIndex = 12
        Me.UnitsLabel2.Text = "mm"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.CustomPaperList)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TableLayoutPanel1)
        Me.SplitContainer1.Panel2MinSize = 280
        Me.SplitContainer1.Size = New System.Drawing.Size(484, 237)
        Me.SplitContainer1.SplitterDistance = 171
        Me.SplitContainer1.TabIndex = 1
        '
        'CustomPaperList
        '
        Me.CustomPaperList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CustomPaperList.FormattingEnabled = True
        Me.CustomPaperList.Location = New System.Drawing.Point(0, 0)
        Me.CustomPaperList.Name = "CustomPaperList"
        Me.CustomPaperList.Size = New System.Drawing.Size(171, 237)
        Me.CustomPaperList.TabIndex = 0
        '
        'PlotManPaperInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 237)
        Me.Controls.Add(Me.SplitContainer1)
        Me.MinimumSize = New System.Drawing.Size(500, 275)
        Me.Name = "PlotManPaperInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PlotMan PaperInfo"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents UnitsLabel As Label
    Friend WithEvents MetricUnits As RadioButton
    Friend WithEvents ImperialUnits As RadioButton
    Friend WithEvents WidthLabel As Label
    Friend WithEvents WidthTxtBox As TextBox
    Friend WithEvents HeightLabel As Label
    Friend WithEvents HeightTxtBox As TextBox
    Friend WithEvents NameLabel As Label
    Friend WithEvents NameTxtBox As TextBox
    Friend WithEvents UnitsLabel1 As Label
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents SaveButton As Button
    Friend WithEvents CleanButton As Button
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents CustomPaperList As ListBox
    Friend WithEvents UnitsLabel2 As Label
    Friend WithEvents DeleteButton As Button
End Class

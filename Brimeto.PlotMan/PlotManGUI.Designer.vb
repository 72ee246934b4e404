<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotManGUI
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.SubprocessProgressbar = New System.Windows.Forms.ProgressBar()
        Me.SubprocessMessageLabel = New System.Windows.Forms.Label()
        Me.ProcessProgressbar = New System.Windows.Forms.ProgressBar()
        Me.ProcessMessageLabel = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.SubprocessProgressbar, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.SubprocessMessageLabel, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.ProcessProgressbar, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ProcessMessageLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 4)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 12)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 6
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(428, 120)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'SubprocessProgressbar
        '
        Me.SubprocessProgressbar.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SubprocessProgressbar.Location = New System.Drawing.Point(3, 55)
        Me.SubprocessProgressbar.Name = "SubprocessProgressbar"
        Me.SubprocessProgressbar.Size = New System.Drawing.Size(422, 20)
        Me.SubprocessProgressbar.TabIndex = 1
        '
        'SubprocessMessageLabel
        '
        Me.SubprocessMessageLabel.AutoSize = True
        Me.SubprocessMessageLabel.Location = New System.Drawing.Point(3, 39)
        Me.SubprocessMessageLabel.Name = "SubprocessMessageLabel"
        Me.SubprocessMessageLabel.Size = New System.Drawing.Size(106, 13)
        Me.SubprocessMessageLabel.TabIndex = 3
        Me.SubprocessMessageLabel.Text = "SubprocessMessage"
        '
        'ProcessProgressbar
        '
        Me.ProcessProgressbar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProcessProgressbar.Location = New System.Drawing.Point(3, 16)
        Me.ProcessProgressbar.Name = "ProcessProgressbar"
        Me.ProcessProgressbar.Size = New System.Drawing.Size(422, 20)
        Me.ProcessProgressbar.TabIndex = 0
        '
        'ProcessMessageLabel
        '
        Me.ProcessMessageLabel.AutoSize = True
        Me.ProcessMessageLabel.Location = New System.Drawing.Point(3, 0)
        Me.ProcessMessageLabel.Name = "ProcessMessageLabel"
        Me.ProcessMessageLabel.Size = New System.Drawing.Size(88, 13)
        Me.ProcessMessageLabel.TabIndex = 2
        Me.ProcessMessageLabel.Text = "ProcessMessage"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.CancelBtn, 1, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 81)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(422, 28)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(141, 3)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(139, 25)
        Me.CancelBtn.TabIndex = 0
        Me.CancelBtn.Text = "Cancelar"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'PlotManGUI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(452, 144)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.MaximizeBox = False
        Me.Name = "PlotManGUI"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Progress"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents ProcessMessageLabel As Label
    Friend WithEvents ProcessProgressbar As ProgressBar
    Friend WithEvents SubprocessMessageLabel As Label
    Friend WithEvents SubprocessProgressbar As ProgressBar
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents CancelBtn As Button
End Class

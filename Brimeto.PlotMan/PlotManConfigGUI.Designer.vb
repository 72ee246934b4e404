<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlotManConfigGUI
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
        Dim CheckBoxProperties3 As PresentationControls.CheckBoxProperties = New PresentationControls.CheckBoxProperties()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PlotManConfigGUI))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.LayoutOrderGroup = New System.Windows.Forms.GroupBox()
        Me.LayoutReverse = New System.Windows.Forms.CheckBox()
        Me.LayoutOrderLeftRight = New System.Windows.Forms.RadioButton()
        Me.LayoutOrderAlph = New System.Windows.Forms.RadioButton()
        Me.GenerationTypeGroup = New System.Windows.Forms.GroupBox()
        Me.WithLayersCheck = New System.Windows.Forms.CheckBox()
        Me.PlotType3 = New System.Windows.Forms.RadioButton()
        Me.PlotType2 = New System.Windows.Forms.RadioButton()
        Me.PlotType1 = New System.Windows.Forms.RadioButton()
        Me.OuterTablePaper = New System.Windows.Forms.TableLayoutPanel()
        Me.InnerTablePaper = New System.Windows.Forms.TableLayoutPanel()
        Me.QualityCombo = New System.Windows.Forms.ComboBox()
        Me.PaperCombo = New System.Windows.Forms.ComboBox()
        Me.labelQuality = New System.Windows.Forms.Label()
        Me.LabelPaper = New System.Windows.Forms.Label()
        Me.BlocksCheckCombo = New PresentationControls.CheckBoxComboBox()
        Me.LabelCTB = New System.Windows.Forms.Label()
        Me.LabelFrame = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.EditCTBPic = New System.Windows.Forms.PictureBox()
        Me.PlotStylesCombo = New System.Windows.Forms.ComboBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.PlotConfig = New System.Windows.Forms.Label()
        Me.FlowLayoutPanel3 = New System.Windows.Forms.FlowLayoutPanel()
        Me.VariousPapersButton = New System.Windows.Forms.Button()
        Me.EditPapersButton = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel4 = New System.Windows.Forms.FlowLayoutPanel()
        Me.ApplyPlotCfg = New System.Windows.Forms.Button()
        Me.LoadPlotCfg = New System.Windows.Forms.Button()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelDocuments = New System.Windows.Forms.Label()
        Me.LabelTargetPath = New System.Windows.Forms.Label()
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel()
        Me.TargetLocationBox = New System.Windows.Forms.TextBox()
        Me.SelectButton = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.PlotButton = New System.Windows.Forms.Button()
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.PlotPBar = New System.Windows.Forms.ProgressBar()
        Me.DocumentPBar = New System.Windows.Forms.ProgressBar()
        Me.PlotMsg = New System.Windows.Forms.Label()
        Me.SheetMsg = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Filename = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Path = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FileBlockNames = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FilePDFQuality = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FilePlotCfgTxt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FilePlotCfg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MenusFlowLayout = New System.Windows.Forms.FlowLayoutPanel()
        Me.FlowLayoutPanel5 = New System.Windows.Forms.FlowLayoutPanel()
        Me.ConfigurationPic = New System.Windows.Forms.PictureBox()
        Me.LabelConfiguration = New System.Windows.Forms.Label()
        Me.FlowLayoutPanel6 = New System.Windows.Forms.FlowLayoutPanel()
        Me.HelpPic = New System.Windows.Forms.PictureBox()
        Me.LabelHelp = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AdvancedViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreprocessArabicMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.UseTransparencyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UseLineWeightMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UsePlotStylesMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SHXCommentsMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LangSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.EnglishLang = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpanishLang = New System.Windows.Forms.ToolStripMenuItem()
        Me.CatalanLang = New System.Windows.Forms.ToolStripMenuItem()
        Me.GermanLang = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTipper = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AboutBrimetoMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserHandbookToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FeedbackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.DisableFramesMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.LayoutOrderGroup.SuspendLayout()
        Me.GenerationTypeGroup.SuspendLayout()
        Me.OuterTablePaper.SuspendLayout()
        Me.InnerTablePaper.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.EditCTBPic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel3.SuspendLayout()
        Me.FlowLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel8.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenusFlowLayout.SuspendLayout()
        Me.FlowLayoutPanel5.SuspendLayout()
        CType(Me.ConfigurationPic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel6.SuspendLayout()
        CType(Me.HelpPic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel4, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.DataGridView1, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.MenusFlowLayout, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(684, 511)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.AutoSize = True
        Me.TableLayoutPanel3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel3.ColumnCount = 5
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 350.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.LayoutOrderGroup, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.GenerationTypeGroup, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.OuterTablePaper, 1, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(20, 26)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel3.MinimumSize = New System.Drawing.Size(500, 100)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(644, 157)
        Me.TableLayoutPanel3.TabIndex = 8
        '
        'LayoutOrderGroup
        '
        Me.LayoutOrderGroup.AutoSize = True
        Me.LayoutOrderGroup.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.LayoutOrderGroup.Controls.Add(Me.LayoutReverse)
        Me.LayoutOrderGroup.Controls.Add(Me.LayoutOrderLeftRight)
        Me.LayoutOrderGroup.Controls.Add(Me.LayoutOrderAlph)
        Me.LayoutOrderGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutOrderGroup.Location = New System.Drawing.Point(500, 3)
        Me.LayoutOrderGroup.Name = "LayoutOrderGroup"
        Me.LayoutOrderGroup.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.LayoutOrderGroup.Size = New System.Drawing.Size(144, 151)
        Me.LayoutOrderGroup.TabIndex = 6
        Me.LayoutOrderGroup.TabStop = False
        Me.LayoutOrderGroup.Text = "LayoutOrder"
        '
        'LayoutReverse
        '
        Me.LayoutReverse.AutoSize = True
        Me.LayoutReverse.Location = New System.Drawing.Point(16, 56)
        Me.LayoutReverse.Margin = New System.Windows.Forms.Padding(0)
        Me.LayoutReverse.Name = "LayoutReverse"
        Me.LayoutReverse.Size = New System.Drawing.Size(92, 17)
        Me.LayoutReverse.TabIndex = 3
        Me.LayoutReverse.Text = "ReverseOrder"
        Me.LayoutReverse.UseVisualStyleBackColor = True
        '
        'LayoutOrderLeftRight
        '
        Me.LayoutOrderLeftRight.AutoSize = True
        Me.LayoutOrderLeftRight.Checked = True
        Me.LayoutOrderLeftRight.Location = New System.Drawing.Point(16, 16)
        Me.LayoutOrderLeftRight.Name = "LayoutOrderLeftRight"
        Me.LayoutOrderLeftRight.Size = New System.Drawing.Size(81, 17)
        Me.LayoutOrderLeftRight.TabIndex = 1
        Me.LayoutOrderLeftRight.TabStop = True
        Me.LayoutOrderLeftRight.Text = "LeftToRight"
        Me.LayoutOrderLeftRight.UseVisualStyleBackColor = True
        '
        'LayoutOrderAlph
        '
        Me.LayoutOrderAlph.AutoSize = True
        Me.LayoutOrderAlph.Location = New System.Drawing.Point(16, 35)
        Me.LayoutOrderAlph.Name = "LayoutOrderAlph"
        Me.LayoutOrderAlph.Size = New System.Drawing.Size(83, 17)
        Me.LayoutOrderAlph.TabIndex = 0
        Me.LayoutOrderAlph.Text = "Alphabetical"
        Me.LayoutOrderAlph.UseVisualStyleBackColor = True
        '
        'GenerationTypeGroup
        '
        Me.GenerationTypeGroup.AutoSize = True
        Me.GenerationTypeGroup.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GenerationTypeGroup.Controls.Add(Me.WithLayersCheck)
        Me.GenerationTypeGroup.Controls.Add(Me.PlotType3)
        Me.GenerationTypeGroup.Controls.Add(Me.PlotType2)
        Me.GenerationTypeGroup.Controls.Add(Me.PlotType1)
        Me.GenerationTypeGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GenerationTypeGroup.Location = New System.Drawing.Point(350, 3)
        Me.GenerationTypeGroup.Name = "GenerationTypeGroup"
        Me.GenerationTypeGroup.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.GenerationTypeGroup.Size = New System.Drawing.Size(144, 151)
        Me.GenerationTypeGroup.TabIndex = 5
        Me.GenerationTypeGroup.TabStop = False
        Me.GenerationTypeGroup.Text = "GenerationType"
        '
        'WithLayersCheck
        '
        Me.WithLayersCheck.AutoSize = True
        Me.WithLayersCheck.Checked = True
        Me.WithLayersCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.WithLayersCheck.Location = New System.Drawing.Point(16, 73)
        Me.WithLayersCheck.Margin = New System.Windows.Forms.Padding(0)
        Me.WithLayersCheck.Name = "WithLayersCheck"
        Me.WithLayersCheck.Size = New System.Drawing.Size(92, 17)
        Me.WithLayersCheck.TabIndex = 3
        Me.WithLayersCheck.Text = "WithLayerInfo"
        Me.WithLayersCheck.UseVisualStyleBackColor = True
        '
        'PlotType3
        '
        Me.PlotType3.AutoSize = True
        Me.PlotType3.Location = New System.Drawing.Point(16, 54)
        Me.PlotType3.Name = "PlotType3"
        Me.PlotType3.Size = New System.Drawing.Size(106, 17)
        Me.PlotType3.TabIndex = 2
        Me.PlotType3.Text = "FileForEverything"
        Me.PlotType3.UseVisualStyleBackColor = True
        '
        'PlotType2
        '
        Me.PlotType2.AutoSize = True
        Me.PlotType2.Location = New System.Drawing.Point(16, 35)
        Me.PlotType2.Name = "PlotType2"
        Me.PlotType2.Size = New System.Drawing.Size(84, 17)
        Me.PlotType2.TabIndex = 1
        Me.PlotType2.Text = "FilePerDWG"
        Me.PlotType2.UseVisualStyleBackColor = True
        '
        'PlotType1
        '
        Me.PlotType1.AutoSize = True
        Me.PlotType1.Checked = True
        Me.PlotType1.Location = New System.Drawing.Point(16, 16)
        Me.PlotType1.Name = "PlotType1"
        Me.PlotType1.Size = New System.Drawing.Size(96, 17)
        Me.PlotType1.TabIndex = 0
        Me.PlotType1.TabStop = True
        Me.PlotType1.Text = "FilePerDrawing"
        Me.PlotType1.UseVisualStyleBackColor = True
        '
        'OuterTablePaper
        '
        Me.OuterTablePaper.AutoSize = True
        Me.OuterTablePaper.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OuterTablePaper.ColumnCount = 1
        Me.OuterTablePaper.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OuterTablePaper.Controls.Add(Me.InnerTablePaper, 0, 0)
        Me.OuterTablePaper.Controls.Add(Me.FlowLayoutPanel1, 0, 1)
        Me.OuterTablePaper.Controls.Add(Me.FlowLayoutPanel3, 0, 3)
        Me.OuterTablePaper.Controls.Add(Me.FlowLayoutPanel4, 0, 2)
        Me.OuterTablePaper.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OuterTablePaper.Location = New System.Drawing.Point(-3, 0)
        Me.OuterTablePaper.Margin = New System.Windows.Forms.Padding(0)
        Me.OuterTablePaper.Name = "OuterTablePaper"
        Me.OuterTablePaper.RowCount = 4
        Me.OuterTablePaper.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OuterTablePaper.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OuterTablePaper.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OuterTablePaper.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OuterTablePaper.Size = New System.Drawing.Size(350, 157)
        Me.OuterTablePaper.TabIndex = 9
        '
        'InnerTablePaper
        '
        Me.InnerTablePaper.AutoSize = True
        Me.InnerTablePaper.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.InnerTablePaper.ColumnCount = 2
        Me.InnerTablePaper.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.InnerTablePaper.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.InnerTablePaper.Controls.Add(Me.QualityCombo, 1, 1)
        Me.InnerTablePaper.Controls.Add(Me.PaperCombo, 1, 3)
        Me.InnerTablePaper.Controls.Add(Me.labelQuality, 1, 0)
        Me.InnerTablePaper.Controls.Add(Me.LabelPaper, 1, 2)
        Me.InnerTablePaper.Controls.Add(Me.BlocksCheckCombo, 0, 1)
        Me.InnerTablePaper.Controls.Add(Me.LabelCTB, 0, 2)
        Me.InnerTablePaper.Controls.Add(Me.LabelFrame, 0, 0)
        Me.InnerTablePaper.Controls.Add(Me.TableLayoutPanel2, 0, 3)
        Me.InnerTablePaper.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InnerTablePaper.Location = New System.Drawing.Point(0, 0)
        Me.InnerTablePaper.Margin = New System.Windows.Forms.Padding(0)
        Me.InnerTablePaper.Name = "InnerTablePaper"
        Me.InnerTablePaper.RowCount = 4
        Me.InnerTablePaper.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.InnerTablePaper.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.InnerTablePaper.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.InnerTablePaper.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.InnerTablePaper.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.InnerTablePaper.Size = New System.Drawing.Size(350, 80)
        Me.InnerTablePaper.TabIndex = 6
        '
        'QualityCombo
        '
        Me.QualityCombo.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.QualityCombo.FormattingEnabled = True
        Me.QualityCombo.Location = New System.Drawing.Point(264, 16)
        Me.QualityCombo.Name = "QualityCombo"
        Me.QualityCombo.Size = New System.Drawing.Size(83, 21)
        Me.QualityCombo.TabIndex = 4
        '
        'PaperCombo
        '
        Me.PaperCombo.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PaperCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PaperCombo.FormattingEnabled = True
        Me.PaperCombo.Location = New System.Drawing.Point(264, 56)
        Me.PaperCombo.Name = "PaperCombo"
        Me.PaperCombo.Size = New System.Drawing.Size(83, 21)
        Me.PaperCombo.Sorted = True
        Me.PaperCombo.TabIndex = 4
        '
        'labelQuality
        '
        Me.labelQuality.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.labelQuality.AutoSize = True
        Me.labelQuality.Location = New System.Drawing.Point(264, 0)
        Me.labelQuality.Name = "labelQuality"
        Me.labelQuality.Size = New System.Drawing.Size(60, 13)
        Me.labelQuality.TabIndex = 7
        Me.labelQuality.Text = "PDFQuality"
        '
        'LabelPaper
        '
        Me.LabelPaper.AutoSize = True
        Me.LabelPaper.Location = New System.Drawing.Point(264, 40)
        Me.LabelPaper.Name = "LabelPaper"
        Me.LabelPaper.Size = New System.Drawing.Size(56, 13)
        Me.LabelPaper.TabIndex = 8
        Me.LabelPaper.Text = "PDFPaper"
        '
        'BlocksCheckCombo
        '
        CheckBoxProperties3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BlocksCheckCombo.CheckBoxProperties = CheckBoxProperties3
        Me.BlocksCheckCombo.DisplayMemberSingleItem = " "
        Me.BlocksCheckCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BlocksCheckCombo.FormattingEnabled = True
        Me.BlocksCheckCombo.Location = New System.Drawing.Point(3, 16)
        Me.BlocksCheckCombo.MaxDropDownItems = 20
        Me.BlocksCheckCombo.Name = "BlocksCheckCombo"
        Me.BlocksCheckCombo.Size = New System.Drawing.Size(255, 21)
        Me.BlocksCheckCombo.TabIndex = 11
        '
        'LabelCTB
        '
        Me.LabelCTB.AutoSize = True
        Me.LabelCTB.Location = New System.Drawing.Point(3, 40)
        Me.LabelCTB.Name = "LabelCTB"
        Me.LabelCTB.Size = New System.Drawing.Size(28, 13)
        Me.LabelCTB.TabIndex = 7
        Me.LabelCTB.Text = "CTB"
        '
        'LabelFrame
        '
        Me.LabelFrame.AutoSize = True
        Me.LabelFrame.Location = New System.Drawing.Point(3, 0)
        Me.LabelFrame.Name = "LabelFrame"
        Me.LabelFrame.Size = New System.Drawing.Size(63, 13)
        Me.LabelFrame.TabIndex = 5
        Me.LabelFrame.Text = "FrameBlock"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.EditCTBPic, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.PlotStylesCombo, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 53)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(261, 27)
        Me.TableLayoutPanel2.TabIndex = 12
        '
        'EditCTBPic
        '
        Me.EditCTBPic.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.EditCTBPic.BackgroundImage = CType(resources.GetObject("EditCTBPic.BackgroundImage"), System.Drawing.Image)
        Me.EditCTBPic.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.EditCTBPic.Location = New System.Drawing.Point(241, 3)
        Me.EditCTBPic.Margin = New System.Windows.Forms.Padding(0)
        Me.EditCTBPic.Name = "EditCTBPic"
        Me.EditCTBPic.Size = New System.Drawing.Size(20, 20)
        Me.EditCTBPic.TabIndex = 12
        Me.EditCTBPic.TabStop = False
        '
        'PlotStylesCombo
        '
        Me.PlotStylesCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlotStylesCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PlotStylesCombo.FormattingEnabled = True
        Me.PlotStylesCombo.Location = New System.Drawing.Point(3, 3)
        Me.PlotStylesCombo.Name = "PlotStylesCombo"
        Me.PlotStylesCombo.Size = New System.Drawing.Size(235, 21)
        Me.PlotStylesCombo.Sorted = True
        Me.PlotStylesCombo.TabIndex = 2
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FlowLayoutPanel1.AutoSize = True
        Me.FlowLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FlowLayoutPanel1.Controls.Add(Me.PlotConfig)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(3, 83)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(103, 13)
        Me.FlowLayoutPanel1.TabIndex = 11
        '
        'PlotConfig
        '
        Me.PlotConfig.AutoSize = True
        Me.PlotConfig.Location = New System.Drawing.Point(3, 0)
        Me.PlotConfig.Name = "PlotConfig"
        Me.PlotConfig.Size = New System.Drawing.Size(97, 13)
        Me.PlotConfig.TabIndex = 12
        Me.PlotConfig.Text = "MultiplePlotConfig: "
        '
        'FlowLayoutPanel3
        '
        Me.FlowLayoutPanel3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.FlowLayoutPanel3.AutoSize = True
        Me.FlowLayoutPanel3.Controls.Add(Me.VariousPapersButton)
        Me.FlowLayoutPanel3.Controls.Add(Me.EditPapersButton)
        Me.FlowLayoutPanel3.Location = New System.Drawing.Point(82, 128)
        Me.FlowLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
        Me.FlowLayoutPanel3.Size = New System.Drawing.Size(185, 29)
        Me.FlowLayoutPanel3.TabIndex = 12
        '
        'VariousPapersButton
        '
        Me.VariousPapersButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.VariousPapersButton.AutoSize = True
        Me.VariousPapersButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.VariousPapersButton.Location = New System.Drawing.Point(3, 3)
        Me.VariousPapersButton.Name = "VariousPapersButton"
        Me.VariousPapersButton.Size = New System.Drawing.Size(105, 23)
        Me.VariousPapersButton.TabIndex = 10
        Me.VariousPapersButton.Text = "VariousPaperSizes"
        Me.VariousPapersButton.UseVisualStyleBackColor = True
        '
        'EditPapersButton
        '
        Me.EditPapersButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.EditPapersButton.AutoSize = True
        Me.EditPapersButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.EditPapersButton.Location = New System.Drawing.Point(114, 3)
        Me.EditPapersButton.Name = "EditPapersButton"
        Me.EditPapersButton.Size = New System.Drawing.Size(68, 23)
        Me.EditPapersButton.TabIndex = 12
        Me.EditPapersButton.Text = "EditPapers"
        Me.EditPapersButton.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel4
        '
        Me.FlowLayoutPanel4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.FlowLayoutPanel4.AutoSize = True
        Me.FlowLayoutPanel4.Controls.Add(Me.ApplyPlotCfg)
        Me.FlowLayoutPanel4.Controls.Add(Me.LoadPlotCfg)
        Me.FlowLayoutPanel4.Location = New System.Drawing.Point(93, 99)
        Me.FlowLayoutPanel4.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel4.Name = "FlowLayoutPanel4"
        Me.FlowLayoutPanel4.Size = New System.Drawing.Size(164, 29)
        Me.FlowLayoutPanel4.TabIndex = 13
        '
        'ApplyPlotCfg
        '
        Me.ApplyPlotCfg.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.ApplyPlotCfg.AutoSize = True
        Me.ApplyPlotCfg.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ApplyPlotCfg.Location = New System.Drawing.Point(3, 3)
        Me.ApplyPlotCfg.Name = "ApplyPlotCfg"
        Me.ApplyPlotCfg.Size = New System.Drawing.Size(77, 23)
        Me.ApplyPlotCfg.TabIndex = 11
        Me.ApplyPlotCfg.Text = "ApplyPlotCfg"
        Me.ApplyPlotCfg.UseVisualStyleBackColor = True
        '
        'LoadPlotCfg
        '
        Me.LoadPlotCfg.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.LoadPlotCfg.AutoSize = True
        Me.LoadPlotCfg.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.LoadPlotCfg.Location = New System.Drawing.Point(86, 3)
        Me.LoadPlotCfg.Name = "LoadPlotCfg"
        Me.LoadPlotCfg.Size = New System.Drawing.Size(75, 23)
        Me.LoadPlotCfg.TabIndex = 13
        Me.LoadPlotCfg.Text = "LoadPlotCfg"
        Me.LoadPlotCfg.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel4.AutoSize = True
        Me.TableLayoutPanel4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel4.ColumnCount = 5
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 500.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 0.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 0.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel5, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.TableLayoutPanel7, 3, 0)
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(23, 412)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(638, 96)
        Me.TableLayoutPanel4.TabIndex = 10
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel5.AutoSize = True
        Me.TableLayoutPanel5.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel5.ColumnCount = 3
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 500.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.LabelDocuments, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.LabelTargetPath, 1, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.TableLayoutPanel8, 1, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.FlowLayoutPanel2, 1, 1)
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(69, 0)
        Me.TableLayoutPanel5.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 4
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(500, 96)
        Me.TableLayoutPanel5.TabIndex = 1
        '
        'LabelDocuments
        '
        Me.LabelDocuments.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelDocuments.AutoSize = True
        Me.LabelDocuments.Location = New System.Drawing.Point(206, 0)
        Me.LabelDocuments.Name = "LabelDocuments"
        Me.LabelDocuments.Size = New System.Drawing.Size(87, 13)
        Me.LabelDocuments.TabIndex = 4
        Me.LabelDocuments.Text = "LabelDocuments"
        '
        'LabelTargetPath
        '
        Me.LabelTargetPath.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.LabelTargetPath.AutoSize = True
        Me.LabelTargetPath.Location = New System.Drawing.Point(209, 54)
        Me.LabelTargetPath.Name = "LabelTargetPath"
        Me.LabelTargetPath.Size = New System.Drawing.Size(81, 13)
        Me.LabelTargetPath.TabIndex = 5
        Me.LabelTargetPath.Text = "PDFTargetPath"
        '
        'TableLayoutPanel8
        '
        Me.TableLayoutPanel8.AutoSize = True
        Me.TableLayoutPanel8.ColumnCount = 2
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel8.Controls.Add(Me.TargetLocationBox, 0, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.SelectButton, 1, 0)
        Me.TableLayoutPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel8.Location = New System.Drawing.Point(0, 67)
        Me.TableLayoutPanel8.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        Me.TableLayoutPanel8.RowCount = 1
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel8.Size = New System.Drawing.Size(500, 29)
        Me.TableLayoutPanel8.TabIndex = 8
        '
        'TargetLocationBox
        '
        Me.TargetLocationBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TargetLocationBox.Location = New System.Drawing.Point(0, 4)
        Me.TargetLocationBox.Margin = New System.Windows.Forms.Padding(0)
        Me.TargetLocationBox.Name = "TargetLocationBox"
        Me.TargetLocationBox.Size = New System.Drawing.Size(418, 20)
        Me.TargetLocationBox.TabIndex = 8
        '
        'SelectButton
        '
        Me.SelectButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SelectButton.AutoSize = True
        Me.SelectButton.Location = New System.Drawing.Point(421, 3)
        Me.SelectButton.Name = "SelectButton"
        Me.SelectButton.Size = New System.Drawing.Size(76, 23)
        Me.SelectButton.TabIndex = 9
        Me.SelectButton.Text = "SelectFolder"
        Me.SelectButton.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.FlowLayoutPanel2.Controls.Add(Me.AddButton)
        Me.FlowLayoutPanel2.Controls.Add(Me.RemoveButton)
        Me.FlowLayoutPanel2.Controls.Add(Me.PlotButton)
        Me.FlowLayoutPanel2.Controls.Add(Me.CheckBox1)
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(100, 16)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(300, 35)
        Me.FlowLayoutPanel2.TabIndex = 7
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(3, 3)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(93, 26)
        Me.AddButton.TabIndex = 6
        Me.AddButton.Text = "Add"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'RemoveButton
        '
        Me.RemoveButton.Location = New System.Drawing.Point(102, 3)
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(93, 26)
        Me.RemoveButton.TabIndex = 7
        Me.RemoveButton.Text = "RemoveDocument"
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'PlotButton
        '
        Me.PlotButton.Location = New System.Drawing.Point(201, 3)
        Me.PlotButton.Name = "PlotButton"
        Me.PlotButton.Size = New System.Drawing.Size(93, 26)
        Me.PlotButton.TabIndex = 9
        Me.PlotButton.Text = "ProcessPlot"
        Me.PlotButton.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 1
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.PlotPBar, 0, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.DocumentPBar, 0, 3)
        Me.TableLayoutPanel7.Controls.Add(Me.PlotMsg, 0, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.SheetMsg, 0, 2)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(569, 0)
        Me.TableLayoutPanel7.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 4
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(1, 96)
        Me.TableLayoutPanel7.TabIndex = 2
        '
        'PlotPBar
        '
        Me.PlotPBar.Location = New System.Drawing.Point(3, 23)
        Me.PlotPBar.Name = "PlotPBar"
        Me.PlotPBar.Size = New System.Drawing.Size(1, 17)
        Me.PlotPBar.TabIndex = 0
        '
        'DocumentPBar
        '
        Me.DocumentPBar.Location = New System.Drawing.Point(3, 71)
        Me.DocumentPBar.Name = "DocumentPBar"
        Me.DocumentPBar.Size = New System.Drawing.Size(1, 18)
        Me.DocumentPBar.TabIndex = 1
        '
        'PlotMsg
        '
        Me.PlotMsg.AutoSize = True
        Me.PlotMsg.Location = New System.Drawing.Point(3, 0)
        Me.PlotMsg.Name = "PlotMsg"
        Me.PlotMsg.Size = New System.Drawing.Size(1, 13)
        Me.PlotMsg.TabIndex = 2
        Me.PlotMsg.Text = "Label4"
        '
        'SheetMsg
        '
        Me.SheetMsg.AutoSize = True
        Me.SheetMsg.Location = New System.Drawing.Point(3, 48)
        Me.SheetMsg.Name = "SheetMsg"
        Me.SheetMsg.Size = New System.Drawing.Size(1, 13)
        Me.SheetMsg.TabIndex = 3
        Me.SheetMsg.Text = "Label4"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowDrop = True
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Filename, Me.Path, Me.FileBlockNames, Me.FilePDFQuality, Me.FilePlotCfgTxt, Me.FilePlotCfg})
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(23, 186)
        Me.DataGridView1.MinimumSize = New System.Drawing.Size(100, 100)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(638, 220)
        Me.DataGridView1.TabIndex = 7
        '
        'Filename
        '
        Me.Filename.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Filename.FillWeight = 30.0!
        Me.Filename.HeaderText = "FileName"
        Me.Filename.MinimumWidth = 150
        Me.Filename.Name = "Filename"
        Me.Filename.ReadOnly = True
        '
        'Path
        '
        Me.Path.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Path.FillWeight = 40.0!
        Me.Path.HeaderText = "FilePath"
        Me.Path.MinimumWidth = 100
        Me.Path.Name = "Path"
        Me.Path.ReadOnly = True
        '
        'FileBlockNames
        '
        Me.FileBlockNames.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FileBlockNames.FillWeight = 30.0!
        Me.FileBlockNames.HeaderText = "FileBlockNames"
        Me.FileBlockNames.Name = "FileBlockNames"
        Me.FileBlockNames.ReadOnly = True
        '
        'FilePDFQuality
        '
        Me.FilePDFQuality.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.FilePDFQuality.HeaderText = "FilePDFQuality"
        Me.FilePDFQuality.Name = "FilePDFQuality"
        Me.FilePDFQuality.ReadOnly = True
        Me.FilePDFQuality.Width = 101
        '
        'FilePlotCfgTxt
        '
        Me.FilePlotCfgTxt.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FilePlotCfgTxt.FillWeight = 50.0!
        Me.FilePlotCfgTxt.HeaderText = "FilePlotCfgTxt"
        Me.FilePlotCfgTxt.Name = "FilePlotCfgTxt"
        Me.FilePlotCfgTxt.ReadOnly = True
        '
        'FilePlotCfg
        '
        Me.FilePlotCfg.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FilePlotCfg.FillWeight = 30.0!
        Me.FilePlotCfg.HeaderText = "FilePlotCfg"
        Me.FilePlotCfg.Name = "FilePlotCfg"
        Me.FilePlotCfg.ReadOnly = True
        '
        'MenusFlowLayout
        '
        Me.MenusFlowLayout.AutoSize = True
        Me.MenusFlowLayout.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MenusFlowLayout.Controls.Add(Me.FlowLayoutPanel5)
        Me.MenusFlowLayout.Controls.Add(Me.FlowLayoutPanel6)
        Me.MenusFlowLayout.Dock = System.Windows.Forms.DockStyle.Right
        Me.MenusFlowLayout.Location = New System.Drawing.Point(407, 3)
        Me.MenusFlowLayout.Name = "MenusFlowLayout"
        Me.MenusFlowLayout.Size = New System.Drawing.Size(254, 20)
        Me.MenusFlowLayout.TabIndex = 13
        '
        'FlowLayoutPanel5
        '
        Me.FlowLayoutPanel5.AutoSize = True
        Me.FlowLayoutPanel5.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FlowLayoutPanel5.Controls.Add(Me.ConfigurationPic)
        Me.FlowLayoutPanel5.Controls.Add(Me.LabelConfiguration)
        Me.FlowLayoutPanel5.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel5.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel5.Name = "FlowLayoutPanel5"
        Me.FlowLayoutPanel5.Size = New System.Drawing.Size(155, 20)
        Me.FlowLayoutPanel5.TabIndex = 12
        '
        'ConfigurationPic
        '
        Me.ConfigurationPic.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConfigurationPic.BackgroundImage = My.Resources.Resources._1408719172_gear
        Me.ConfigurationPic.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ConfigurationPic.Location = New System.Drawing.Point(0, 0)
        Me.ConfigurationPic.Margin = New System.Windows.Forms.Padding(0)
        Me.ConfigurationPic.Name = "ConfigurationPic"
        Me.ConfigurationPic.Size = New System.Drawing.Size(20, 20)
        Me.ConfigurationPic.TabIndex = 11
        Me.ConfigurationPic.TabStop = False
        '
        'LabelConfiguration
        '
        Me.LabelConfiguration.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelConfiguration.AutoSize = True
        Me.LabelConfiguration.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelConfiguration.Location = New System.Drawing.Point(23, 2)
        Me.LabelConfiguration.Name = "LabelConfiguration"
        Me.LabelConfiguration.Size = New System.Drawing.Size(129, 15)
        Me.LabelConfiguration.TabIndex = 12
        Me.LabelConfiguration.Text = "LabelConfiguration"
        '
        'FlowLayoutPanel6
        '
        Me.FlowLayoutPanel6.AutoSize = True
        Me.FlowLayoutPanel6.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FlowLayoutPanel6.Controls.Add(Me.HelpPic)
        Me.FlowLayoutPanel6.Controls.Add(Me.LabelHelp)
        Me.FlowLayoutPanel6.Location = New System.Drawing.Point(155, 0)
        Me.FlowLayoutPanel6.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel6.Name = "FlowLayoutPanel6"
        Me.FlowLayoutPanel6.Size = New System.Drawing.Size(99, 20)
        Me.FlowLayoutPanel6.TabIndex = 13
        '
        'HelpPic
        '
        Me.HelpPic.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpPic.BackgroundImage = CType(resources.GetObject("HelpPic.BackgroundImage"), System.Drawing.Image)
        Me.HelpPic.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.HelpPic.Location = New System.Drawing.Point(0, 0)
        Me.HelpPic.Margin = New System.Windows.Forms.Padding(0)
        Me.HelpPic.Name = "HelpPic"
        Me.HelpPic.Size = New System.Drawing.Size(20, 20)
        Me.HelpPic.TabIndex = 13
        Me.HelpPic.TabStop = False
        '
        'LabelHelp
        '
        Me.LabelHelp.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelHelp.AutoSize = True
        Me.LabelHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHelp.Location = New System.Drawing.Point(23, 2)
        Me.LabelHelp.Name = "LabelHelp"
        Me.LabelHelp.Size = New System.Drawing.Size(73, 15)
        Me.LabelHelp.TabIndex = 13
        Me.LabelHelp.Text = "LabelHelp"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AdvancedViewToolStripMenuItem, Me.PreprocessArabicMenuItem, Me.SettingsSeparator, Me.UseTransparencyMenuItem, Me.UseLineWeightMenuItem, Me.UsePlotStylesMenuItem, Me.DisableFramesMenuItem, Me.SHXCommentsMenuItem, Me.LangSeparator, Me.EnglishLang, Me.SpanishLang, Me.CatalanLang, Me.GermanLang})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.ShowCheckMargin = True
        Me.ContextMenuStrip1.ShowImageMargin = False
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(166, 280)
        '
        'AdvancedViewToolStripMenuItem
        '
        Me.AdvancedViewToolStripMenuItem.Name = "AdvancedViewToolStripMenuItem"
        Me.AdvancedViewToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.AdvancedViewToolStripMenuItem.Text = "AdvancedView"
        '
        'PreprocessArabicMenuItem
        '
        Me.PreprocessArabicMenuItem.Name = "PreprocessArabicMenuItem"
        Me.PreprocessArabicMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.PreprocessArabicMenuItem.Text = "PreprocessArabic"
        '
        'SettingsSeparator
        '
        Me.SettingsSeparator.Name = "SettingsSeparator"
        Me.SettingsSeparator.Size = New System.Drawing.Size(162, 6)
        '
        'UseTransparencyMenuItem
        '
        Me.UseTransparencyMenuItem.Checked = True
        Me.UseTransparencyMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UseTransparencyMenuItem.Name = "UseTransparencyMenuItem"
        Me.UseTransparencyMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.UseTransparencyMenuItem.Text = "Transparencies"
        '
        'UseLineWeightMenuItem
        '
        Me.UseLineWeightMenuItem.Checked = True
        Me.UseLineWeightMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UseLineWeightMenuItem.Name = "UseLineWeightMenuItem"
        Me.UseLineWeightMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.UseLineWeightMenuItem.Text = "LineWeights"
        '
        'UsePlotStylesMenuItem
        '
        Me.UsePlotStylesMenuItem.Checked = True
        Me.UsePlotStylesMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UsePlotStylesMenuItem.Name = "UsePlotStylesMenuItem"
        Me.UsePlotStylesMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.UsePlotStylesMenuItem.Text = "UseCTB"
        '
        'SHXCommentsMenuItem
        '
        Me.SHXCommentsMenuItem.Enabled = False
        Me.SHXCommentsMenuItem.Name = "SHXCommentsMenuItem"
        Me.SHXCommentsMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.SHXCommentsMenuItem.Text = "SHXInComments"
        '
        'LangSeparator
        '
        Me.LangSeparator.Name = "LangSeparator"
        Me.LangSeparator.Size = New System.Drawing.Size(162, 6)
        '
        'EnglishLang
        '
        Me.EnglishLang.Name = "EnglishLang"
        Me.EnglishLang.Size = New System.Drawing.Size(165, 22)
        Me.EnglishLang.Text = "English"
        '
        'SpanishLang
        '
        Me.SpanishLang.Name = "SpanishLang"
        Me.SpanishLang.Size = New System.Drawing.Size(165, 22)
        Me.SpanishLang.Text = "Español"
        '
        'CatalanLang
        '
        Me.CatalanLang.Name = "CatalanLang"
        Me.CatalanLang.Size = New System.Drawing.Size(165, 22)
        Me.CatalanLang.Text = "Català"
        '
        'GermanLang
        '
        Me.GermanLang.Name = "GermanLang"
        Me.GermanLang.Size = New System.Drawing.Size(165, 22)
        Me.GermanLang.Text = "Deutsch"
        '
        'ToolTipper
        '
        Me.ToolTipper.AutomaticDelay = 250
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutBrimetoMenuItem, Me.UserHandbookToolStripMenuItem, Me.FeedbackToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(156, 70)
        '
        'AboutBrimetoMenuItem
        '
        Me.AboutBrimetoMenuItem.Name = "AboutBrimetoMenuItem"
        Me.AboutBrimetoMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.AboutBrimetoMenuItem.Text = "AboutBrimeto"
        '
        'UserHandbookToolStripMenuItem
        '
        Me.UserHandbookToolStripMenuItem.Name = "UserHandbookToolStripMenuItem"
        Me.UserHandbookToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.UserHandbookToolStripMenuItem.Text = "UserHandbook"
        '
        'FeedbackToolStripMenuItem
        '
        Me.FeedbackToolStripMenuItem.Name = "FeedbackToolStripMenuItem"
        Me.FeedbackToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.FeedbackToolStripMenuItem.Text = "Feedback"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(3, 35)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(81, 17)
        Me.CheckBox1.TabIndex = 10
        Me.CheckBox1.Text = "CheckBox1"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'DisableFramesMenuItem
        '
        Me.DisableFramesMenuItem.Checked = True
        Me.DisableFramesMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DisableFramesMenuItem.Name = "DisableFramesMenuItem"
        Me.DisableFramesMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.DisableFramesMenuItem.Text = "DisableFrames"
        '
        'PlotManConfigGUI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 511)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(700, 550)
        Me.Name = "PlotManConfigGUI"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PlotMan"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.LayoutOrderGroup.ResumeLayout(False)
        Me.LayoutOrderGroup.PerformLayout()
        Me.GenerationTypeGroup.ResumeLayout(False)
        Me.GenerationTypeGroup.PerformLayout()
        Me.OuterTablePaper.ResumeLayout(False)
        Me.OuterTablePaper.PerformLayout()
        Me.InnerTablePaper.ResumeLayout(False)
        Me.InnerTablePaper.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.EditCTBPic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.FlowLayoutPanel3.ResumeLayout(False)
        Me.FlowLayoutPanel3.PerformLayout()
        Me.FlowLayoutPanel4.ResumeLayout(False)
        Me.FlowLayoutPanel4.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.TableLayoutPanel8.ResumeLayout(False)
        Me.TableLayoutPanel8.PerformLayout()
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel7.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenusFlowLayout.ResumeLayout(False)
        Me.MenusFlowLayout.PerformLayout()
        Me.FlowLayoutPanel5.ResumeLayout(False)
        Me.FlowLayoutPanel5.PerformLayout()
        CType(Me.ConfigurationPic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel6.ResumeLayout(False)
        Me.FlowLayoutPanel6.PerformLayout()
        CType(Me.HelpPic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents LabelFrame As Label
    Friend WithEvents InnerTablePaper As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LabelPaper As Label
    Friend WithEvents LabelCTB As Label
    Friend WithEvents PaperCombo As System.Windows.Forms.ComboBox
    Friend WithEvents PlotStylesCombo As System.Windows.Forms.ComboBox
    Friend WithEvents AddButton As Button
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel5 As TableLayoutPanel
    Friend WithEvents LabelDocuments As Label
    Friend WithEvents LabelTargetPath As Label
    Friend WithEvents FlowLayoutPanel2 As FlowLayoutPanel
    Friend WithEvents RemoveButton As Button
    Friend WithEvents PlotButton As Button
    Friend WithEvents QualityCombo As System.Windows.Forms.ComboBox
    Friend WithEvents labelQuality As Label
    Friend WithEvents GenerationTypeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents WithLayersCheck As System.Windows.Forms.CheckBox
    Friend WithEvents PlotType3 As System.Windows.Forms.RadioButton
    Friend WithEvents PlotType2 As System.Windows.Forms.RadioButton
    Friend WithEvents PlotType1 As System.Windows.Forms.RadioButton
    Friend WithEvents TargetLocationBox As System.Windows.Forms.TextBox
    Friend WithEvents SelectButton As Button
    Friend WithEvents BlocksCheckCombo As PresentationControls.CheckBoxComboBox
    Friend WithEvents LayoutOrderGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LayoutReverse As System.Windows.Forms.CheckBox
    Friend WithEvents LayoutOrderLeftRight As System.Windows.Forms.RadioButton
    Friend WithEvents LayoutOrderAlph As System.Windows.Forms.RadioButton
    Friend WithEvents OuterTablePaper As TableLayoutPanel
    Friend WithEvents VariousPapersButton As Button
    Friend WithEvents TableLayoutPanel7 As TableLayoutPanel
    Friend WithEvents PlotPBar As ProgressBar
    Friend WithEvents DocumentPBar As ProgressBar
    Friend WithEvents PlotMsg As System.Windows.Forms.Label
    Friend WithEvents SheetMsg As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel8 As TableLayoutPanel
    Friend WithEvents ConfigurationPic As PictureBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EnglishLang As ToolStripMenuItem
    Friend WithEvents SpanishLang As ToolStripMenuItem
    Friend WithEvents CatalanLang As ToolStripMenuItem
    Friend WithEvents GermanLang As ToolStripMenuItem
    Friend WithEvents AdvancedViewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LangSeparator As ToolStripSeparator
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents PlotConfig As Label
    Friend WithEvents FlowLayoutPanel3 As FlowLayoutPanel
    Friend WithEvents ApplyPlotCfg As Button
    Friend WithEvents EditPapersButton As Button
    Friend WithEvents LoadPlotCfg As Button
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents EditCTBPic As PictureBox
    Friend WithEvents FlowLayoutPanel4 As FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel5 As FlowLayoutPanel
    Friend WithEvents LabelConfiguration As Label
    Friend WithEvents Filename As DataGridViewTextBoxColumn
    Friend WithEvents Path As DataGridViewTextBoxColumn
    Friend WithEvents FileBlockNames As DataGridViewTextBoxColumn
    Friend WithEvents FilePDFQuality As DataGridViewTextBoxColumn
    Friend WithEvents FilePlotCfgTxt As DataGridViewTextBoxColumn
    Friend WithEvents FilePlotCfg As DataGridViewTextBoxColumn
    Friend WithEvents ToolTipper As ToolTip
    Friend WithEvents SettingsSeparator As ToolStripSeparator
    Friend WithEvents UseTransparencyMenuItem As ToolStripMenuItem
    Friend WithEvents UseLineWeightMenuItem As ToolStripMenuItem
    Friend WithEvents UsePlotStylesMenuItem As ToolStripMenuItem
    Friend WithEvents HelpPic As PictureBox
    Friend WithEvents MenusFlowLayout As FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel6 As FlowLayoutPanel
    Friend WithEvents LabelHelp As Label
    Friend WithEvents ContextMenuStrip2 As ContextMenuStrip
    Friend WithEvents UserHandbookToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FeedbackToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SHXCommentsMenuItem As ToolStripMenuItem
    Friend WithEvents PreprocessArabicMenuItem As ToolStripMenuItem
    Friend WithEvents AboutBrimetoMenuItem As ToolStripMenuItem
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents DisableFramesMenuItem As ToolStripMenuItem
End Class

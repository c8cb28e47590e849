<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormImportRules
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormImportRules))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.DataGridViewNew = New System.Windows.Forms.DataGridView
        Me.NewRuleInfo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SQL = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ImportNew = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.DataGridViewConflicts = New System.Windows.Forms.DataGridView
        Me.NewRuleDescription = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ExistingRuleDescription = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SQLImport = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SQLReplace = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Skip = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Overwrite = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Import = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.LabelDupRules = New System.Windows.Forms.Label
        Me.TextBoxDuplicateRules = New System.Windows.Forms.TextBox
        Me.ProgressBarImport = New System.Windows.Forms.ProgressBar
        Me.TextBoxRuleFocus = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.DataGridViewNew, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewConflicts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(2, 2)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DataGridViewNew)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.DataGridViewConflicts)
        Me.SplitContainer1.Size = New System.Drawing.Size(675, 286)
        Me.SplitContainer1.SplitterDistance = 128
        Me.SplitContainer1.TabIndex = 3
        '
        'DataGridViewNew
        '
        Me.DataGridViewNew.AllowUserToAddRows = False
        Me.DataGridViewNew.AllowUserToDeleteRows = False
        Me.DataGridViewNew.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewNew.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NewRuleInfo, Me.SQL, Me.ImportNew})
        Me.DataGridViewNew.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewNew.Location = New System.Drawing.Point(0, 0)
        Me.DataGridViewNew.Name = "DataGridViewNew"
        Me.DataGridViewNew.RowHeadersVisible = False
        Me.DataGridViewNew.Size = New System.Drawing.Size(675, 128)
        Me.DataGridViewNew.TabIndex = 3
        '
        'NewRuleInfo
        '
        Me.NewRuleInfo.HeaderText = "New Rule"
        Me.NewRuleInfo.Name = "NewRuleInfo"
        Me.NewRuleInfo.ReadOnly = True
        Me.NewRuleInfo.Width = 600
        '
        'SQL
        '
        Me.SQL.HeaderText = "SQL"
        Me.SQL.Name = "SQL"
        Me.SQL.Visible = False
        '
        'ImportNew
        '
        Me.ImportNew.HeaderText = "Import"
        Me.ImportNew.Name = "ImportNew"
        Me.ImportNew.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ImportNew.Width = 50
        '
        'DataGridViewConflicts
        '
        Me.DataGridViewConflicts.AllowUserToAddRows = False
        Me.DataGridViewConflicts.AllowUserToDeleteRows = False
        Me.DataGridViewConflicts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewConflicts.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NewRuleDescription, Me.ExistingRuleDescription, Me.SQLImport, Me.SQLReplace, Me.Skip, Me.Overwrite, Me.Import})
        Me.DataGridViewConflicts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewConflicts.Location = New System.Drawing.Point(0, 0)
        Me.DataGridViewConflicts.Name = "DataGridViewConflicts"
        Me.DataGridViewConflicts.RowHeadersVisible = False
        Me.DataGridViewConflicts.Size = New System.Drawing.Size(675, 154)
        Me.DataGridViewConflicts.TabIndex = 2
        '
        'NewRuleDescription
        '
        Me.NewRuleDescription.HeaderText = "Conflicting imported rule"
        Me.NewRuleDescription.Name = "NewRuleDescription"
        Me.NewRuleDescription.ReadOnly = True
        Me.NewRuleDescription.Width = 250
        '
        'ExistingRuleDescription
        '
        Me.ExistingRuleDescription.HeaderText = "Existing Rule"
        Me.ExistingRuleDescription.Name = "ExistingRuleDescription"
        Me.ExistingRuleDescription.ReadOnly = True
        Me.ExistingRuleDescription.Width = 250
        '
        'SQLImport
        '
        Me.SQLImport.HeaderText = "SQLImport"
        Me.SQLImport.Name = "SQLImport"
        Me.SQLImport.ReadOnly = True
        Me.SQLImport.Visible = False
        '
        'SQLReplace
        '
        Me.SQLReplace.HeaderText = "SQLReplace"
        Me.SQLReplace.Name = "SQLReplace"
        Me.SQLReplace.ReadOnly = True
        Me.SQLReplace.Visible = False
        '
        'Skip
        '
        Me.Skip.HeaderText = "Skip"
        Me.Skip.Name = "Skip"
        Me.Skip.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Skip.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Skip.Width = 50
        '
        'Overwrite
        '
        Me.Overwrite.HeaderText = "Replace"
        Me.Overwrite.Name = "Overwrite"
        Me.Overwrite.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Overwrite.Width = 50
        '
        'Import
        '
        Me.Import.HeaderText = "Combine"
        Me.Import.Name = "Import"
        Me.Import.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Import.Width = 50
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImport.Location = New System.Drawing.Point(444, 368)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(103, 30)
        Me.btnImport.TabIndex = 4
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(554, 368)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(103, 30)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'LabelDupRules
        '
        Me.LabelDupRules.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelDupRules.AutoSize = True
        Me.LabelDupRules.Location = New System.Drawing.Point(-1, 377)
        Me.LabelDupRules.Name = "LabelDupRules"
        Me.LabelDupRules.Size = New System.Drawing.Size(184, 13)
        Me.LabelDupRules.TabIndex = 6
        Me.LabelDupRules.Text = "Duplicate Rules (will not be imported):"
        '
        'TextBoxDuplicateRules
        '
        Me.TextBoxDuplicateRules.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBoxDuplicateRules.Location = New System.Drawing.Point(189, 374)
        Me.TextBoxDuplicateRules.Name = "TextBoxDuplicateRules"
        Me.TextBoxDuplicateRules.Size = New System.Drawing.Size(81, 20)
        Me.TextBoxDuplicateRules.TabIndex = 7
        Me.TextBoxDuplicateRules.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ProgressBarImport
        '
        Me.ProgressBarImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ProgressBarImport.Location = New System.Drawing.Point(2, 371)
        Me.ProgressBarImport.Name = "ProgressBarImport"
        Me.ProgressBarImport.Size = New System.Drawing.Size(675, 20)
        Me.ProgressBarImport.TabIndex = 8
        '
        'TextBoxRuleFocus
        '
        Me.TextBoxRuleFocus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxRuleFocus.Location = New System.Drawing.Point(2, 306)
        Me.TextBoxRuleFocus.Multiline = True
        Me.TextBoxRuleFocus.Name = "TextBoxRuleFocus"
        Me.TextBoxRuleFocus.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxRuleFocus.Size = New System.Drawing.Size(675, 56)
        Me.TextBoxRuleFocus.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(-1, 291)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Rule description (highlight rule above)"
        '
        'FormImportRules
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(680, 404)
        Me.Controls.Add(Me.TextBoxDuplicateRules)
        Me.Controls.Add(Me.TextBoxRuleFocus)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ProgressBarImport)
        Me.Controls.Add(Me.LabelDupRules)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormImportRules"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import Rules"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DataGridViewNew, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewConflicts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents DataGridViewNew As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewConflicts As System.Windows.Forms.DataGridView
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents LabelDupRules As System.Windows.Forms.Label
    Friend WithEvents TextBoxDuplicateRules As System.Windows.Forms.TextBox
    Friend WithEvents ProgressBarImport As System.Windows.Forms.ProgressBar
    Friend WithEvents TextBoxRuleFocus As System.Windows.Forms.TextBox
    Friend WithEvents NewRuleInfo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SQL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ImportNew As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NewRuleDescription As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExistingRuleDescription As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SQLImport As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SQLReplace As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Skip As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Overwrite As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Import As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class

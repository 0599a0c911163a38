<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Fiber_ID_Generation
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDown_FiberInitialValue = New System.Windows.Forms.NumericUpDown()
        Me.Label_FiberID_Incremen = New System.Windows.Forms.Label()
        Me.NumericUpDown_FiberIncrement = New System.Windows.Forms.NumericUpDown()
        Me.TextBox_Example = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button_Save = New System.Windows.Forms.Button()
        Me.Button_Cancel = New System.Windows.Forms.Button()
        Me.CheckBox_Negative = New System.Windows.Forms.CheckBox()
        Me.DataGridView_Example = New System.Windows.Forms.DataGridView()
        Me.Column_Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_Date = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_CID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_FID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox_FiberIDSettings = New System.Windows.Forms.GroupBox()
        Me.GroupBox_CableIDSettings = New System.Windows.Forms.GroupBox()
        Me.NumericUpDown_FibersPerCable = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NumericUpDown_CableInitialValue = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NumericUpDown_CaleIncrement = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox_SkipFibers = New System.Windows.Forms.CheckBox()
        CType(Me.NumericUpDown_FiberInitialValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_FiberIncrement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView_Example, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_FiberIDSettings.SuspendLayout()
        Me.GroupBox_CableIDSettings.SuspendLayout()
        CType(Me.NumericUpDown_FibersPerCable, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_CableInitialValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_CaleIncrement, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(319, 86)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "This tool will automatically enter Fiber and Cable ID numbers for every trace file" &
    " in the current folder based on the internal timestamp and the values you select" &
    " below."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Initial Value:"
        '
        'NumericUpDown_FiberInitialValue
        '
        Me.NumericUpDown_FiberInitialValue.Location = New System.Drawing.Point(76, 18)
        Me.NumericUpDown_FiberInitialValue.Name = "NumericUpDown_FiberInitialValue"
        Me.NumericUpDown_FiberInitialValue.Size = New System.Drawing.Size(68, 20)
        Me.NumericUpDown_FiberInitialValue.TabIndex = 2
        Me.NumericUpDown_FiberInitialValue.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label_FiberID_Incremen
        '
        Me.Label_FiberID_Incremen.AutoSize = True
        Me.Label_FiberID_Incremen.Location = New System.Drawing.Point(6, 46)
        Me.Label_FiberID_Incremen.Name = "Label_FiberID_Incremen"
        Me.Label_FiberID_Incremen.Size = New System.Drawing.Size(57, 13)
        Me.Label_FiberID_Incremen.TabIndex = 3
        Me.Label_FiberID_Incremen.Text = "Increment:"
        '
        'NumericUpDown_FiberIncrement
        '
        Me.NumericUpDown_FiberIncrement.Location = New System.Drawing.Point(76, 44)
        Me.NumericUpDown_FiberIncrement.Name = "NumericUpDown_FiberIncrement"
        Me.NumericUpDown_FiberIncrement.Size = New System.Drawing.Size(68, 20)
        Me.NumericUpDown_FiberIncrement.TabIndex = 4
        Me.NumericUpDown_FiberIncrement.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TextBox_Example
        '
        Me.TextBox_Example.Location = New System.Drawing.Point(13, 245)
        Me.TextBox_Example.Multiline = True
        Me.TextBox_Example.Name = "TextBox_Example"
        Me.TextBox_Example.Size = New System.Drawing.Size(319, 106)
        Me.TextBox_Example.TabIndex = 5
        Me.TextBox_Example.Text = "Test_001.sor  |  10:39:22  |  Fiber ID = 1 "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 218)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Preview:"
        '
        'Button_Save
        '
        Me.Button_Save.Location = New System.Drawing.Point(259, 473)
        Me.Button_Save.Name = "Button_Save"
        Me.Button_Save.Size = New System.Drawing.Size(75, 23)
        Me.Button_Save.TabIndex = 7
        Me.Button_Save.Text = "Save"
        Me.Button_Save.UseVisualStyleBackColor = True
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Location = New System.Drawing.Point(178, 473)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Button_Cancel.TabIndex = 8
        Me.Button_Cancel.Text = "Cancel"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'CheckBox_Negative
        '
        Me.CheckBox_Negative.AutoSize = True
        Me.CheckBox_Negative.Location = New System.Drawing.Point(16, 479)
        Me.CheckBox_Negative.Name = "CheckBox_Negative"
        Me.CheckBox_Negative.Size = New System.Drawing.Size(69, 17)
        Me.CheckBox_Negative.TabIndex = 9
        Me.CheckBox_Negative.Text = "Negative"
        Me.CheckBox_Negative.UseVisualStyleBackColor = True
        Me.CheckBox_Negative.Visible = False
        '
        'DataGridView_Example
        '
        Me.DataGridView_Example.AllowUserToAddRows = False
        Me.DataGridView_Example.AllowUserToDeleteRows = False
        Me.DataGridView_Example.AllowUserToResizeColumns = False
        Me.DataGridView_Example.AllowUserToResizeRows = False
        Me.DataGridView_Example.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView_Example.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DataGridView_Example.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DataGridView_Example.ColumnHeadersHeight = 20
        Me.DataGridView_Example.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DataGridView_Example.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column_Name, Me.Column_Date, Me.Column_CID, Me.Column_FID})
        Me.DataGridView_Example.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView_Example.Location = New System.Drawing.Point(13, 236)
        Me.DataGridView_Example.Name = "DataGridView_Example"
        Me.DataGridView_Example.ReadOnly = True
        Me.DataGridView_Example.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.DataGridView_Example.RowHeadersVisible = False
        Me.DataGridView_Example.RowTemplate.ReadOnly = True
        Me.DataGridView_Example.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView_Example.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridView_Example.Size = New System.Drawing.Size(319, 223)
        Me.DataGridView_Example.TabIndex = 10
        '
        'Column_Name
        '
        Me.Column_Name.FillWeight = 200.0!
        Me.Column_Name.HeaderText = "Name"
        Me.Column_Name.Name = "Column_Name"
        Me.Column_Name.ReadOnly = True
        '
        'Column_Date
        '
        Me.Column_Date.FillWeight = 250.0!
        Me.Column_Date.HeaderText = "Date"
        Me.Column_Date.Name = "Column_Date"
        Me.Column_Date.ReadOnly = True
        '
        'Column_CID
        '
        Me.Column_CID.FillWeight = 75.0!
        Me.Column_CID.HeaderText = "Cable"
        Me.Column_CID.Name = "Column_CID"
        Me.Column_CID.ReadOnly = True
        '
        'Column_FID
        '
        Me.Column_FID.FillWeight = 75.0!
        Me.Column_FID.HeaderText = "Fiber"
        Me.Column_FID.Name = "Column_FID"
        Me.Column_FID.ReadOnly = True
        '
        'GroupBox_FiberIDSettings
        '
        Me.GroupBox_FiberIDSettings.Controls.Add(Me.CheckBox_SkipFibers)
        Me.GroupBox_FiberIDSettings.Controls.Add(Me.Label2)
        Me.GroupBox_FiberIDSettings.Controls.Add(Me.NumericUpDown_FiberInitialValue)
        Me.GroupBox_FiberIDSettings.Controls.Add(Me.Label_FiberID_Incremen)
        Me.GroupBox_FiberIDSettings.Controls.Add(Me.NumericUpDown_FiberIncrement)
        Me.GroupBox_FiberIDSettings.Location = New System.Drawing.Point(16, 104)
        Me.GroupBox_FiberIDSettings.Name = "GroupBox_FiberIDSettings"
        Me.GroupBox_FiberIDSettings.Size = New System.Drawing.Size(154, 100)
        Me.GroupBox_FiberIDSettings.TabIndex = 11
        Me.GroupBox_FiberIDSettings.TabStop = False
        Me.GroupBox_FiberIDSettings.Text = "Fiber ID"
        '
        'GroupBox_CableIDSettings
        '
        Me.GroupBox_CableIDSettings.Controls.Add(Me.NumericUpDown_FibersPerCable)
        Me.GroupBox_CableIDSettings.Controls.Add(Me.Label3)
        Me.GroupBox_CableIDSettings.Controls.Add(Me.Label5)
        Me.GroupBox_CableIDSettings.Controls.Add(Me.NumericUpDown_CableInitialValue)
        Me.GroupBox_CableIDSettings.Controls.Add(Me.Label6)
        Me.GroupBox_CableIDSettings.Controls.Add(Me.NumericUpDown_CaleIncrement)
        Me.GroupBox_CableIDSettings.Location = New System.Drawing.Point(178, 104)
        Me.GroupBox_CableIDSettings.Name = "GroupBox_CableIDSettings"
        Me.GroupBox_CableIDSettings.Size = New System.Drawing.Size(154, 100)
        Me.GroupBox_CableIDSettings.TabIndex = 12
        Me.GroupBox_CableIDSettings.TabStop = False
        Me.GroupBox_CableIDSettings.Text = "Cable ID"
        '
        'NumericUpDown_FibersPerCable
        '
        Me.NumericUpDown_FibersPerCable.Location = New System.Drawing.Point(76, 70)
        Me.NumericUpDown_FibersPerCable.Name = "NumericUpDown_FibersPerCable"
        Me.NumericUpDown_FibersPerCable.Size = New System.Drawing.Size(68, 20)
        Me.NumericUpDown_FibersPerCable.TabIndex = 6
        Me.NumericUpDown_FibersPerCable.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Fibers/Cable:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Initial Value:"
        '
        'NumericUpDown_CableInitialValue
        '
        Me.NumericUpDown_CableInitialValue.Location = New System.Drawing.Point(76, 18)
        Me.NumericUpDown_CableInitialValue.Name = "NumericUpDown_CableInitialValue"
        Me.NumericUpDown_CableInitialValue.Size = New System.Drawing.Size(68, 20)
        Me.NumericUpDown_CableInitialValue.TabIndex = 6
        Me.NumericUpDown_CableInitialValue.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 46)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(57, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Increment:"
        '
        'NumericUpDown_CaleIncrement
        '
        Me.NumericUpDown_CaleIncrement.Location = New System.Drawing.Point(76, 44)
        Me.NumericUpDown_CaleIncrement.Name = "NumericUpDown_CaleIncrement"
        Me.NumericUpDown_CaleIncrement.Size = New System.Drawing.Size(68, 20)
        Me.NumericUpDown_CaleIncrement.TabIndex = 8
        Me.NumericUpDown_CaleIncrement.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'CheckBox_SkipFibers
        '
        Me.CheckBox_SkipFibers.AutoSize = True
        Me.CheckBox_SkipFibers.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBox_SkipFibers.Location = New System.Drawing.Point(6, 71)
        Me.CheckBox_SkipFibers.Name = "CheckBox_SkipFibers"
        Me.CheckBox_SkipFibers.Size = New System.Drawing.Size(84, 17)
        Me.CheckBox_SkipFibers.TabIndex = 5
        Me.CheckBox_SkipFibers.Text = "Skip Fibers: "
        Me.CheckBox_SkipFibers.UseVisualStyleBackColor = True
        '
        'Form_Fiber_ID_Generation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(346, 507)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox_CableIDSettings)
        Me.Controls.Add(Me.GroupBox_FiberIDSettings)
        Me.Controls.Add(Me.CheckBox_Negative)
        Me.Controls.Add(Me.DataGridView_Example)
        Me.Controls.Add(Me.Button_Cancel)
        Me.Controls.Add(Me.Button_Save)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox_Example)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Fiber_ID_Generation"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Fiber ID Generator"
        Me.TopMost = True
        CType(Me.NumericUpDown_FiberInitialValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_FiberIncrement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView_Example, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_FiberIDSettings.ResumeLayout(False)
        Me.GroupBox_FiberIDSettings.PerformLayout()
        Me.GroupBox_CableIDSettings.ResumeLayout(False)
        Me.GroupBox_CableIDSettings.PerformLayout()
        CType(Me.NumericUpDown_FibersPerCable, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_CableInitialValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_CaleIncrement, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents NumericUpDown_FiberInitialValue As NumericUpDown
    Friend WithEvents Label_FiberID_Incremen As Label
    Friend WithEvents NumericUpDown_FiberIncrement As NumericUpDown
    Friend WithEvents TextBox_Example As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Button_Save As Button
    Friend WithEvents Button_Cancel As Button
    Friend WithEvents CheckBox_Negative As CheckBox
    Friend WithEvents DataGridView_Example As DataGridView
    Friend WithEvents GroupBox_FiberIDSettings As GroupBox
    Friend WithEvents GroupBox_CableIDSettings As GroupBox
    Friend WithEvents NumericUpDown_FibersPerCable As NumericUpDown
    Friend WithEvents Label3 As Label
    Friend WithEvents Column_Name As DataGridViewTextBoxColumn
    Friend WithEvents Column_Date As DataGridViewTextBoxColumn
    Friend WithEvents Column_CID As DataGridViewTextBoxColumn
    Friend WithEvents Column_FID As DataGridViewTextBoxColumn
    Friend WithEvents Label5 As Label
    Friend WithEvents NumericUpDown_CableInitialValue As NumericUpDown
    Friend WithEvents Label6 As Label
    Friend WithEvents NumericUpDown_CaleIncrement As NumericUpDown
    Friend WithEvents CheckBox_SkipFibers As CheckBox
End Class

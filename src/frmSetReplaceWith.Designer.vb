<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetReplaceWith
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetReplaceWith))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.btnSpellCheck = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.lblReplaceWith = New System.Windows.Forms.Label()
        Me.btnSpecialText = New System.Windows.Forms.Button()
        Me.lstSuggestions = New System.Windows.Forms.ListBox()
        Me.txtReplaceText = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.NumReplaceNumber = New System.Windows.Forms.NumericUpDown()
        Me.pickReplaceDate = New System.Windows.Forms.DateTimePicker()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.NumReplaceNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSpellCheck, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(91, 175)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(581, 29)
        Me.TableLayoutPanel1.TabIndex = 6
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(421, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(150, 23)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "&Close"
        '
        'btnSpellCheck
        '
        Me.btnSpellCheck.Location = New System.Drawing.Point(3, 3)
        Me.btnSpellCheck.Name = "btnSpellCheck"
        Me.btnSpellCheck.Size = New System.Drawing.Size(249, 23)
        Me.btnSpellCheck.TabIndex = 7
        Me.btnSpellCheck.Text = "&Synonym, Antonym, and Spelling Suggestions..."
        Me.btnSpellCheck.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(258, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(151, 23)
        Me.OK_Button.TabIndex = 8
        Me.OK_Button.Text = "Generate Update Scripts..."
        '
        'lblReplaceWith
        '
        Me.lblReplaceWith.AutoSize = True
        Me.lblReplaceWith.Location = New System.Drawing.Point(12, 16)
        Me.lblReplaceWith.Name = "lblReplaceWith"
        Me.lblReplaceWith.Size = New System.Drawing.Size(220, 13)
        Me.lblReplaceWith.TabIndex = 2
        Me.lblReplaceWith.Text = "&Replace the value found with this new value:"
        '
        'btnSpecialText
        '
        Me.btnSpecialText.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnSpecialText.Location = New System.Drawing.Point(521, 12)
        Me.btnSpecialText.Name = "btnSpecialText"
        Me.btnSpecialText.Size = New System.Drawing.Size(151, 23)
        Me.btnSpecialText.TabIndex = 3
        Me.btnSpecialText.Text = "&Add Special Text..."
        Me.btnSpecialText.UseVisualStyleBackColor = True
        '
        'lstSuggestions
        '
        Me.lstSuggestions.FormattingEnabled = True
        Me.lstSuggestions.Location = New System.Drawing.Point(12, 38)
        Me.lstSuggestions.Name = "lstSuggestions"
        Me.lstSuggestions.Size = New System.Drawing.Size(174, 134)
        Me.lstSuggestions.TabIndex = 2
        Me.lstSuggestions.Visible = False
        '
        'txtReplaceText
        '
        Me.txtReplaceText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReplaceText.Location = New System.Drawing.Point(235, 13)
        Me.txtReplaceText.MaxLength = 3900
        Me.txtReplaceText.Name = "txtReplaceText"
        Me.txtReplaceText.Size = New System.Drawing.Size(270, 20)
        Me.txtReplaceText.TabIndex = 1
        '
        'Timer1
        '
        '
        'NumReplaceNumber
        '
        Me.NumReplaceNumber.Location = New System.Drawing.Point(235, 39)
        Me.NumReplaceNumber.Maximum = New Decimal(New Integer() {-1879048193, 1291644760, 500259692, 0})
        Me.NumReplaceNumber.Minimum = New Decimal(New Integer() {-1879048193, 1291644760, 500259692, -2147483648})
        Me.NumReplaceNumber.Name = "NumReplaceNumber"
        Me.NumReplaceNumber.Size = New System.Drawing.Size(270, 20)
        Me.NumReplaceNumber.TabIndex = 4
        '
        'pickReplaceDate
        '
        Me.pickReplaceDate.CustomFormat = "MMMM d yyyy hh:mm tt"
        Me.pickReplaceDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.pickReplaceDate.Location = New System.Drawing.Point(235, 70)
        Me.pickReplaceDate.Name = "pickReplaceDate"
        Me.pickReplaceDate.Size = New System.Drawing.Size(270, 20)
        Me.pickReplaceDate.TabIndex = 5
        '
        'frmSetReplaceWith
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(684, 216)
        Me.Controls.Add(Me.NumReplaceNumber)
        Me.Controls.Add(Me.pickReplaceDate)
        Me.Controls.Add(Me.lstSuggestions)
        Me.Controls.Add(Me.txtReplaceText)
        Me.Controls.Add(Me.btnSpecialText)
        Me.Controls.Add(Me.lblReplaceWith)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSetReplaceWith"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Replace "
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.NumReplaceNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lblReplaceWith As System.Windows.Forms.Label
    Friend WithEvents btnSpellCheck As System.Windows.Forms.Button
    Friend WithEvents btnSpecialText As System.Windows.Forms.Button
    Friend WithEvents lstSuggestions As System.Windows.Forms.ListBox
    Friend WithEvents txtReplaceText As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents NumReplaceNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents pickReplaceDate As System.Windows.Forms.DateTimePicker
End Class

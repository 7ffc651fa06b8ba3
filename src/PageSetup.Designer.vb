<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PageSetup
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbListingType = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbHeaderText = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbFontFamily = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tbFontSize = New System.Windows.Forms.TextBox
        Me.cbUseLongDesc = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.tbMaxDescLines = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Listing type"
        '
        'cmbListingType
        '
        Me.cmbListingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbListingType.Items.AddRange(New Object() {"Single Line", "Summary", "Detailed"})
        Me.cmbListingType.Location = New System.Drawing.Point(130, 12)
        Me.cmbListingType.Name = "cmbListingType"
        Me.cmbListingType.Size = New System.Drawing.Size(150, 21)
        Me.cmbListingType.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Header text"
        '
        'tbHeaderText
        '
        Me.tbHeaderText.Location = New System.Drawing.Point(130, 40)
        Me.tbHeaderText.Name = "tbHeaderText"
        Me.tbHeaderText.Size = New System.Drawing.Size(278, 20)
        Me.tbHeaderText.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Font"
        '
        'tbFontFamily
        '
        Me.tbFontFamily.Location = New System.Drawing.Point(130, 68)
        Me.tbFontFamily.Name = "tbFontFamily"
        Me.tbFontFamily.Size = New System.Drawing.Size(200, 20)
        Me.tbFontFamily.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(340, 71)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Size"
        '
        'tbFontSize
        '
        Me.tbFontSize.Location = New System.Drawing.Point(370, 68)
        Me.tbFontSize.Name = "tbFontSize"
        Me.tbFontSize.Size = New System.Drawing.Size(38, 20)
        Me.tbFontSize.TabIndex = 7
        '
        'cbUseLongDesc
        '
        Me.cbUseLongDesc.AutoSize = True
        Me.cbUseLongDesc.UseVisualStyleBackColor = True
        Me.cbUseLongDesc.Location = New System.Drawing.Point(130, 96)
        Me.cbUseLongDesc.Name = "cbUseLongDesc"
        Me.cbUseLongDesc.TabIndex = 8
        Me.cbUseLongDesc.Text = "Use long description"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 127)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Description lines"
        '
        'tbMaxDescLines
        '
        Me.tbMaxDescLines.Location = New System.Drawing.Point(130, 124)
        Me.tbMaxDescLines.Name = "tbMaxDescLines"
        Me.tbMaxDescLines.Size = New System.Drawing.Size(50, 20)
        Me.tbMaxDescLines.TabIndex = 10
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.UseVisualStyleBackColor = True
        Me.btnOK.Location = New System.Drawing.Point(238, 190)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.UseVisualStyleBackColor = True
        Me.btnCancel.Location = New System.Drawing.Point(333, 190)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "Cancel"
        '
        'PageSetup
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(420, 230)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tbMaxDescLines)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cbUseLongDesc)
        Me.Controls.Add(Me.tbFontSize)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbFontFamily)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbHeaderText)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbListingType)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PageSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Page Setup"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbListingType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbHeaderText As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbFontFamily As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbFontSize As System.Windows.Forms.TextBox
    Friend WithEvents cbUseLongDesc As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbMaxDescLines As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class

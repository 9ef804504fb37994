<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.label3 = New System.Windows.Forms.Label
        Me.cb_address = New System.Windows.Forms.ComboBox
        Me.label2 = New System.Windows.Forms.Label
        Me.tb_poll_count = New System.Windows.Forms.TextBox
        Me.label1 = New System.Windows.Forms.Label
        Me.tb_reading = New System.Windows.Forms.TextBox
        Me.button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(123, 13)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(45, 13)
        Me.label3.TabIndex = 13
        Me.label3.Text = "Address"
        '
        'cb_address
        '
        Me.cb_address.FormattingEnabled = True
        Me.cb_address.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25", "26", "27", "28", "29", "30"})
        Me.cb_address.Location = New System.Drawing.Point(126, 29)
        Me.cb_address.Name = "cb_address"
        Me.cb_address.Size = New System.Drawing.Size(63, 21)
        Me.cb_address.TabIndex = 12
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(12, 106)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(132, 13)
        Me.label2.TabIndex = 11
        Me.label2.Text = "Poll Count Before Reading"
        '
        'tb_poll_count
        '
        Me.tb_poll_count.Location = New System.Drawing.Point(12, 122)
        Me.tb_poll_count.Name = "tb_poll_count"
        Me.tb_poll_count.Size = New System.Drawing.Size(177, 20)
        Me.tb_poll_count.TabIndex = 10
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(12, 64)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(76, 13)
        Me.label1.TabIndex = 9
        Me.label1.Text = "DMM Reading"
        '
        'tb_reading
        '
        Me.tb_reading.Location = New System.Drawing.Point(12, 80)
        Me.tb_reading.Name = "tb_reading"
        Me.tb_reading.Size = New System.Drawing.Size(177, 20)
        Me.tb_reading.TabIndex = 8
        '
        'button1
        '
        Me.button1.Location = New System.Drawing.Point(12, 12)
        Me.button1.Name = "button1"
        Me.button1.Size = New System.Drawing.Size(71, 38)
        Me.button1.TabIndex = 7
        Me.button1.Text = "MEASURE"
        Me.button1.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(269, 153)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.cb_address)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.tb_poll_count)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.tb_reading)
        Me.Controls.Add(Me.button1)
        Me.Name = "Form1"
        Me.Text = "Agilent 34401 SRQ Example"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents cb_address As System.Windows.Forms.ComboBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents tb_poll_count As System.Windows.Forms.TextBox
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents tb_reading As System.Windows.Forms.TextBox
    Private WithEvents button1 As System.Windows.Forms.Button

End Class

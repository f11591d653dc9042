Partial Class Form2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents rtxInput As System.Windows.Forms.RichTextBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents rtxEditDistance As System.Windows.Forms.RichTextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.rtxInput = New System.Windows.Forms.RichTextBox
        Me.Button5 = New System.Windows.Forms.Button
        Me.rtxEditDistance = New System.Windows.Forms.RichTextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'rtxInput
        '
        Me.rtxInput.Font = New System.Drawing.Font("Khmer Kep", 9.0!)
        Me.rtxInput.Location = New System.Drawing.Point(40, 24)
        Me.rtxInput.Name = "rtxInput"
        Me.rtxInput.Size = New System.Drawing.Size(328, 200)
        Me.rtxInput.TabIndex = 4
        Me.rtxInput.Text = ""
        '
        'Button5
        '
        Me.Button5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button5.Location = New System.Drawing.Point(384, 56)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(144, 40)
        Me.Button5.TabIndex = 6
        Me.Button5.Text = "Detect Error"
        '
        'rtxEditDistance
        '
        Me.rtxEditDistance.AutoSize = True
        Me.rtxEditDistance.Font = New System.Drawing.Font("Khmer Kep", 9.0!)
        Me.rtxEditDistance.Location = New System.Drawing.Point(40, 240)
        Me.rtxEditDistance.Name = "rtxEditDistance"
        Me.rtxEditDistance.Size = New System.Drawing.Size(328, 224)
        Me.rtxEditDistance.TabIndex = 7
        Me.rtxEditDistance.Text = ""
        '
        'Button1
        '
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(384, 144)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(144, 40)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Generate CE"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(416, 216)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(136, 32)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Possible segmentation"
        '
        'Form2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(576, 477)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.rtxEditDistance)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.rtxInput)
        Me.Controls.Add(Me.Button1)
        Me.Name = "Form2"
        Me.Text = "Testing Error word detection"
        Me.ResumeLayout(False)

    End Sub

End Class

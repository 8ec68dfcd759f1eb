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
        Me.components = New System.ComponentModel.Container
        Me.cmdRead = New System.Windows.Forms.Button
        Me.tb1 = New System.Windows.Forms.RichTextBox
        Me.SP1 = New System.IO.Ports.SerialPort(Me.components)
        Me.cmdSend = New System.Windows.Forms.Button
        Me.tb2 = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'cmdRead
        '
        Me.cmdRead.Location = New System.Drawing.Point(265, 486)
        Me.cmdRead.Name = "cmdRead"
        Me.cmdRead.Size = New System.Drawing.Size(75, 23)
        Me.cmdRead.TabIndex = 1
        Me.cmdRead.Text = "Read"
        Me.cmdRead.UseVisualStyleBackColor = True
        '
        'tb1
        '
        Me.tb1.Location = New System.Drawing.Point(0, 0)
        Me.tb1.Name = "tb1"
        Me.tb1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.tb1.Size = New System.Drawing.Size(330, 216)
        Me.tb1.TabIndex = 2
        Me.tb1.Text = ""
        '
        'SP1
        '
        Me.SP1.PortName = "COM19"
        Me.SP1.ReadBufferSize = 32768
        Me.SP1.ReadTimeout = 3000
        Me.SP1.WriteBufferSize = 32000
        '
        'cmdSend
        '
        Me.cmdSend.Location = New System.Drawing.Point(12, 486)
        Me.cmdSend.Name = "cmdSend"
        Me.cmdSend.Size = New System.Drawing.Size(75, 23)
        Me.cmdSend.TabIndex = 3
        Me.cmdSend.Text = "Send"
        Me.cmdSend.UseVisualStyleBackColor = True
        '
        'tb2
        '
        Me.tb2.Location = New System.Drawing.Point(0, 243)
        Me.tb2.Name = "tb2"
        Me.tb2.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.tb2.Size = New System.Drawing.Size(599, 216)
        Me.tb2.TabIndex = 4
        Me.tb2.Text = ""
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(611, 549)
        Me.Controls.Add(Me.tb2)
        Me.Controls.Add(Me.cmdSend)
        Me.Controls.Add(Me.tb1)
        Me.Controls.Add(Me.cmdRead)
        Me.Name = "Form1"
        Me.Text = "est."
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdRead As System.Windows.Forms.Button
    Friend WithEvents tb1 As System.Windows.Forms.RichTextBox
    Friend WithEvents SP1 As System.IO.Ports.SerialPort
    Friend WithEvents cmdSend As System.Windows.Forms.Button
    Friend WithEvents tb2 As System.Windows.Forms.RichTextBox


End Class

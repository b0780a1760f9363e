<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Main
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
        Me.tb_log = New System.Windows.Forms.TextBox
        Me.btn_options = New System.Windows.Forms.Button
        Me.btn_clientmanager = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'tb_log
        '
        Me.tb_log.Location = New System.Drawing.Point(12, 12)
        Me.tb_log.Multiline = True
        Me.tb_log.Name = "tb_log"
        Me.tb_log.ReadOnly = True
        Me.tb_log.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tb_log.Size = New System.Drawing.Size(460, 250)
        Me.tb_log.TabIndex = 0
        '
        'btn_options
        '
        Me.btn_options.Location = New System.Drawing.Point(12, 268)
        Me.btn_options.Name = "btn_options"
        Me.btn_options.Size = New System.Drawing.Size(115, 23)
        Me.btn_options.TabIndex = 1
        Me.btn_options.Text = "Options"
        Me.btn_options.UseVisualStyleBackColor = True
        '
        'btn_clientmanager
        '
        Me.btn_clientmanager.Location = New System.Drawing.Point(133, 268)
        Me.btn_clientmanager.Name = "btn_clientmanager"
        Me.btn_clientmanager.Size = New System.Drawing.Size(115, 23)
        Me.btn_clientmanager.TabIndex = 2
        Me.btn_clientmanager.Text = "Client Manager"
        Me.btn_clientmanager.UseVisualStyleBackColor = True
        '
        'Form_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 303)
        Me.Controls.Add(Me.btn_clientmanager)
        Me.Controls.Add(Me.btn_options)
        Me.Controls.Add(Me.tb_log)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Form_Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Global Distribution Server"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tb_log As System.Windows.Forms.TextBox
    Friend WithEvents btn_options As System.Windows.Forms.Button
    Friend WithEvents btn_clientmanager As System.Windows.Forms.Button
End Class

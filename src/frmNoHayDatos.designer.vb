<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNoHayDatos
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblInfoNoDatos = New System.Windows.Forms.Label()
        Me.tmrCierra = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lblInfoNoDatos
        '
        Me.lblInfoNoDatos.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular)
        Me.lblInfoNoDatos.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblInfoNoDatos.Location = New System.Drawing.Point(0, 0)
        Me.lblInfoNoDatos.Name = "lblInfoNoDatos"
        Me.lblInfoNoDatos.Size = New System.Drawing.Size(368, 24)
        Me.lblInfoNoDatos.TabIndex = 0
        Me.lblInfoNoDatos.Text = "No se han encontrado datos"
        Me.lblInfoNoDatos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tmrCierra
        '
        Me.tmrCierra.Enabled = True
        Me.tmrCierra.Interval = 3000
        '
        'frmNoHayDatos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(368, 24)
        Me.Controls.Add(Me.lblInfoNoDatos)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmNoHayDatos"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmNoHayDatos"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblInfoNoDatos As Label
    Friend WithEvents tmrCierra As Timer
End Class

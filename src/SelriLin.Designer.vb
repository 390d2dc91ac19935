<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelriLin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelriLin))
        Me.pbar = New System.Windows.Forms.ProgressBar
        Me.SuspendLayout()
        '
        'pbar
        '
        Me.pbar.Location = New System.Drawing.Point(13, 13)
        Me.pbar.Name = "pbar"
        Me.pbar.Size = New System.Drawing.Size(199, 23)
        Me.pbar.TabIndex = 0
        '
        'SelriLin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(224, 51)
        Me.Controls.Add(Me.pbar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "SelriLin"
        Me.Text = "SelriLin"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pbar As System.Windows.Forms.ProgressBar

End Class

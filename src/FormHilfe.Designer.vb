Partial Public Class FormHilfe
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

    Friend WithEvents rtfHilfe As System.Windows.Forms.RichTextBox
    Friend WithEvents BtnCancel As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormHilfe))
        Me.rtfHilfe = New System.Windows.Forms.RichTextBox
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'rtfHilfe
        '
        Me.rtfHilfe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfHilfe.Location = New System.Drawing.Point(0, 0)
        Me.rtfHilfe.Name = "rtfHilfe"
        Me.rtfHilfe.Size = New System.Drawing.Size(680, 382)
        Me.rtfHilfe.TabIndex = 0
        Me.rtfHilfe.Text = "RichTextBox1"
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(248, -8)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(72, 24)
        Me.BtnCancel.TabIndex = 1
        Me.BtnCancel.Text = "Abbruch"
        '
        'FormHilfe
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(680, 382)
        Me.Controls.Add(Me.rtfHilfe)
        Me.Controls.Add(Me.BtnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormHilfe"
        Me.Text = "FormHilfe"
        Me.ResumeLayout(False)

    End Sub

End Class

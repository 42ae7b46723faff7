Partial Class CGDCSimulationIFC100
    Inherits JALDETO.GUI.CJaldetoAuxGUIMethod

    'Method overrides dispose to clean up the components list.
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
    'DO NOT modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ParamPanel = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'CJaldetoProgressBar1
        '
        Me.CJaldetoProgressBar1.Location = New System.Drawing.Point(0, 552)
        Me.CJaldetoProgressBar1.Name = "CJaldetoProgressBar1"
        Me.CJaldetoProgressBar1.Size = New System.Drawing.Size(744, 72)
        '
        'ParamPanel
        '
        Me.ParamPanel.AutoScroll = True
        Me.ParamPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParamPanel.Location = New System.Drawing.Point(0, 32)
        Me.ParamPanel.Name = "ParamPanel"
        Me.ParamPanel.Size = New System.Drawing.Size(744, 592)
        Me.ParamPanel.TabIndex = 4
        '
        'CGDCSimulationIFC100
        '
        Me.Caption = "Simulation"
        Me.Controls.Add(Me.ParamPanel)
        Me.Name = "CGDCSimulationIFC100"
        Me.Size = New System.Drawing.Size(744, 624)
        Me.TranslatorKey = "Simulation"
        Me.Controls.SetChildIndex(Me.ParamPanel, 0)
        Me.Controls.SetChildIndex(Me.CJaldetoProgressBar1, 0)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ParamPanel As System.Windows.Forms.Panel

End Class

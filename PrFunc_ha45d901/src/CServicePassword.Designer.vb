Partial Class CServicePassword
    Inherits JALDETO.GUI.CJaldetoAuxGUIMethod

    ' The Dispose method cleans up resources when the window is closed
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Pwd_Password As JALDETO.GUI.Controls.CParameterControl
    Friend WithEvents Lbl_Instruction As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Pwd_Password = New JALDETO.GUI.Controls.CParameterControl
        Me.Lbl_Instruction = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CJaldetoProgressBar1
        '
        Me.CJaldetoProgressBar1.Location = New System.Drawing.Point(0, 344)
        Me.CJaldetoProgressBar1.Name = "CJaldetoProgressBar1"
        Me.CJaldetoProgressBar1.Steps = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Pwd_Password)
        Me.Panel1.Controls.Add(Me.Lbl_Instruction)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 32)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(600, 312)
        Me.Panel1.TabIndex = 0
        '
        'Pwd_Password
        '
        Me.Pwd_Password.ControlType = JALDETO.GUI.Controls.CParameterControl.e_ParamType.STRING_CONTROL
        Me.Pwd_Password.Location = New System.Drawing.Point(32, 96)
        Me.Pwd_Password.Name = "Pwd_Password"
        Me.Pwd_Password.Size = New System.Drawing.Size(464, 24)
        Me.Pwd_Password.Splitter1Pos = 31
        Me.Pwd_Password.Splitter2Pos = 14
        Me.Pwd_Password.TabIndex = 1
        '
        'Lbl_Instruction
        '
        Me.Lbl_Instruction.Location = New System.Drawing.Point(32, 32)
        Me.Lbl_Instruction.Name = "Lbl_Instruction"
        Me.Lbl_Instruction.Size = New System.Drawing.Size(464, 56)
        Me.Lbl_Instruction.TabIndex = 0
        '
        'CServicePassword
        '
        Me.Caption = "Service Password"
        Me.Controls.Add(Me.Panel1)
        Me.Name = "CServicePassword"
        Me.Size = New System.Drawing.Size(600, 416)
        Me.Steps = 2
        Me.TranslatorKey = "ServicePassword"
        Me.Controls.SetChildIndex(Me.CJaldetoProgressBar1, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

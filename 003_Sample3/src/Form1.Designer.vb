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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.COMM = New AxMSCommLib.AxMSComm
        Me.RSData = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ClosePort = New System.Windows.Forms.Button
        Me.OpenPort = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        CType(Me.COMM, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.COMM)
        Me.GroupBox1.Controls.Add(Me.RSData)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ClosePort)
        Me.GroupBox1.Controls.Add(Me.OpenPort)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(277, 137)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'COMM
        '
        Me.COMM.Enabled = True
        Me.COMM.Location = New System.Drawing.Point(28, 19)
        Me.COMM.Name = "COMM"
        Me.COMM.OcxState = CType(resources.GetObject("COMM.OcxState"), System.Windows.Forms.AxHost.State)
        Me.COMM.Size = New System.Drawing.Size(38, 38)
        Me.COMM.TabIndex = 4
        '
        'RSData
        '
        Me.RSData.Location = New System.Drawing.Point(67, 101)
        Me.RSData.Name = "RSData"
        Me.RSData.Size = New System.Drawing.Size(192, 20)
        Me.RSData.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(25, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Dane:"
        '
        'ClosePort
        '
        Me.ClosePort.Enabled = False
        Me.ClosePort.Location = New System.Drawing.Point(174, 54)
        Me.ClosePort.Name = "ClosePort"
        Me.ClosePort.Size = New System.Drawing.Size(83, 27)
        Me.ClosePort.TabIndex = 1
        Me.ClosePort.Text = "Zamknij port"
        Me.ClosePort.UseVisualStyleBackColor = True
        '
        'OpenPort
        '
        Me.OpenPort.Location = New System.Drawing.Point(174, 19)
        Me.OpenPort.Name = "OpenPort"
        Me.OpenPort.Size = New System.Drawing.Size(85, 29)
        Me.OpenPort.TabIndex = 0
        Me.OpenPort.Text = "Otwórz port"
        Me.OpenPort.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 152)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "Form1"
        Me.Text = "Sample3"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.COMM, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RSData As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ClosePort As System.Windows.Forms.Button
    Friend WithEvents OpenPort As System.Windows.Forms.Button
    Friend WithEvents COMM As AxMSCommLib.AxMSComm

End Class

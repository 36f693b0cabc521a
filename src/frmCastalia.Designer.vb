Partial Class frmCastalia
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

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
  Friend WithEvents WorkBench As System.Windows.Forms.TabPage
  Friend WithEvents AxShockwaveFlash1 As AxShockwaveFlashObjects.AxShockwaveFlash
  Friend WithEvents Catacomb As System.Windows.Forms.TabPage
  Friend WithEvents AxShockwaveFlash2 As AxShockwaveFlashObjects.AxShockwaveFlash
  Friend WithEvents Journal As System.Windows.Forms.TabPage
  Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
  Friend WithEvents btnButton1 As System.Windows.Forms.Button
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCastalia))
    Me.TabControl1 = New System.Windows.Forms.TabControl
    Me.WorkBench = New System.Windows.Forms.TabPage
    Me.AxShockwaveFlash1 = New AxShockwaveFlashObjects.AxShockwaveFlash
    Me.Catacomb = New System.Windows.Forms.TabPage
    Me.AxShockwaveFlash2 = New AxShockwaveFlashObjects.AxShockwaveFlash
    Me.Journal = New System.Windows.Forms.TabPage
    Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
    Me.TabControl1.SuspendLayout()
    Me.WorkBench.SuspendLayout()
    CType(Me.AxShockwaveFlash1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.Catacomb.SuspendLayout()
    CType(Me.AxShockwaveFlash2, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.Journal.SuspendLayout()
    Me.SuspendLayout()
    '
    'TabControl1
    '
    Me.TabControl1.Controls.Add(Me.WorkBench)
    Me.TabControl1.Controls.Add(Me.Catacomb)
    Me.TabControl1.Controls.Add(Me.Journal)
    Me.TabControl1.Location = New System.Drawing.Point(-5, 6)
    Me.TabControl1.Name = "TabControl1"
    Me.TabControl1.SelectedIndex = 0
    Me.TabControl1.Size = New System.Drawing.Size(1114, 646)
    Me.TabControl1.TabIndex = 1
    '
    'WorkBench
    '
    Me.WorkBench.Controls.Add(Me.AxShockwaveFlash1)
    Me.WorkBench.Location = New System.Drawing.Point(4, 22)
    Me.WorkBench.Name = "WorkBench"
    Me.WorkBench.Padding = New System.Windows.Forms.Padding(3)
    Me.WorkBench.Size = New System.Drawing.Size(1106, 620)
    Me.WorkBench.TabIndex = 0
    Me.WorkBench.Text = "WorkBench"
    Me.WorkBench.UseVisualStyleBackColor = True
    '
    'AxShockwaveFlash1
    '
    Me.AxShockwaveFlash1.Enabled = True
    Me.AxShockwaveFlash1.Location = New System.Drawing.Point(3, 3)
    Me.AxShockwaveFlash1.Name = "AxShockwaveFlash1"
    Me.AxShockwaveFlash1.OcxState = CType(resources.GetObject("AxShockwaveFlash1.OcxState"), System.Windows.Forms.AxHost.State)
    Me.AxShockwaveFlash1.Size = New System.Drawing.Size(1116, 684)
    Me.AxShockwaveFlash1.TabIndex = 1
    '
    'Catacomb
    '
    Me.Catacomb.Controls.Add(Me.AxShockwaveFlash2)
    Me.Catacomb.Location = New System.Drawing.Point(4, 22)
    Me.Catacomb.Name = "Catacomb"
    Me.Catacomb.Padding = New System.Windows.Forms.Padding(3)
    Me.Catacomb.Size = New System.Drawing.Size(1106, 620)
    Me.Catacomb.TabIndex = 1
    Me.Catacomb.Text = "Catacomb"
    Me.Catacomb.UseVisualStyleBackColor = True
    '
    'AxShockwaveFlash2
    '
    Me.AxShockwaveFlash2.Enabled = True
    Me.AxShockwaveFlash2.Location = New System.Drawing.Point(3, 3)
    Me.AxShockwaveFlash2.Name = "AxShockwaveFlash2"
    Me.AxShockwaveFlash2.OcxState = CType(resources.GetObject("AxShockwaveFlash2.OcxState"), System.Windows.Forms.AxHost.State)
    Me.AxShockwaveFlash2.Size = New System.Drawing.Size(1100, 614)
    Me.AxShockwaveFlash2.TabIndex = 2
    '
    'Journal
    '
    Me.Journal.Controls.Add(Me.WebBrowser1)
    Me.Journal.Location = New System.Drawing.Point(4, 22)
    Me.Journal.Name = "Journal"
    Me.Journal.Padding = New System.Windows.Forms.Padding(3)
    Me.Journal.Size = New System.Drawing.Size(1106, 620)
    Me.Journal.TabIndex = 2
    Me.Journal.Text = "Journal"
    Me.Journal.UseVisualStyleBackColor = True
    '
    'WebBrowser1
    '
    Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.WebBrowser1.Location = New System.Drawing.Point(3, 3)
    Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
    Me.WebBrowser1.Name = "WebBrowser1"
    Me.WebBrowser1.Size = New System.Drawing.Size(1100, 614)
    Me.WebBrowser1.TabIndex = 0
    Me.WebBrowser1.Url = New System.Uri("", System.UriKind.Relative)
    '
    'frmCastalia
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(1058, 652)
    Me.Controls.Add(Me.TabControl1)
    Me.Name = "frmCastalia"
    Me.Text = "Castalia"
    Me.TabControl1.ResumeLayout(False)
    Me.WorkBench.ResumeLayout(False)
    CType(Me.AxShockwaveFlash1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.Catacomb.ResumeLayout(False)
    CType(Me.AxShockwaveFlash2, System.ComponentModel.ISupportInitialize).EndInit()
    Me.Journal.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
